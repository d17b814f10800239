' Loads three pairs of grid-indexed binary files into arrays on SIRCADdata: FFhai with FFfks,
' SChai with SCjoi, and RChai with RCfks. Each function gets two file paths from DataIO.ReadIn and
' opens whichever of the two files exist in Binary mode. It then walks every grid point and reads
' one fixed-size record per point, at a byte offset computed from ScadTool.IndToriz. The second
' file of each pair is read only inside the first file's loop, so it is never read when the first
' file is absent. Nspx, Nspy and Nspz must be set before any of these functions runs, because they
' size the arrays and bound the loops, and DataIO.ReadOut is called with the same two keys after
' the files are closed.
Option Strict Off
Option Explicit On

Imports App.Resources

Partial Public Class SIRCADReadHAI


#Region "柱・壁仮変数読込み"

    '   柱・壁フォルダー内(XX3FFHAI.DAT/XX3FFFKS.DAT)からの読込
    '===============================================
    '   <<<< SS3FFHAI.DAT/SS3FFFKS.DAT の読込み >>>>
    '===============================================
    Public Shared Function Access3FFhai() As Boolean

        ' The result stays False when the first path is empty or when any open or read inside the
        ' Try throws. It becomes True once the loops finish, including the case where neither file
        ' exists and nothing is read.
        Access3FFhai = False

        '----------------<< 宣言 >>-------------------
        Dim Wfhf As String = ""             '<- 前のファイル名 ->
        ' Path of the second file of the pair; it is looked up only when the first path is
        ' non-empty.
        Dim Wfkf As String = ""
        ' A handle of 0 means the file was not opened; later code tests for a value above 0 before
        ' reading from or closing it.
        Dim Jhandle As Integer
        Dim Khandle As Integer


        Dim ix As Integer, jy As Integer, kz As Integer
        Dim eret As Boolean

        '----------------<< 初期処理 >>-------------------
        Jhandle = 0
        Khandle = 0
        eret = False
        ' ReDim discards earlier contents and runs before the paths are checked, so even a call
        ' with an empty first path leaves empty records behind. The bounds Nspx + 1, Nspy + 1 and
        ' Nspz match the loop limits, and index 0 in each dimension is allocated but never filled.
        ' For example, with Nspx = 3 the ix loop runs 1 to 4 and that dimension has 5 slots.
        ReDim SIRCADdata.FFhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz)
        ' FFfks gets the same shape as FFhai so both can be indexed by the same ix, jy and kz; it
        ' is cleared even when its file is missing, so old values never survive a call.
        ReDim SIRCADdata.FFfks(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz)

        ' The key given to ReadIn here is given again to ReadOut at the end, so the two calls must
        ' keep using the same key.
        Wfhf = DataIO.ReadIn(EncodedStringTable.DecodeAt20020Len16()) '<- 前のファイル名
        Wfkf = DataIO.ReadIn(EncodedStringTable.DecodeAt25810Len14())

        '----------------<< メイン処理 >>-------------------
        If Wfhf <> "" Then
            '----------------<< ファイルオープン 2台同時に >>-------------------
            Try
                '----------------<< XX3FFHAI.DAT >>-------------------
                If Dir(Wfhf) <> "" Then
                    ' Reached only when Dir finds the file, so a missing file leaves the handle at
                    ' 0 instead of raising an error. FreeFile returns the next unused file number,
                    ' and the second handle is taken only after the first file is open, so the two
                    ' handles stay distinct.
                    Jhandle = FreeFile()
                    FileOpen(Jhandle, Wfhf, OpenMode.Binary)
                End If
                '----------------<< XX3FFFKS.DAT >>-------------------
                If Dir(Wfkf) <> "" Then
                    Khandle = FreeFile()
                    FileOpen(Khandle, Wfkf, OpenMode.Binary)
                End If
                '----------------<< XX3FFHAI.DAT >>-------------------
                If Jhandle > 0 Then
                    ' kz runs outermost and ix innermost, but each record's position comes from
                    ' its computed offset, not from the order of the loops.
                    For kz = 1 To SIRCADdata.Nspz
                        For jy = 1 To SIRCADdata.Nspy + 1
                            For ix = 1 To SIRCADdata.Nspx + 1
                                With SIRCADdata.FFhai(ix, jy, kz)
                                    ' Records are 64 bytes, and the value from IndToriz is treated
                                    ' as a 1-based record number with Binary positions starting at
                                    ' 1. A value of 1 gives byte 1, and a value of 3 gives (3 - 1)
                                    ' * 64 + 1 = 129.
                                    Dim p As Long = (ScadTool.IndToriz(ix, jy, kz) - 1) * 64 + 1
                                    ' The reads below are taken one after another from the record
                                    ' that starts at p, so their order and widths must match the
                                    ' record layout exactly.
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 32, p, True))
                                    .Yori = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 1, p, True))
                                    .YORIX = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .YORIY = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .Rotate = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .JIKU = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 1, p, True))
                                    .Angle = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .KKAI = Val(ScadTool.FileGetInteger(Jhandle, p))
                                    .KLVL = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 8, p, True))
                                End With
                                '----------------<< XX3FFFKS.DAT >>-------------------
                                If Khandle > 0 Then
                                    ' Runs only when the FKS file was opened. Its records are 32
                                    ' bytes, so the same grid point's record starts at (index - 1)
                                    ' * 32 + 1; for an index of 3 that is byte 65.
                                    Dim p As Long = (ScadTool.IndToriz(ix, jy, kz) - 1) * 32 + 1
                                    With SIRCADdata.FFfks(ix, jy, kz)
                                        .LW = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .DW = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .RW = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .UW = Val(ScadTool.FileGetInteger(Khandle, p))
                                        ' The one-character flags and the integer pairs after them
                                        ' repeat in the order LD, RD, RU, LU, with each flag read
                                        ' before its x and y values.
                                        .LDS = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, p, True))
                                        .LDx = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .LDy = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .RDS = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, p, True))
                                        .RDx = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .RDy = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .RUS = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, p, True))
                                        .RUx = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .RUy = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .LUS = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, p, True))
                                        .LUx = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .LUy = Val(ScadTool.FileGetInteger(Khandle, p))
                                        .Space = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 4, p, True))
                                    End With
                                End If
                            Next ix
                        Next jy
                    Next kz
                End If
                ' Set only after all loops finish without an exception. If a read fails partway,
                ' the function returns False, but the records read before the error stay in the
                ' arrays.
                Access3FFhai = True
            Catch
                ' Any exception from opening or reading ends here and is not rethrown, so the
                ' caller sees only the False result.
                eret = True
            Finally
                ' Closes whichever files were opened, whether the loops finished or threw; a
                ' handle of 0 is skipped because that file was never opened.
                If Jhandle > 0 Then FileClose(Jhandle)
                If Khandle > 0 Then FileClose(Khandle)
            End Try
            '----------------<< ファイルクローズ 2台同時に >>-------------------

            '----------------<< 最終処理 >>-------------------
            DataIO.ReadOut(EncodedStringTable.DecodeAt20020Len16())
            ' ReadOut runs after the Try block whether or not reading succeeded, but only when the
            ' first path was non-empty, in the same branch where the files were looked up.
            DataIO.ReadOut(EncodedStringTable.DecodeAt25810Len14())
        End If
    End Function

