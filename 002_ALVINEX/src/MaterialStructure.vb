''' <summary>
''' Declares plain value structures for steel, bar detail, concrete and rebar records; the two with
''' array fields need their Initialize call before any array is indexed, since array fields in a
''' structure start as Nothing.
''' </summary>
Public Class MaterialStructure
    Public Structure SteelStructure
        Public PolyRec As Long
        Public MM() As String
        ''' <summary>
        ''' ReDim without Preserve replaces MM with five elements (indices 0 to 4) and discards any
        ''' earlier contents.
        ''' </summary>
        Public Sub Initialize()
            ReDim MM(4)
        End Sub
    End Structure
    Public Structure BarDetailStructure
        Public FcMin As Single
        Public FcMax As Single
        Public BarNum As Integer
        Public BarMat() As String
        Public JintL() As Single
        Public IpanD() As Single
        Public KobaD() As Single
        Public SlabD() As Single
        Public SlabL() As Single
        Public IpanD_V() As Single
        Public SlabD_V() As Single
        Public SlabL_V() As Single
        ''' <summary>
        ''' Gives BarMat five slots and each Single array two slots (indices 0 and 1), clearing
        ''' whatever they held.
        ''' </summary>
        Public Sub Initialize()
            ReDim BarMat(4)
            ReDim JintL(1) '継手長さ
            ReDim IpanD(1) '位置決めピン径
            ReDim KobaD(1) '個別データ少孔径
            ReDim SlabD(1) 'スラブ筋デフォルト孔径
            ReDim SlabL(1) 'スラブ筋デフォルト被り
            ReDim IpanD_V(1)
            ReDim SlabD_V(1)
            ReDim SlabL_V(1)
        End Sub
    End Structure
    Public Structure ConcStructure
        Public PolyRec As Long
        Public ConcType As String
        Public ConcFC As Single
    End Structure
    Public Structure RebarStructure
        Public PolyRec As Long
        Public Syukin As String
        Public ObiAba As String
    End Structure
End Class
