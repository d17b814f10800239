' Fills the shared arrays SIRCADdata.RGhai and SIRCADdata.RGfks from two binary files made of
' fixed 128-byte records, one record per grid element. The arrays are sized from SIRCADdata.Nspx,
' Nspy and Nspz, and ScadTool.GhiRec gives the record number for each element, so both must be set
' before this function is called. The first file fills RGhai; the second fills RGfks at the same
' record numbers and is read only when it exists. Both files are closed in a Finally block, and
' both keys are then passed to DataIO.ReadOut. The Boolean result is True only when the Try block
' finishes without an exception.
Partial Public Class SIRCADReadHAI

    ' SIRCAD用HAIの読込み
    Public Shared Function Access3RGhai() As Boolean

        ' ret stays False unless the Try block runs to its end, so callers get False when no path
        ' comes back for the first file or when any open or read throws.
        Dim ret As Boolean = False
        Dim htFile, fksFile As String
        ' File numbers, where zero means the file was not opened; that zero test decides both
        ' whether records are read and whether Finally closes the file.
        Dim ff1, ff2 As Integer
        ' Byte position handed to each read, 1-based as in VB binary file access; for record r it
        ' starts at (r - 1) * 128 + 1.
        Dim px As Long
        Dim f, g, h, m As Integer
        Dim errorBln As Boolean = False
        htFile = ""
        fksFile = ""
        ff1 = 0
        ff2 = 0

        ' Each dimension runs from 0 to its bound, so with Nspx = 2, Nspy = 1 and Nspz = 3 the
        ' array is 4 x 3 x 5 x 2 elements; the last index m only ever takes 0 or 1. ReDim without
        ' Preserve discards data from any earlier call, so elements not read below keep default
        ' values.
        ReDim SIRCADdata.RGhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)
        ' RGfks gets the same shape so both arrays share the (f, g, h, m) index; it is reset even
        ' when the second file is absent, leaving every element at its default.
        ReDim SIRCADdata.RGfks(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)

        ' The two keys are looked up through DataIO.ReadIn and the results are used as file paths;
        ' the same two keys go to DataIO.ReadOut after reading.
        htFile = DataIO.ReadIn(App.Resources.EncodedStringTable.DecodeAt18652Len16())
        fksFile = DataIO.ReadIn(App.Resources.EncodedStringTable.DecodeAt18418Len18())

        ' Without a path for the first file nothing is opened and ReadOut is not called, and the
        ' function returns False, though both arrays have already been reset.
        If htFile <> "" Then
            Try
                ' Dir returns an empty string when no file matches, so a missing file leaves its
                ' number at zero instead of making FileOpen throw.
                If Dir(htFile) <> "" Then
                    ' FreeFile is called right before each FileOpen, so the first file's number is
                    ' already in use when the second one is chosen and the two numbers differ.
                    ff1 = FreeFile()
                    FileOpen(ff1, htFile, OpenMode.Binary)
                End If

                ' The second file is optional: if it is missing, only RGhai is filled and ret can
                ' still become True.
                If Dir(fksFile) <> "" Then
                    ff2 = FreeFile()
                    FileOpen(ff2, fksFile, OpenMode.Binary)
                End If

                ' If the first file does not exist, no record is read at all and ret still becomes
                ' True, so a True result alone does not prove that RGhai was filled.
                If ff1 > 0 Then

                    'Soutu 1,Soutu 2 B=0 SL-SL  A=0 SL-EN  B=1 EN-SL  A=1 EN-EN
                    For h = 1 To SIRCADdata.Nspz + 1
                        ' The m = 0 pass runs f from 0 and g from 1, and the m = 1 pass below
                        ' swaps that, with f from 1 and g from 0. The two passes fill separate
                        ' elements, and index 0 of h is never read.
                        m = 0
                        For g = 1 To SIRCADdata.Nspy + 1
                            For f = 0 To SIRCADdata.Nspx + 1
                                ' GhiRec maps each element to a 1-based record number, so record 3
                                ' starts at byte (3 - 1) * 128 + 1 = 257. px is set afresh for
                                ' every element, so the loop order does not change which bytes end
                                ' up in which element.
                                px = (ScadTool.GhiRec(f, g, h, m) - 1) * 128 + 1

                                ' The reads below follow the record's field order, and each one is
                                ' handed px, so adding, dropping or resizing one read would
                                ' misalign every later field of the record. String fields pass
                                ' through MyboxLib.NoSpc before they are stored.
                                SIRCADdata.RGhai(f, g, h, m).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 32, px, True))             '符号
                                SIRCADdata.RGhai(f, g, h, m).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 1, px, True))            '寄り種
                                SIRCADdata.RGhai(f, g, h, m).YORIS = Val(ScadTool.FileGetSingle(ff1, px))           '寄り寸法
                                SIRCADdata.RGhai(f, g, h, m).LSUIHEI = Val(ScadTool.FileGetSingle(ff1, px))         '左水平面
                                SIRCADdata.RGhai(f, g, h, m).RSUIHEI = Val(ScadTool.FileGetSingle(ff1, px))         '右水平面
                                SIRCADdata.RGhai(f, g, h, m).Level = Val(ScadTool.FileGetSingle(ff1, px))           'レベル
                                SIRCADdata.RGhai(f, g, h, m).STLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 1, px, True))
                                SIRCADdata.RGhai(f, g, h, m).STX = Val(ScadTool.FileGetInteger(ff1, px))                    '始点位置Ｘ
                                SIRCADdata.RGhai(f, g, h, m).STY = Val(ScadTool.FileGetInteger(ff1, px))                    '始点位置Ｙ
                                SIRCADdata.RGhai(f, g, h, m).ENLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 1, px, True))
                                SIRCADdata.RGhai(f, g, h, m).ENX = Val(ScadTool.FileGetInteger(ff1, px))                     '終点位置Ｘ
                                SIRCADdata.RGhai(f, g, h, m).ENY = Val(ScadTool.FileGetInteger(ff1, px))                     '終点位置Ｙ
                                SIRCADdata.RGhai(f, g, h, m).DELNG = Val(ScadTool.FileGetSingle(ff1, px))
                                ' Space receives this one-character read, but the 20-character
                                ' filler read further down overwrites it, so only the filler value
                                ' remains in Space.
                                SIRCADdata.RGhai(f, g, h, m).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 1, px, True))
                                SIRCADdata.RGhai(f, g, h, m).DESIN = Val(ScadTool.FileGetSingle(ff1, px))           '曲がり
                                SIRCADdata.RGhai(f, g, h, m).DEATU = Val(ScadTool.FileGetSingle(ff1, px))           '曲がり
                                SIRCADdata.RGhai(f, g, h, m).SOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(ff1, px))     '始点オフセット
                                SIRCADdata.RGhai(f, g, h, m).SOFSETX = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).SOFSETY = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).SOFSETZ = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).EOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(ff1, px))     '終点オフセット
                                SIRCADdata.RGhai(f, g, h, m).EOFSETX = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).EOFSETY = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).EOFSETZ = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).SCUTOFF = Val(ScadTool.FileGetSingle(ff1, px))             'カットオフ
                                SIRCADdata.RGhai(f, g, h, m).ECUTOFF = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).SOutIn = MyboxLib.NoSpc(ScadTool.FileGetChar(ff1, px))      '内外
                                SIRCADdata.RGhai(f, g, h, m).EOutIn = MyboxLib.NoSpc(ScadTool.FileGetChar(ff1, px))

                                ' This filler is the last read of the first file's record and
                                ' replaces the value stored in Space above.
                                SIRCADdata.RGhai(f, g, h, m).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 20, px, True))         'フィラー

                                ' The second file is read only when it was opened, at the same
                                ' record number as the first, so its records line up one to one
                                ' with the first file's records.
                                If ff2 > 0 Then
                                    ' px is recomputed from the same GhiRec entry so the second
                                    ' file is read from the start of the matching record, whatever
                                    ' the reads above left in px.
                                    px = (ScadTool.GhiRec(f, g, h, m) - 1) * 128 + 1
                                    SIRCADdata.RGfks(f, g, h, m).LW = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).DW = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).RW = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).UW = Val(ScadTool.FileGetInteger(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).LDS = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).LDx = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).LDy = Val(ScadTool.FileGetInteger(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).RDS = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).RDx = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).RDy = Val(ScadTool.FileGetInteger(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).RUS = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).RUx = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).RUy = Val(ScadTool.FileGetInteger(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).LUS = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).LUx = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).LUy = Val(ScadTool.FileGetInteger(ff2, px))

                                    ' ReDim gives TekM indexes 0 to 3 and TekS indexes 0 to 2; the
                                    ' loops below fill only from index 1, so index 0 of each stays
                                    ' at its default.
                                    ReDim SIRCADdata.RGfks(f, g, h, m).TekM(3)
                                    ReDim SIRCADdata.RGfks(f, g, h, m).TekS(2)

                                    ' Each of the three TekM groups is stored as KEI, num and LENG
                                    ' in that order, and the two TekS groups that follow use the
                                    ' same layout.
                                    For ff As Integer = 1 To 3
                                        SIRCADdata.RGfks(f, g, h, m).TekM(ff).KEI = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                        SIRCADdata.RGfks(f, g, h, m).TekM(ff).num = Val(ScadTool.FileGetInteger(ff2, px))
                                        SIRCADdata.RGfks(f, g, h, m).TekM(ff).LENG = Val(ScadTool.FileGetSingle(ff2, px))
                                    Next

                                    For ff As Integer = 1 To 2
                                        SIRCADdata.RGfks(f, g, h, m).TekS(ff).KEI = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                        SIRCADdata.RGfks(f, g, h, m).TekS(ff).num = Val(ScadTool.FileGetInteger(ff2, px))
                                        SIRCADdata.RGfks(f, g, h, m).TekS(ff).LENG = Val(ScadTool.FileGetSingle(ff2, px))
                                    Next

                                    ' TekH is one group read in place rather than an array, with
                                    ' the same KEI, num and LENG order as the groups above.
                                    SIRCADdata.RGfks(f, g, h, m).TekH.KEI = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).TekH.num = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).TekH.LENG = Val(ScadTool.FileGetSingle(ff2, px))

                                    ' A 4-character filler closes the second file's record, and
                                    ' its value is stored in Space.
                                    SIRCADdata.RGfks(f, g, h, m).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 4, px, True))

                                End If
                            Next f
                        Next g

                        ' The m = 1 pass repeats both record layouts field by field, so any change
                        ' to a read in the m = 0 pass has to be made here as well.
                        m = 1
                        For f = 1 To SIRCADdata.Nspx + 1
                            For g = 0 To SIRCADdata.Nspy + 1
                                ' Same record-number mapping as in the first pass, now with m = 1.
                                px = (ScadTool.GhiRec(f, g, h, m) - 1) * 128 + 1

                                SIRCADdata.RGhai(f, g, h, m).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 32, px, True))             '符号
                                SIRCADdata.RGhai(f, g, h, m).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 1, px, True))            '寄り種
                                SIRCADdata.RGhai(f, g, h, m).YORIS = Val(ScadTool.FileGetSingle(ff1, px))           '寄り寸法
                                SIRCADdata.RGhai(f, g, h, m).LSUIHEI = Val(ScadTool.FileGetSingle(ff1, px))         '左水平面
                                SIRCADdata.RGhai(f, g, h, m).RSUIHEI = Val(ScadTool.FileGetSingle(ff1, px))         '右水平面
                                SIRCADdata.RGhai(f, g, h, m).Level = Val(ScadTool.FileGetSingle(ff1, px))           'レベル
                                SIRCADdata.RGhai(f, g, h, m).STLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 1, px, True))
                                SIRCADdata.RGhai(f, g, h, m).STX = Val(ScadTool.FileGetInteger(ff1, px))                    '始点位置Ｘ
                                SIRCADdata.RGhai(f, g, h, m).STY = Val(ScadTool.FileGetInteger(ff1, px))                    '始点位置Ｙ
                                SIRCADdata.RGhai(f, g, h, m).ENLCR = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 1, px, True))
                                SIRCADdata.RGhai(f, g, h, m).ENX = Val(ScadTool.FileGetInteger(ff1, px))                     '終点位置Ｘ
                                SIRCADdata.RGhai(f, g, h, m).ENY = Val(ScadTool.FileGetInteger(ff1, px))                     '終点位置Ｙ
                                SIRCADdata.RGhai(f, g, h, m).DELNG = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 1, px, True))
                                SIRCADdata.RGhai(f, g, h, m).DESIN = Val(ScadTool.FileGetSingle(ff1, px))           '曲がり
                                SIRCADdata.RGhai(f, g, h, m).DEATU = Val(ScadTool.FileGetSingle(ff1, px))           '曲がり
                                SIRCADdata.RGhai(f, g, h, m).SOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(ff1, px))     '始点オフセット
                                SIRCADdata.RGhai(f, g, h, m).SOFSETX = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).SOFSETY = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).SOFSETZ = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).EOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(ff1, px))     '終点オフセット
                                SIRCADdata.RGhai(f, g, h, m).EOFSETX = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).EOFSETY = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).EOFSETZ = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).SCUTOFF = Val(ScadTool.FileGetSingle(ff1, px))             'カットオフ
                                SIRCADdata.RGhai(f, g, h, m).ECUTOFF = Val(ScadTool.FileGetSingle(ff1, px))
                                SIRCADdata.RGhai(f, g, h, m).SOutIn = MyboxLib.NoSpc(ScadTool.FileGetChar(ff1, px))      '内外
                                SIRCADdata.RGhai(f, g, h, m).EOutIn = MyboxLib.NoSpc(ScadTool.FileGetChar(ff1, px))

                                SIRCADdata.RGhai(f, g, h, m).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ff1, 20, px, True))         'フィラー

                                ' As in the first pass, the second file is read only when it was
                                ' opened, at the same record number.
                                If ff2 > 0 Then
                                    px = (ScadTool.GhiRec(f, g, h, m) - 1) * 128 + 1
                                    SIRCADdata.RGfks(f, g, h, m).LW = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).DW = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).RW = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).UW = Val(ScadTool.FileGetInteger(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).LDS = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).LDx = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).LDy = Val(ScadTool.FileGetInteger(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).RDS = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).RDx = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).RDy = Val(ScadTool.FileGetInteger(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).RUS = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).RUx = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).RUy = Val(ScadTool.FileGetInteger(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).LUS = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).LUx = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).LUy = Val(ScadTool.FileGetInteger(ff2, px))

                                    ' Index 0 of TekM and TekS stays unused here as well, because
                                    ' the loops start at 1.
                                    ReDim SIRCADdata.RGfks(f, g, h, m).TekM(3)
                                    ReDim SIRCADdata.RGfks(f, g, h, m).TekS(2)

                                    For ff As Integer = 1 To 3
                                        SIRCADdata.RGfks(f, g, h, m).TekM(ff).KEI = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                        SIRCADdata.RGfks(f, g, h, m).TekM(ff).num = Val(ScadTool.FileGetInteger(ff2, px))
                                        SIRCADdata.RGfks(f, g, h, m).TekM(ff).LENG = Val(ScadTool.FileGetSingle(ff2, px))
                                    Next

                                    For ff As Integer = 1 To 2
                                        SIRCADdata.RGfks(f, g, h, m).TekS(ff).KEI = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                        SIRCADdata.RGfks(f, g, h, m).TekS(ff).num = Val(ScadTool.FileGetInteger(ff2, px))
                                        SIRCADdata.RGfks(f, g, h, m).TekS(ff).LENG = Val(ScadTool.FileGetSingle(ff2, px))
                                    Next

                                    SIRCADdata.RGfks(f, g, h, m).TekH.KEI = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 1, px, True))
                                    SIRCADdata.RGfks(f, g, h, m).TekH.num = Val(ScadTool.FileGetInteger(ff2, px))
                                    SIRCADdata.RGfks(f, g, h, m).TekH.LENG = Val(ScadTool.FileGetSingle(ff2, px))

                                    SIRCADdata.RGfks(f, g, h, m).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ff2, 4, px, True))

                                End If
                            Next g
                        Next f
                    Next

                End If

                ' Reached only when every open and every read succeeded, or when the first file
                ' did not exist.
                ret = True
            Catch ex As Exception
                ' Any exception, such as a read past the end of a file or an index outside GhiRec
                ' or the arrays, stops reading at once. Elements already read stay filled, and the
                ' function returns False.
                errorBln = True
            Finally
                ' Both files are closed here, whatever the outcome, before the ReadOut calls run.
                If ff1 > 0 Then FileClose(ff1)
                If ff2 > 0 Then FileClose(ff2)
            End Try

            '読込みファイルがある場合は読込みファイルを全て削除する
            DataIO.ReadOut(App.Resources.EncodedStringTable.DecodeAt18652Len16())
            ' Both keys are passed to ReadOut whether reading succeeded, failed or found no file,
            ' as long as a path came back for the first file.
            DataIO.ReadOut(App.Resources.EncodedStringTable.DecodeAt18418Len18())
        End If

        ' True after a completed Try block, and False when no path came back for the first file or
        ' when an exception was caught.
        Return ret

    End Function

End Class