#End Region

#Region "柱・壁仮変数読込み"
    '   柱・壁フォルダー内(XX3SCHAI.DAT/XX3SCJOI.DAT)からの読込
    '===============================================
    '   <<<< SS3SCHAI.DAT/SS3SCJOI.DAT の読込み >>>>
    '===============================================
    Public Shared Function Access3SChai() As Boolean

        ' Same flow as Access3FFhai, applied to SChai and SCjoi. The result is False when the
        ' first path is empty or a read fails, and True otherwise, even if both files are missing.
        Access3SChai = False

        '----------------<< 宣言 >>-------------------
        Dim Wfhf As String = ""             '<- 前のファイル名 ->
        Dim Wfkf As String = ""
        Dim ix As Integer, jy As Integer, kz As Integer

        Dim Jhandle As Integer
        Dim Khandle As Integer
        Dim eret As Boolean

        '----------------<< 初期処理 >>-------------------
        Jhandle = 0
        Khandle = 0
        eret = False
        ' Both arrays are reset to the grid shape before the paths are read, so a call with an
        ' empty first path still leaves them holding only empty records.
        ReDim SIRCADdata.SChai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz)
        ReDim SIRCADdata.SCjoi(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz)

        Wfhf = DataIO.ReadIn(EncodedStringTable.DecodeAt19724Len16()) '<- 前のファイル名
        Wfkf = DataIO.ReadIn(EncodedStringTable.DecodeAt19618Len12())

        '----------------<< メイン処理 >>-------------------
        If Wfhf <> "" Then

            '----------------<< ファイルオープン 2台同時に  >>-------------------
            Try
                '----------------<< XX3SCHAI.DAT >>-------------------
                If Dir(Wfhf) <> "" Then
                    Jhandle = FreeFile()
                    FileOpen(Jhandle, Wfhf, OpenMode.Binary)
                End If
                '----------------<< XX3SCJOI.DAT >>-------------------
                If Dir(Wfkf) <> "" Then
                    Khandle = FreeFile()
                    FileOpen(Khandle, Wfkf, OpenMode.Binary)
                End If
                '----------------<< XX3SCHAI.DAT >>-------------------
                If Jhandle > 0 Then
                    For kz = 1 To SIRCADdata.Nspz
                        For jy = 1 To SIRCADdata.Nspy + 1
                            For ix = 1 To SIRCADdata.Nspx + 1
                                ' SChai records are 96 bytes, so an index of 2 starts at (2 - 1) *
                                ' 96 + 1 = 97.
                                Dim p As Long = (ScadTool.IndToriz(ix, jy, kz) - 1) * 96 + 1
                                With SIRCADdata.SChai(ix, jy, kz)
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 32, p, True))
                                    .WXYORI = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .WYYORI = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .FXLCR = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 1, p, True))
                                    .FXYORI = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .FYLCR = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 1, p, True))
                                    .FYYORI = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .XANGLE = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .YANGLE = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .TKai = Val(ScadTool.FileGetInteger(Jhandle, p))
                                    .BKai = Val(ScadTool.FileGetInteger(Jhandle, p))
                                    ' This 2-character read keeps its place between BKai and
                                    ' TOFSETF, but the value it puts in Space is replaced by the
                                    ' 6-character read at the end of the record.
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 2, p, True))
                                    ' TOFSETF and BOFSETF each come from FileGetChar and are each
                                    ' followed by three Single values for X, Y and Z, so the two
                                    ' offset groups share one layout.
                                    .TOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(Jhandle, p))
                                    .TOFSETX = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .TOFSETY = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .TOFSETZ = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .BOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(Jhandle, p))
                                    .BOFSETX = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .BOFSETY = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .BOFSETZ = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 6, p, True))
                                End With
                                '----------------<< XX3SCJOI.DAT >>-------------------
                                If Khandle > 0 Then
                                    ' SCjoi records are only 8 bytes, so an index of 2 starts at
                                    ' byte 9. The separate variable pk keeps this offset apart
                                    ' from p, which belongs to the SChai record.
                                    Dim pk As Long = (ScadTool.IndToriz(ix, jy, kz) - 1) * 8 + 1
                                    With SIRCADdata.SCjoi(ix, jy, kz)
                                        .JOIF = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                        .JOIL = Val(ScadTool.FileGetSingle(Khandle, pk))
                                        .SIGU = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                        .SIGD = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                        .Space = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                    End With
                                End If
                            Next ix
                        Next jy
                    Next kz
                End If
                ' As in Access3FFhai, a failure partway leaves the earlier records filled while
                ' the function returns False.
                Access3SChai = True
            Catch
                eret = True
            Finally
                If Jhandle > 0 Then FileClose(Jhandle)
                If Khandle > 0 Then FileClose(Khandle)
            End Try
            '----------------<< ファイルクローズ 2台同時に  >>-------------------

            '----------------<< 最終処理 >>-------------------
            DataIO.ReadOut(EncodedStringTable.DecodeAt19724Len16())
            DataIO.ReadOut(EncodedStringTable.DecodeAt19618Len12())
        End If
    End Function
