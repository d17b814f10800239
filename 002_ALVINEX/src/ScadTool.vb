' Reads binary record files field by field and converts between flat record numbers and grid or
' table coordinates for a structural model whose spans come from the shared Nspx and Nspy counts.
' Each FileGet helper reads at a caller-owned RecordNumber and advances it by the bytes consumed,
' so consecutive calls walk a record in order. The index pairs IndNode/AIndNode,
' IndToriz/AIndToriz and GhiRec/AGhiRec are inverses of each other over the same plane sizes.
' AIndNodeT and IndNodeT turn a record number into a table entry and a position inside it, using
' the shared *haiInfo arrays. The string helpers cut delimited fields, split paths and pull digits
' out of text.
Imports ALVINEX
Imports System.Text
Imports App.Resources

Public Class ScadTool
#Region "Directory,File Infomation"
#Region "ファイルアクセス"
    '============================================================================
    'Discription    :		ファイルアクセス
    '============================================================================
    'Function       :        FileGetDouble(FileNumber As Integer, ByRef RecordNumber As Long) As Double
    'Function       :        FileGetInteger(FileNumber As Integer, ByRef RecordNumber As Long) As Integer
    'Function       :        FileGetLong(FileNumber As Integer, ByRef RecordNumber As Long) As Long
    'Function       :        FileGetSingle(FileNumber As Integer, ByRef RecordNumber As Long) As Single
    'Function       :        FileGetChar(FileNumber As Integer, ByRef RecordNumber As Long) As Char
    'Function       :        FileGetString(FileNumber As Integer, StringLen As Integer, ByRef RecordNumber As Long, Optional flg As Boolean = True) As String
    'Function       :        FileGetString2(FileNumber As Integer, ByRef RecordNumber As Long) As String
    '============================================================================
    Public Shared Function FileGetDouble(FileNumber As Integer, ByRef RecordNumber As Long) As Double
        'データ読み込み
        FileGetDouble = 0
        FileGet(FileNumber, FileGetDouble, RecordNumber)
        RecordNumber = RecordNumber + 8
    End Function
    ''' <summary>
    ''' Uses the older sizes, where Integer is 16 bits. It reads a 2-byte Short and widens it, so
    ''' the file field must be 2 bytes even though the result type is Integer.
    ''' </summary>
    Public Shared Function FileGetInteger(FileNumber As Integer, ByRef RecordNumber As Long) As Integer
        'データ読み込み
        Dim ret As Short = 0
        FileGet(FileNumber, ret, RecordNumber)
        RecordNumber = RecordNumber + 2
        Return ret
    End Function
    ''' <summary>
    ''' The Long result comes from a 4-byte Integer read. RecordNumber advances by 4, not 8,
    ''' matching the 32-bit field in the file.
    ''' </summary>
    Public Shared Function FileGetLong(FileNumber As Integer, ByRef RecordNumber As Long) As Long
        'データ読み込み
        Dim ret As Integer = 0
        FileGet(FileNumber, ret, RecordNumber)
        RecordNumber = RecordNumber + 4
        Return ret
    End Function
    Public Shared Function FileGetSingle(FileNumber As Integer, ByRef RecordNumber As Long) As Single
        'データ読み込み
        FileGetSingle = 0
        FileGet(FileNumber, FileGetSingle, RecordNumber)
        RecordNumber = RecordNumber + 4
    End Function
    ''' <summary>
    ''' Advances by one byte only. FileGetString must be used instead where a character can take
    ''' more than one byte.
    ''' </summary>
    Public Shared Function FileGetChar(FileNumber As Integer, ByRef RecordNumber As Long) As Char
        'データ読み込み
        FileGetChar = Nothing
        FileGet(FileNumber, FileGetChar, RecordNumber)
        RecordNumber = RecordNumber + 1
    End Function
    ''' <summary>
    ''' Reads characters one by one. After each, RecordNumber advances by that character's byte
    ''' count in the encoding from Encoding.GetEncoding. With flg True, a multi-byte character
    ''' counts as two toward StringLen. For example, with StringLen 4 and one wide character
    ''' followed by "a" and "b", the loop reads three characters. Reading stops early at end of
    ''' file, so the result can be shorter than StringLen.
    ''' </summary>
    Public Shared Function FileGetString(FileNumber As Integer, StringLen As Integer, ByRef RecordNumber As Long, Optional flg As Boolean = True) As String
        'データ読み込み
        Dim ret As String = ""
        Dim ch As Char
        Dim p As Long = StringLen

        For i As Long = 1 To p
            If EOF(FileNumber) Then
                Exit For
            End If
            FileGet(FileNumber, ch, RecordNumber)
            If Encoding.GetEncoding(EncodedStringTable.Σ()).GetByteCount(ch.ToString()) = 1 Then
                RecordNumber += 1
            Else
                RecordNumber += CType(Encoding.GetEncoding(EncodedStringTable.Σ()).GetByteCount(ch.ToString()), Long)
                ' Changing the For counter inside the loop skips one iteration. This is how a wide
                ' character fills two slots of a fixed-width byte field.
                If flg Then i += 1
            End If
            ret = ret + ch
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Reads a 4-byte length prefix, then that many characters. Each character counts once whatever
    ''' its byte width, and there is no end-of-file check.
    ''' </summary>
    Public Shared Function FileGetString2(FileNumber As Integer, ByRef RecordNumber As Long) As String
        'データ読み込み
        Dim ret As String = ""
        Dim ch As Char
        Dim len As Long = FileGetLong(FileNumber, RecordNumber)
        Dim p As Long = len
        For i As Long = 1 To p
            FileGet(FileNumber, ch, RecordNumber)
            If Encoding.GetEncoding(EncodedStringTable.Σ()).GetByteCount(ch.ToString()) = 1 Then
                RecordNumber += 1
            Else
                RecordNumber += CType(Encoding.GetEncoding(EncodedStringTable.Σ()).GetByteCount(ch.ToString()), Long)
            End If
            ret = ret + ch
        Next
        Return ret
    End Function
#End Region
    '========================================================================================
    '　○節点上の番号化
    Public Shared Sub AIndNode(Rec As Long, ByRef X As Integer, ByRef Y As Integer, ByRef z As Integer)
        Dim R1 As Long
        R1 = Rec - 1
        ' The Long cast on the first factor keeps the plane-size multiplication from overflowing
        ' Integer.
        z = CType(R1 \ (CType(Nspx + 3, Long) * (Nspy + 3)), Integer)
        R1 -= CType(Nspx + 3, Long) * (Nspy + 3) * z
        Y = CType(R1 \ (Nspx + 3), Integer)
        X = CType(R1 - CType(Nspx + 3, Long) * Y, Integer)
    End Sub
    '---------------------------------------------------------------------------
    Private Shared Function FindGGTIndex(rec As Long) As Integer
        Dim c2 As Long
        For i As Integer = 1 To UBound(GGThaiInfo)
            c2 = GGThaiInfo(i).HeadRec + GGThaiInfo(i).RecNum - 1
            If (GGThaiInfo(i).HeadRec <= rec) And (rec <= c2) Then
                FindGGTIndex = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same inclusive range search as FindGGTIndex, over HBRAhaiInfo.
    ''' </summary>
    Private Shared Function FindHBRAIndex(rec As Long) As Integer
        Dim c2 As Long
        For i As Integer = 1 To UBound(HBRAhaiInfo)
            c2 = HBRAhaiInfo(i).HeadRec + HBRAhaiInfo(i).RecNum - 1
            If (HBRAhaiInfo(i).HeadRec <= rec) And (rec <= c2) Then
                FindHBRAIndex = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same inclusive range search over KOBhaiInfo. It returns 0 when no entry matches.
    ''' </summary>
    Private Shared Function FindKOBIndex(rec As Long) As Integer
        Dim c2 As Long
        For i As Integer = 1 To UBound(KOBhaiInfo)
            c2 = KOBhaiInfo(i).HeadRec + KOBhaiInfo(i).RecNum - 1
            If (KOBhaiInfo(i).HeadRec <= rec) And (rec <= c2) Then
                FindKOBIndex = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same inclusive range search over PPhaiInfo.
    ''' </summary>
    Private Shared Function FindPPIndex(rec As Long) As Integer
        Dim c2 As Long
        For i As Integer = 1 To UBound(PPhaiInfo)
            c2 = PPhaiInfo(i).HeadRec + PPhaiInfo(i).RecNum - 1
            If (PPhaiInfo(i).HeadRec <= rec) And (rec <= c2) Then
                FindPPIndex = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same inclusive range search over SLBhaiInfo.
    ''' </summary>
    Private Shared Function FindSLBIndex(rec As Long) As Integer
        Dim c2 As Long
        For i As Integer = 1 To UBound(SLBhaiInfo)
            c2 = SLBhaiInfo(i).HeadRec + SLBhaiInfo(i).RecNum - 1
            If (SLBhaiInfo(i).HeadRec <= rec) And (rec <= c2) Then
                FindSLBIndex = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same inclusive range search over VVThaiInfo.
    ''' </summary>
    Private Shared Function FindVVTIndex(rec As Long) As Integer
        Dim c2 As Long
        For i As Integer = 1 To UBound(VVThaiInfo)
            c2 = VVThaiInfo(i).HeadRec + VVThaiInfo(i).RecNum - 1
            If (VVThaiInfo(i).HeadRec <= rec) And (rec <= c2) Then
                FindVVTIndex = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same inclusive range search over WWThaiInfo.
    ''' </summary>
    Private Shared Function FindWWTIndex(rec As Long) As Integer
        Dim c2 As Long
        For i As Integer = 1 To UBound(WWThaiInfo)
            c2 = WWThaiInfo(i).HeadRec + WWThaiInfo(i).RecNum - 1
            If (WWThaiInfo(i).HeadRec <= rec) And (rec <= c2) Then
                FindWWTIndex = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same inclusive range search over XWhaiInfo.
    ''' </summary>
    Private Shared Function FindXWIndex(rec As Long) As Integer
        Dim c2 As Long
        For i As Integer = 1 To UBound(XWhaiInfo)
            c2 = XWhaiInfo(i).HeadRec + XWhaiInfo(i).RecNum - 1
            If (XWhaiInfo(i).HeadRec <= rec) And (rec <= c2) Then
                FindXWIndex = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Picks the table search by HAI. Several cases accept two keys for the same table. If HAI
    ''' matches no case, z is left unchanged from the caller's value.
    ''' </summary>
    Public Shared Sub AIndNodeT(HAI As String, Rec As Long, ByRef z As Integer)
        Select Case HAI
            Case EncodedStringTable.Ε(), EncodedStringTable.Ζ()
                z = FindPPIndex(Rec)
            Case EncodedStringTable.Η(), EncodedStringTable.Θ()
                z = FindXWIndex(Rec)
            Case EncodedStringTable.Ι(), EncodedStringTable.Κ()
                z = FindKOBIndex(Rec)
            Case EncodedStringTable.Λ(), EncodedStringTable.Μ()
                z = FindSLBIndex(Rec)
            Case EncodedStringTable.Ξ()
                z = FindHBRAIndex(Rec)
            Case EncodedStringTable.Ο()
                z = FindGGTIndex(Rec)
            Case EncodedStringTable.Π()
                z = FindWWTIndex(Rec)
            Case EncodedStringTable.Ρ()
                z = FindVVTIndex(Rec)
        End Select
    End Sub
    ''' <summary>
    ''' Gives Rec's 1-based position inside table entry z, counted from that entry's HeadRec. For
    ''' example, HeadRec 101 and Rec 105 give 5. The HAI-to-table mapping must stay the same as in
    ''' AIndNodeT. An unmatched HAI returns 0.
    ''' </summary>
    Public Shared Function IndNodeT(HAI As String, z As Integer, Rec As Long) As Long
        Select Case HAI
            Case EncodedStringTable.Ε(), EncodedStringTable.Ζ()
                IndNodeT = Rec - PPhaiInfo(z).HeadRec + 1
            Case EncodedStringTable.Η(), EncodedStringTable.Θ()
                IndNodeT = Rec - XWhaiInfo(z).HeadRec + 1
            Case EncodedStringTable.Ι(), EncodedStringTable.Κ()
                IndNodeT = Rec - KOBhaiInfo(z).HeadRec + 1
            Case EncodedStringTable.Λ(), EncodedStringTable.Μ()
                IndNodeT = Rec - SLBhaiInfo(z).HeadRec + 1
            Case EncodedStringTable.Ξ()
                IndNodeT = Rec - HBRAhaiInfo(z).HeadRec + 1
            Case EncodedStringTable.Ο()
                IndNodeT = Rec - GGThaiInfo(z).HeadRec + 1
            Case EncodedStringTable.Π()
                IndNodeT = Rec - WWThaiInfo(z).HeadRec + 1
            Case EncodedStringTable.Ρ()
                IndNodeT = Rec - VVThaiInfo(z).HeadRec + 1
        End Select


    End Function
    '............................................................................
    Public Shared Sub AIndNodeTN(HAI As String, Rec As Long, ByRef z As Integer, ByRef n As Integer)
        ' The call order matters: z must be found first, because IndNodeT reads the HeadRec of
        ' entry z.
        Call AIndNodeT(HAI, Rec, z)
        n = CType(IndNodeT(HAI, z, Rec), Integer)
    End Sub
    '--------------------------------------------------------------------------------------
    '　○ﾄﾘｵﾘﾝｸﾞ上の番号化
    Public Shared Sub AIndToriz(Rec As Long, ByRef X As Integer, ByRef Y As Integer, ByRef z As Integer)
        Dim R1 As Long
        R1 = Rec
        z = CType((R1 - 1) \ (CType(Nspx + 1, Long) * (Nspy + 1)), Integer)
        R1 -= CType(Nspx + 1, Long) * (Nspy + 1) * z
        Y = CType((R1 - 1) \ (Nspx + 1) + 1, Integer)
        X = CType(R1 - CType(Nspx + 1, Long) * (Y - 1), Integer)
    End Sub
    ''' <summary>
    ''' Inverse of GhiRec. Each plane holds first a block of (Nspx+2)*(Nspy+1) records with H=0,
    ''' then a block of (Nspx+1)*(Nspy+2) records with H=1. For example, with Nspx=2 and Nspy=1 the
    ''' blocks are 8 and 9. Rec 6 gives H=0, X=1, Y=2, and Rec 14 gives H=1, X=2, Y=2.
    ''' </summary>
    Public Shared Sub AGhiRec(Rec As Long, ByRef X As Integer, ByRef Y As Integer, ByRef z As Integer, ByRef H As Integer)
        Dim R1 As Long
        R1 = Rec - 1
        z = CType(R1 \ (CType(Nspx + 2, Long) * (Nspy + 1) + CType(Nspx + 1, Long) * (Nspy + 2)), Integer)
        R1 -= (CType(Nspx + 2, Long) * (Nspy + 1) + CType(Nspx + 1, Long) * (Nspy + 2)) * z
        ' Records past the first block belong to the H=1 block. That block is laid out
        ' column-major, so X is taken from the quotient by Nspy+2 instead of Nspx+2.
        If R1 >= CType(Nspx + 2, Long) * (Nspy + 1) Then
            H = 1
            R1 -= CType(Nspx + 2, Long) * CType(Nspy + 1, Long)
            X = CType(R1 \ (Nspy + 2) + 1, Integer)
            Y = CType(R1 - CType(Nspy + 2, Long) * (X - 1), Integer)
        Else
            H = 0
            Y = CType(R1 \ (Nspx + 2) + 1, Integer)
            X = CType(R1 - CType(Nspx + 2, Long) * (Y - 1), Integer)
        End If
    End Sub


    ''' <summary>
    ''' Returns whether grid cell X, Y, Z lies inside the inclusive conversion bounds kept in the
    ''' settings store. When ConvFlag is True, the bounds are still loaded but every cell passes.
    ''' </summary>
    Public Shared Function CheckConvertArea(X As Integer, Y As Integer, Z As Integer,
                                            ConvFlag As Boolean, Shimzdiff As MakeBuzaiForm.DiffIndex) As Boolean
        ' When this mode applies, the result comes only from MakeBuzaiForm.IsInSelectedOrigin for
        ' Z, and the stored bounds are neither read nor updated.
        If QuavoniaFlag <> 0 AndAlso DoSIRCAD.ConvertMode = 0 AndAlso MakeBuzaiForm.FilterEnabled Then
            '階高シバリ時は、前のシバリ処理を有効とする
            Return MakeBuzaiForm.IsInSelectedOrigin(Z, Shimzdiff)
        End If
