''' <summary>
''' Groups public value types that hold span and floor counts, per-axis integer codes, grid
''' positions, grid labels and arc segments. Fields declared with Dim inside a Structure are public.
''' Array fields stay Nothing until Initialize runs, which sizes them from Nspx, Nspy and Nspz
''' without Preserve, so a second call discards their contents. Because these are structures,
''' assigning one copies its scalar fields, but the copies share the same arrays.
''' </summary>
Public Class ScadKEIStructure
    Public Structure KEI001Structure
        Dim Title As String                         '登録記号=10byte
        Dim Type As Integer                           '階数/ 2
        Dim Xspan As Integer                        'スパン数X/ 2
        Dim Yspan As Integer                        'スパン数Y/ 2
        Dim Zkai1 As Integer                        '階数（地上） / 2
        Dim Zkai2 As Integer                        '階数（地下） / 2
        Dim Zkai3 As Integer                        '階数（塔屋） / 2
        Dim KKAI As Integer                         '基準階位置    / 2
        Dim GL As Int64                             'GLレベル       / 8
        Dim NearL As Integer                        '        = 2
        ' '''' 41 文字
        Public Sub Initialize()
            Title = ""
            Type = 0
            Xspan = 0
            Yspan = 0
            Zkai1 = 0
            Zkai2 = 0
            Zkai3 = 0
            KKAI = 0
            GL = 0
            NearL = 0
        End Sub
    End Structure
    Public Structure KEI002Structure
        Dim Xspan() As Integer                      'スパン名Ｘ=2*nspx+2
        Dim Yspan() As Integer                      'スパン名Ｙ=2*nspy+2
        Dim Zspan() As Integer                      '階名     =2*ztotal 
        Public Sub Initialize()
            ' ReDim with upper bound Nspx gives Nspx+1 slots. That is one fewer than the grid and
            ' label arrays below, which use Nspx+1 as their bound.
            ReDim Xspan(Nspx)
            ReDim Yspan(Nspy)
            ReDim Zspan(Nspz)
        End Sub
    End Structure
    Public Structure BasicGridStructure
        Dim Xpos() As Double 'NSPX
        Dim Ypos() As Double 'NSPY
        Dim Zpos() As Double 'NSPZ
        Public Sub Initialize()
            ' The bound Nspx+1 yields Nspx+2 slots, indices 0 through Nspx+1; for an Nspx of 3
            ' that is five X positions.
            ReDim Xpos(Nspx + 1)
            ReDim Ypos(Nspy + 1)
            ReDim Zpos(Nspz + 1)
        End Sub
    End Structure
    Public Structure KeiToriStructure
        Dim Flag As Char
        Dim X As Single
        Dim Y As Single
        Dim Z As Single
        Public Sub Initialize()
        End Sub
    End Structure
    Public Structure KeiMoveStructure
        Dim XSX As Single
        Dim XSY As Single
        Dim XSZ As Single
        Dim XEX As Single
        Dim XEY As Single
        Dim XEZ As Single
        Dim YSX As Single
        Dim YSY As Single
        Dim YSZ As Single
        Dim YEX As Single
        Dim YEY As Single
        Dim YEZ As Single
        Dim ZSX As Single
        Dim ZSY As Single
        Dim ZSZ As Single
        Dim ZEX As Single
        Dim ZEY As Single
        Dim ZEZ As Single
        Public Sub Initialize()
        End Sub
    End Structure
    Public Structure KeiTnameStructure
        Dim X() As String
        Dim Y() As String
        Dim Z() As String
        Dim ZOrigin() As String
        Dim KEI As String
        Dim Shu As Integer
        ''' <summary>
        ''' Uses the same Nspx+1, Nspy+1 and Nspz+1 bounds as BasicGridStructure, so each label
        ''' array has the same length as the matching position array, and ZOrigin is the same size
        ''' as Z.
        ''' </summary>
        Public Sub Initialize()
            ReDim X(Nspx + 1)
            ReDim Y(Nspy + 1)
            ReDim Z(Nspz + 1)
            ReDim ZOrigin(Nspz + 1)
        End Sub
    End Structure
    Public Structure KEIENKOStructure
        Dim Kai1 As Integer
        Dim Kai2 As Integer
        Dim Fram As String
        Dim Jiku1 As Integer
        Dim Jiku2 As Integer
        Dim SX As Integer
        Dim SY As Integer
        Dim CX As Integer
        Dim CY As Integer
        Dim EX As Integer
        Dim EY As Integer
        Dim CPx As Single '円弧の中心座標
        Dim CPy As Single
        Dim RR As Single '円弧の半径
        Dim SAngle As Single '円弧の開始角度 ０度はｘプラスの方向
        Dim EAngle As Single '円弧の終了角度
        Public Sub Initialize()

        End Sub
    End Structure
End Class