#End Region

#Region "柱・壁仮変数読込み"
    '   柱・壁フォルダー内(XX3RCHAI.DAT/XX3RCFKS.DAT)からの読込
    '===============================================
    '   <<<< SS3RCHAI.DAT/SS3RCFKS.DAT の読込み >>>>
    '===============================================
    Public Shared Function Access3RChai() As Boolean

        ' Same flow again, for RChai and RCfks. Each RCfks record also holds nested TekM and TekS
        ' entries and an adjustment of MW.
        Access3RChai = False

        '----------------<< 宣言 >>-------------------
        Dim Wfhf As String = ""             '<- 前のファイル名 ->
        Dim Wfkf As String = ""

        Dim ix As Integer, jy As Integer, kz As Integer
        Dim Jhandle As Integer
        Dim Khandle As Integer
        ' Loop counters for the three TekM entries and the two TekS entries read from each RCfks
        ' record.
        Dim sy As Integer, tk As Integer

        Dim eret As Boolean

        '----------------<< 初期処理 >>-------------------
        Jhandle = 0
        Khandle = 0
        eret = False
        ' Reset before the path check, as in the other two functions, so stale RChai and RCfks
        ' data never outlives a call.
        ReDim SIRCADdata.RChai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz)
        ReDim SIRCADdata.RCfks(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz)

        Wfhf = DataIO.ReadIn(EncodedStringTable.DecodeAt19552Len16()) '<- 前のファイル名
        Wfkf = DataIO.ReadIn(EncodedStringTable.DecodeAt19380Len18())

        '----------------<< メイン処理 >>-------------------
        If Wfhf <> "" Then

            '----------------<< ファイルオープン 2台同時に >>-------------------
            Try
                '----------------<< XX3RCHAI.DAT >>-------------------
                If Dir(Wfhf) <> "" Then
                    Jhandle = FreeFile()
                    FileOpen(Jhandle, Wfhf, OpenMode.Binary)
                End If
                '----------------<< XX3RCFKS.DAT >>-------------------
                If Dir(Wfkf) <> "" Then
                    Khandle = FreeFile()
                    FileOpen(Khandle, Wfkf, OpenMode.Binary)
                End If
                '----------------<< XX3RCHAI.DAT >>-------------------
                If Jhandle > 0 Then
                    For kz = 1 To SIRCADdata.Nspz
                        For jy = 1 To SIRCADdata.Nspy + 1
                            For ix = 1 To SIRCADdata.Nspx + 1
                                ' RChai also uses 96-byte records, but its layout differs from
                                ' SChai's: four Single values, TYORIX to BYORIY, follow the
                                ' one-character YORI.
                                Dim p As Long = (ScadTool.IndToriz(ix, jy, kz) - 1) * 96 + 1
                                With SIRCADdata.RChai(ix, jy, kz)
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 32, p, True))
                                    .YORI = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 1, p, True))
                                    .TYORIX = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .TYORIY = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .BYORIX = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .BYORIY = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .SYUTENI = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 1, p, True))
                                    .SYUTENT = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 2, p, True))
                                    .Angle = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .TKai = Val(ScadTool.FileGetInteger(Jhandle, p))
                                    .BKai = Val(ScadTool.FileGetInteger(Jhandle, p))
                                    ' The value this 4-character read puts in Space is overwritten
                                    ' by the 6-character read that ends the record, but the read
                                    ' keeps its place between BKai and TOFSETF.
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 4, p, True))
                                    .TOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(Jhandle, p))
                                    .TOFSETX = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .TOFSETY = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .TOFSETZ = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .BOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(Jhandle, p))
                                    .BOFSETX = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .BOFSETY = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .BOFSETZ = Val(ScadTool.FileGetSingle(Jhandle, p))
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(Jhandle, 6, p, True))
                                End With
                                '----------------<< XX3RCFKS.DAT >>-------------------
                                If Khandle > 0 Then
                                    ' RCfks has the largest stride, 128 bytes, so an index of 2
                                    ' starts at (2 - 1) * 128 + 1 = 129.
                                    Dim pk As Long = (ScadTool.IndToriz(ix, jy, kz) - 1) * 128 + 1
                                    With SIRCADdata.RCfks(ix, jy, kz)
                                        .LW = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .DW = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .RW = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .UW = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .LDS = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                        .LDx = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .LDy = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .RDS = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                        .RDx = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .RDy = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .RUS = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                        .RUx = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .RUy = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .LUS = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                        .LUx = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        .LUy = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        ' MW follows the four corner groups; its value is only
                                        ' adjusted after the whole record has been read.
                                        .MW = Val(ScadTool.FileGetInteger(Khandle, pk))
                                        ' ReDim gives TekM indices 0 to 3 and TekS indices 0 to 2
                                        ' in each record. The loops fill only 1 to 3 and 1 to 2,
                                        ' so element 0 of each keeps its default.
                                        ReDim .TekM(3)
                                        ReDim .TekS(2)
                                        ' Each TekM and TekS entry is read as a one-character KEI,
                                        ' an Integer num and a Single LENG, with all three TekM
                                        ' entries read before the two TekS entries.
                                        For sy = 1 To 3
                                            .TekM(sy).KEI = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                            .TekM(sy).num = Val(ScadTool.FileGetInteger(Khandle, pk))
                                            .TekM(sy).LENG = Val(ScadTool.FileGetSingle(Khandle, pk))
                                        Next sy
                                        For tk = 1 To 2
                                            .TekS(tk).KEI = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 1, pk, True))
                                            .TekS(tk).num = Val(ScadTool.FileGetInteger(Khandle, pk))
                                            .TekS(tk).LENG = Val(ScadTool.FileGetSingle(Khandle, pk))
                                        Next tk
                                        ' An 18-character read closes the record after the TekS
                                        ' entries.
                                        .Space = MyboxLib.NoSpc(ScadTool.FileGetString(Khandle, 18, pk, True))
                                        ' A stored MW of exactly 8224 is replaced with 0; any
                                        ' other value, including 0, is kept as read.
                                        If .MW = 8224 Then .MW = 0
                                    End With
                                End If
                            Next ix
                        Next jy
                    Next kz
                End If
                ' True only after every grid point has been read without an exception; a missing
                ' RCfks file still gives True, with RCfks left empty.
                Access3RChai = True
            Catch
                eret = True
            Finally
                ' Closes each file that was opened, even after an exception, so no handle stays
                ' open for the next call.
                If Jhandle > 0 Then FileClose(Jhandle)
                If Khandle > 0 Then FileClose(Khandle)
            End Try
            '----------------<< ファイルクローズ 2台同時に >>-------------------

            '----------------<< 最終処理 >>-------------------
            DataIO.ReadOut(EncodedStringTable.DecodeAt19552Len16())
            ' Paired with the ReadIn calls above through the same two keys, and reached whether or
            ' not the reads succeeded.
            DataIO.ReadOut(EncodedStringTable.DecodeAt19380Len18())
        End If
    End Function

#End Region

End Class