#Disable Warning BC42016 '暗黙的な変換: 'String' から 'Integer' への変換です。
        ' The bounds are read again on every call and stored in the shared ConvTekin* fields, so
        ' other code sees the last values read. A missing key falls back to the default string
        ' given as the last argument, and the implicit String-to-Integer conversion throws if a
        ' stored value is not numeric.
        ConvTekinXs = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.Ύ(), EncodedStringTable.Ώ())
        ConvTekinXe = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.ΐ(), EncodedStringTable.Ώ())
        ConvTekinYs = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.Α(), EncodedStringTable.Ώ())
        ConvTekinYe = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.Β(), EncodedStringTable.Ώ())
        ConvTekinZs = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.Γ(), EncodedStringTable.Ώ())
        ConvTekinZe = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.Δ(), EncodedStringTable.Ώ())
#Enable Warning BC42016 '暗黙的な変換: 'String' から 'Integer' への変換です。
        If ConvFlag = True Then
        Else
            ' All three axes must pass. For example, with X bounds 1 to 5, X=6 returns False
            ' before Y or Z is checked.
            If ConvTekinXs <= X And X <= ConvTekinXe Then
                If ConvTekinYs <= Y And Y <= ConvTekinYe Then
                    If ConvTekinZs <= Z And Z <= ConvTekinZe Then
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
        Return True
    End Function

    '--------------------------------------------------------------------------------------
    '  インデックス番号を戻す

    Public Shared Function IndNode(X As Integer, Y As Integer, z As Integer) As Long
        IndNode = CType(Nspx + 3, Long) * (Nspy + 3) * z + CType(Nspx + 3, Long) * Y + X + 1
    End Function
    ''' <summary>
    ''' Unlike IndNode, x and y are 1-based here and the result needs no +1. With Nspx=2 and Nspy=1,
    ''' IndToriz(1,2,1) is 6+3+1 = 10.
    ''' </summary>
    Public Shared Function IndToriz(x As Integer, y As Integer, z As Integer) As Long
        IndToriz = CType(Nspx + 1, Long) * (Nspy + 1) * z + CType(Nspx + 1, Long) * (y - 1) + x
    End Function
    '-----------------------------------------------------------------------------------------
    '  ファイルデータの割り出し
    '  データを切り出す（カット型研究所資料（4））
    Public Shared Function GetOneData(ByRef Data As String, Optional CutString As String = ",",
                                      Optional ActFlag As Boolean = False, Optional TrimFlag As Boolean = True,
                                      Optional FirstTrimFlag As Boolean = True) As String
        Dim H As String = ""
        If FirstTrimFlag Then
            Data = Trim(Data)
        End If

        Dim I As Integer = 0
        Dim II As Integer = 0
        For I = 1 To Len(Data)
            If InStr(CutString, Mid(Data, I, 1)) > 0 Then
                II = I
                Exit For
            End If
        Next

        If II = 0 Then
            H = Data
            If Not ActFlag Then
                Data = ""
            End If
        Else
            H = Left(Data, II - 1)
            If Not ActFlag Then
                Data = Mid(Data, II + 1)
            End If
        End If
        ' With TrimFlag True, Data is trimmed even when ActFlag left it unconsumed. With TrimFlag
        ' False, neither the field nor the remainder is trimmed.
        If TrimFlag = True Then
            Data = Trim(Data)
            GetOneData = Trim(H)
        Else
            GetOneData = H
        End If
    End Function
    '  データを切り出す
    Public Shared Function GetOneData_old(ByRef MasData As String, Optional Kugiri As String = "") As String
        Dim H, KugiriOLD, HAT As String
        Dim I As Integer
        Dim P As Integer
        Dim FF As String = ""
        If Len(Kugiri) = 0 Then
            Kugiri = EncodedStringTable.Ή()
        End If

        KugiriOLD = Kugiri
        MasData = Trim(MasData)
        If Left(MasData, 1) = EncodedStringTable.Ί() And InStr(Kugiri, EncodedStringTable.Ί()) > 0 Then
            MasData = Mid(MasData, 2)
            Kugiri = EncodedStringTable.Ί()
            FF = ""
            If InStr(MasData, EncodedStringTable.Ί()) > 0 Then FF = EncodedStringTable.Ί()
        End If

        P = 0
        HAT = ""
        For I = 1 To Len(MasData)
            HAT = Mid(MasData, I, 1)
            If InStr(Kugiri, HAT) > 0 Then
                P = I
                Exit For
            End If
        Next
        If P = 0 Then
            H = MasData
            MasData = ""
        Else
            ' A delimiter in the first position yields an empty field and drops just that
            ' character.
            If P = 1 Then
                H = ""
                MasData = Mid(MasData, 2)
            Else
                H = Left(MasData, P - 1)
                MasData = Mid(MasData, P + 1)
            End If
        End If

        If Kugiri = EncodedStringTable.Ί() Then
            H = EncodedStringTable.Ί() & H & FF
            H = H & GetOneData(MasData, KugiriOLD)
        End If

        H = Trim(H)
        MasData = Trim(MasData)
        ' HAT holds the last character the scan looked at, which is the delimiter when one was
        ' found. If it equals Ό() and the rest starts with another delimiter, that delimiter is
        ' also dropped, so the pair is consumed as one break.
        If HAT = EncodedStringTable.Ό() And InStr(Kugiri, Left(MasData, 1)) > 0 Then
            MasData = Mid(MasData, 2)
            MasData = Trim(MasData)
        End If

        GetOneData_old = H
    End Function

    'D09　2001.11.1
    '--------------------------------------------------------------------------------------
    '  インデックス番号を戻す（カット型研究所資料（4））
    Public Shared Function GhiRec(I As Integer, J As Integer, z As Integer, HOKO As Integer) As Long
        Dim M As Long
        M = CType(Nspx + 2, Long) * (Nspy + 1) + CType(Nspx + 1, Long) * (Nspy + 2)
        M = M * z + 1
        Select Case (HOKO)
            Case 0
                ' A J outside 1 to Nspy+1 returns 0 instead of a record number, so callers must
                ' treat 0 as no record.
                If J < 1 Or J > Nspy + 1 Then Return 0
                GhiRec = CType(Nspx + 2, Long) * (J - 1) + I + M
            Case 1
                If I < 1 Or I > Nspx + 1 Then Return 0
                GhiRec = CType(Nspx + 2, Long) * (Nspy + 1) + CType(Nspy + 2, Long) * (I - 1) + J + M
            Case Else
                ' Any HOKO other than 0 or 1 raises run-time error 5.
                Error 5
        End Select
    End Function
    'ファイル名→パス
    Public Shared Sub SplitFullFileName(FullFileName As String, ByRef ThisPathName As String, ByRef ThisFileName As String)
        Dim IPos As Long = InStrRev(FullFileName, EncodedStringTable.DecodeAt1072Len2())
        If IPos = 0 Then
            If InStr(FullFileName, EncodedStringTable.Έ()) = 0 Then
                ThisPathName = ""
                ThisFileName = FullFileName
            Else
                ThisPathName = FullFileName
                ThisFileName = ""
            End If
        Else
            ThisPathName = Left(FullFileName, CInt(IPos))
            ThisFileName = Mid(FullFileName, CInt(IPos + 1))
        End If
    End Sub

    ''' <summary>
    ''' Joins every digit character wherever it occurs and parses the result. For example, "A1-2B3"
    ''' gives 123, and signs are dropped. It returns 0 when there are no digits or when the joined
    ''' digits overflow Integer, because a failed TryParse leaves 0.
    ''' </summary>
    Public Shared Function GetIntegerFromString(str As String) As Integer
        Dim ret As Integer = 0
        Dim ret2 As Integer
        Dim s As String = ""
        For i As Integer = 0 To str.Length - 1
            If Integer.TryParse(str.Substring(i, 1), ret2) Then
                s += str.Substring(i, 1)
            End If
        Next
        Integer.TryParse(s, ret)
        Return ret
    End Function


#End Region
End Class
Namespace Global.App.Resources

''' <summary>
''' Holds the shared names, file names, registry section names and fixed record lengths used by the
''' file-reading code, along with two mutable module fields.
''' </summary>
Module SystemConstants
    'このソースを変更したものは、Myユーティリティバージョンと書いてください。
    Public Const SystemName As String = "SIRCAD"
    Public Const SystemExtension As String = "sir"
    Public Const CompressLZH As String = "DATA.LZH"           'LHAの圧縮ファイル名
    Public Const CompressData As String = "DATA.CAB"
    Public Const CompressTitle As String = "DATA.TTL"         'パス一覧ファイル
    Public Const AllPolyFile As String = "$Poly3D$"              '全体ポリラインファイル名
    Public Const AllPolyNewFile As String = "$Poly3D2"          '全体ポリラインファイル名(SIRCAD 7.0対応)
    Public Const Detail3DFile As String = "$Detail$"              '詳細3Dファイル名
    Public Const Detail3DLinkFile As String = "$DetailLink$"              '詳細3Dリンクファイル名

    Public Const DetailNewFile_Col As String = "$Detail2_Col"
    Public Const DetailNewFile_Gir As String = "$Detail2_Gir"
    Public Const DetailNewFile_Kis As String = "$Detail_Kiso$"
    Public Const DetailNewFile_Kui As String = "$Detail_Kui$"

    Public Const TALTANORMageFile As String = "TALTANORMage"              'SSCの作成年月、バージョン
    Public Const MaterialFile_Conc As String = "$MateFileConc"
    Public Const MaterialFile_Rebar As String = "$MateFileBar"
    Public Const MaterialFile_Steel As String = "$MateFileSteel"

    Public Const RegSec1 As String = "SIRCAD Setting"
    Public Const RegSec2 As String = "TALTANOR Setting"
    Public Const JikuAki As Double = 2000#
    ''' <summary>
    ''' No type is given, so the constant takes the type of its literal and is a Double, like Zgosa.
    ''' </summary>
    Public Const EPS = 0.00001
    Public Const Zgosa = 0.000001  'Z座標照合誤差（このくらい離れていればOK）
    ''' <summary>
    ''' A public writable field, not a constant, so its value is shared by every caller in the
    ''' program.
    ''' </summary>
    Public ConvCatKey As String 'スリーブ集計時のカテゴリーキー(Conv時)
#Region "ファイルのデータ長定数"
    ''' <summary>
    ''' The lengths mix Integer and Long types. Arithmetic that combines them with record numbers
    ''' widens to Long.
    ''' </summary>
    Public Const RCxHAITIxLEN As Integer = 96
    Public Const RCxFUKASHIxLEN As Long = 128
    Public Const SCxHAITIxLEN As Integer = 96
    Public Const PPxHAITIxLEN As Long = 96
    Public Const RGxHAITIxLEN As Long = 128
    Public Const GGTxHAITIxLEN As Long = 160
    Public Const RGxFUKASHIxLEN As Long = 128
    Public Const SGxHAITIxLEN As Long = 128
    Public Const KOBTxHAITIxLEN As Long = 128
    Public Const SLABxHAITIxLEN As Long = 192
    Public Const WWxHAITIxLEN As Long = 192
    Public Const WWTxHAITIxLEN As Long = 224
    Public Const XWxHAITIxLEN As Long = 192
    Public Const YUKAxSTAxLEN As Long = 7170
    Public Const FFxSTAxLEN As Long = 128
    Public Const FFxHAITIxLEN As Long = 64
    Public Const FFxFUKASHIxLEN As Long = 32
    Public Const RCxSTAxLEN As Long = 256
    Public Const SCxSTAxLEN As Long = 256
    Public Const FCCxHAITIxLEN As Integer = 96
    Public Const SCxJOINTxLEN As Long = 8
    Public Const RGxSTAxLEN As Long = 256
    Public Const SGxSTAxLEN As Long = 128
    Public Const SGxJOINTxLEN As Long = 12
    Public Const KORECxHAITIxLEN As Long = 6
    Public Const SLxSTAxLEN As Long = 256
    Public Const VOIDxSTAxLEN As Long = 256
    Public Const WWxSTAxLEN As Long = 128
    Public Const BWxSTAxLEN As Long = 256
    Public Const KKxSTAxLEN As Long = 128
    Public Const WWxFUKASHIxLEN As Long = 8
    Public Const VBRAxSTAxLEN As Long = 64
    Public Const VVTxHAITIxLEN As Long = 96
    Public Const BRACxSTAxLEN As Long = 64
    Public Const HBRAxHAITIxLEN As Long = 96
    Public Const VBRAxHAITIxLEN As Long = 96
    Public Const YUKAxHAITIxLEN As Long = 64
    Public Const KABExHAITIxLEN As Long = 64
    Public Const KABExSTAxLEN As Long = 3392
#End Region
    '----------------------------------------------------------------
    '地階・１１階対応
    Friend InitialIndex As Integer = 1                     'コア付き地階フラグ
End Module
End Namespace
