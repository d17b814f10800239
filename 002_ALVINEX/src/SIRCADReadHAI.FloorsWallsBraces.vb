' Loads three grid-based binary data sets into shared arrays on SIRCADdata: braces grouped by
' level, floor-level records per grid point, and wall records in two sets per level. Each function
' gets a file path from DataIO.ReadIn with a key, opens the file in Binary mode if it exists,
' reads fixed-size records at computed byte positions, closes the file in Finally, and calls
' DataIO.ReadOut with the same key. SIRCADdata.Nspx, Nspy and Nspz set the array bounds, so they
' must hold the grid size before any call. Each function returns False when the path is empty or a
' read throws, and True otherwise, even when the file does not exist.
Imports App.Resources

Partial Public Class SIRCADReadHAI

    ''' <summary>
    ''' Reads brace records grouped by level. A header of 6-byte entries at the start of the file
    ''' gives each level's record count and the 1-based number of its first record, and the records
    ''' are 96 bytes each after a 612-byte header area. Results land in SIRCADdata.HBRAhai(level, n)
    ''' with n counted from 1, and the header values go to HBRAhaiInfo.
    ''' </summary>
    Public Shared Function Access3HBRAhai() As Boolean
        Dim bRtn As Boolean = False
        Dim sFilePath As String = ""
        Dim FN As String = ""
        Dim ReadSize As Integer = 0
        Dim LopCntZ As Integer
        Dim ErrF As Boolean = False
        Dim COUNTmax As Integer = 1
        Dim ReadPTR As Long

        ' One-element placeholder that remains whenever the file is not opened, so callers always
        ' see an allocated array.
        SIRCADdata.HBRAhai = New ScadHAIStructure.HBRAxHAITI(0, 0) {}
        Dim hRecZ(0) As Integer
        Dim hHeadRecZ(0) As Long

        ' ReadIn turns the key into a file path; an empty result skips everything and the function
        ' returns False.
        sFilePath = DataIO.ReadIn(EncodedStringTable.HbraFileKey())
        If sFilePath <> "" Then
            Try
                ' Dir returns an empty string for a missing file, so the handle stays 0, all reads
                ' are skipped and the function still returns True with the placeholder HBRAhai.
                If Dir(sFilePath) <> "" Then
                    ' FreeFile hands out a positive file number, so ReadSize > 0 below means the
                    ' open was attempted.
                    ReadSize = FreeFile()
                    FileOpen(ReadSize, sFilePath, OpenMode.Binary, , OpenShare.Default)
                End If

                If ReadSize > 0 Then
                    ' Provisional sizing, discarded by the ReDim after the header scan once the
                    ' largest count is known.
                    ReDim SIRCADdata.HBRAhai(SIRCADdata.Nspz + 1, COUNTmax)

                    ReDim hRecZ(SIRCADdata.Nspz + 1)
                    ReDim hHeadRecZ(SIRCADdata.Nspz + 1)
                    ReDim SIRCADdata.HBRAhaiInfo(SIRCADdata.Nspz + 1)

                    ' COUNTmax now tracks the largest record count over all levels, level 0
                    ' included, and becomes the second bound of HBRAhai.
                    COUNTmax = 0
                    For LopCntZ = 0 To (SIRCADdata.Nspz + 1)

                        ' The header entry for level z starts at byte z*6+1 in 1-based file
                        ' positions (level 0 at 1, level 3 at 19), and the count and head record
                        ' are read back-to-back from there.
                        ReadPTR = ((LopCntZ * 6L) + 1)
                        SIRCADdata.HBRAhaiInfo(LopCntZ).RecNum = Val(ScadTool.FileGetInteger(ReadSize, ReadPTR))
                        SIRCADdata.HBRAhaiInfo(LopCntZ).HeadRec = Val(ScadTool.FileGetLong(ReadSize, ReadPTR))
                        ' hRecZ drives the record loop below and hHeadRecZ feeds the record
                        ' position formula.
                        hRecZ(LopCntZ) = SIRCADdata.HBRAhaiInfo(LopCntZ).RecNum
                        hHeadRecZ(LopCntZ) = SIRCADdata.HBRAhaiInfo(LopCntZ).HeadRec
                        If COUNTmax < hRecZ(LopCntZ) Then COUNTmax = hRecZ(LopCntZ)

                    Next
                    ' ReDim without Preserve clears the provisional array; every level gets
                    ' COUNTmax+1 slots, and levels with fewer records leave trailing slots at
                    ' default values.
                    ReDim SIRCADdata.HBRAhai(SIRCADdata.Nspz + 1, COUNTmax)

                    ' Level 0 is skipped here, so its header is read above but none of its records
                    ' are loaded or checked.
                    For LopCntZ = 1 To (SIRCADdata.Nspz + 1)

                        ' A stored count of exactly 8224 is treated as no records: the count is
                        ' zeroed in memory, and the header entry in the open file is rewritten
                        ' with that zero count, which Binary mode permits.
                        If hRecZ(LopCntZ) = 8224 Then
                            hRecZ(LopCntZ) = 0
                            SIRCADdata.HBRAhaiInfo(LopCntZ).RecNum = hRecZ(LopCntZ)
                            SIRCADdata.HBRAhaiInfo(LopCntZ).HeadRec = hHeadRecZ(LopCntZ)

                            ReadPTR = (LopCntZ * 6L) + 1

                            ' CShort and CInt fix the written widths at 2 and 4 bytes, matching
                            ' the 6-byte header stride used when reading.
                            Dim sVal As Short = CShort(SIRCADdata.HBRAhaiInfo(LopCntZ).RecNum)
                            FilePut(ReadSize, sVal, ReadPTR)
                            ReadPTR += 2
                            Dim hVal As Integer = CInt(SIRCADdata.HBRAhaiInfo(LopCntZ).HeadRec)
                            FilePut(ReadSize, hVal, ReadPTR)
                            ReadPTR += 4
                        End If

                        ' Runs zero times when the count is 0, including after the 8224 reset.
                        For LopCntY As Integer = 1 To hRecZ(LopCntZ)

                            ' The position is computed afresh for every record, so each record
                            ' starts at its own boundary whatever the previous reads left in
                            ' ReadPTR. Example: HeadRec 1, first record gives 612 + 0*96 + 1 =
                            ' 613; HeadRec 4, third record gives 612 + 5*96 + 1 = 1093.
                            ReadPTR = 612 + ((hHeadRecZ(LopCntZ) + LopCntY - 2) * 96) + 1
                            ' The fields share ReadPTR and are read in file order, so reordering
                            ' these lines would misread the record.
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Fugo = MyboxLib.NoSpc(ScadTool.FileGetString(ReadSize, 32, ReadPTR, True))

                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Lvl = MyboxLib.NoSpc(ScadTool.FileGetString(ReadSize, 1, ReadPTR, True))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).STX = Val(ScadTool.FileGetInteger(ReadSize, ReadPTR))	    ' 起点
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).STY = Val(ScadTool.FileGetInteger(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Slvl = Val(ScadTool.FileGetSingle(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Sdx = Val(ScadTool.FileGetSingle(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Sdy = Val(ScadTool.FileGetSingle(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).SPIN = MyboxLib.NoSpc(ScadTool.FileGetString(ReadSize, 1, ReadPTR, True))	' 起点の内間外間
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).ENX = Val(ScadTool.FileGetInteger(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).ENY = Val(ScadTool.FileGetInteger(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Elvl = Val(ScadTool.FileGetSingle(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Edx = Val(ScadTool.FileGetSingle(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Edy = Val(ScadTool.FileGetSingle(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).EPIN = MyboxLib.NoSpc(ScadTool.FileGetString(ReadSize, 1, ReadPTR, True)) ' 終点の内間外間
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Danmen = MyboxLib.NoSpc(ScadTool.FileGetString(ReadSize, 1, ReadPTR, True))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).SKAI = Val(ScadTool.FileGetInteger(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).EKAI = Val(ScadTool.FileGetInteger(ReadSize, ReadPTR))	' 階位置
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).ATTXY = MyboxLib.NoSpc(ScadTool.FileGetChar(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).ATTNO = Val(ScadTool.FileGetInteger(ReadSize, ReadPTR))
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Sstrch = Val(ScadTool.FileGetSingle(ReadSize, ReadPTR))	' 起点の伸ばし寸法
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Estrch = Val(ScadTool.FileGetSingle(ReadSize, ReadPTR))	'終点の伸ばし寸法
                            SIRCADdata.HBRAhai(LopCntZ, LopCntY).Space = MyboxLib.NoSpc(ScadTool.FileGetString(ReadSize, 13, ReadPTR, True))	' 予備

                        Next LopCntY
                    Next LopCntZ
                End If

                ' Reached only if nothing above threw; a missing file also gets here.
                bRtn = True
            Catch ex As Exception
                ' On any exception bRtn stays False, and the arrays keep whatever was read before
                ' the failure.
                ErrF = True ' エラーが発生した時の処理
            Finally
                ' Closes the file after both success and failure.
                If ReadSize > 0 Then
                    FileClose(ReadSize)
                End If
            End Try
            ' Runs whenever the path was non-empty, pairing with the ReadIn call on the same key
            ' whether or not reading succeeded.
            DataIO.ReadOut(EncodedStringTable.HbraFileKey())
        End If


        ' False for an empty path or an exception; True otherwise.
        Return (bRtn)
    End Function

    ' 床レベル高さデータを読み込む
    Public Shared Function Access3YUKAhai() As Boolean
        ' Floor records are 64 bytes each, addressed by the 1-based node number from
        ' ScadTool.IndNode, one per grid point (x, y, level) including indices 0 and N+1 on every
        ' axis.
        Dim bRtn As Boolean = False
        Dim FN As String = ""
        Dim BLOCKRecord As Integer = 0
        Dim ErrF As Boolean = False


        ' Kept as a one-element array when the path is empty or the file is absent, since the full
        ' ReDim only runs after a successful open.
        SIRCADdata.YUKAhai = _
            New ScadHAIStructure.YUKAxHAITI(0, 0, 0) {}
        FN = DataIO.ReadIn(EncodedStringTable.YukaFileKey())
        If FN <> "" Then

            Try
                If Dir(FN) <> "" Then
                    BLOCKRecord = FreeFile()
                    FileOpen(BLOCKRecord, FN, OpenMode.Binary, , OpenShare.Default)
                End If

                If BLOCKRecord > 0 Then

                    ReDim SIRCADdata.YUKAhai( _
                        SIRCADdata.Nspx + 1, _
                        SIRCADdata.Nspy + 1, _
                         SIRCADdata.Nspz + 1)

                    ' Y	X	LEVEL
                    For LopCntZ As Integer = 0 To (SIRCADdata.Nspz + 1)                ' 床LEVEL

                        For LopCntY As Integer = 0 To (SIRCADdata.Nspy + 1)     ' スパンY

                            For LopCntX As Integer = 0 To (SIRCADdata.Nspx + 1) ' スパンX
                                ' Byte position = (node - 1) * 64 + 1, so node 1 starts at byte 1
                                ' and node 5 at 257. IndNode alone fixes where each point lives,
                                ' so the loop order does not affect the result.
                                Dim ind As Long = (ScadTool.IndNode(LopCntX, LopCntY, LopCntZ) - 1L) * 64 + 1 ' ヘッダあり 20080618 
                                With SIRCADdata.YUKAhai(LopCntX, LopCntY, LopCntZ)

                                    ' The fields share ind and are read in file order: a 32-byte
                                    ' symbol, four coordinates, two singles, then the reserved
                                    ' bytes.
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 32, ind, True))

                                    .STX = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .STY = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .ENX = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .ENY = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .DEX = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .DEY = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 12 + 4, ind, True))  ' 12=ID8,4=MOV



                                End With
                            Next LopCntX
                        Next LopCntY
                    Next LopCntZ
                End If

                ' A missing file also returns True, leaving the placeholder array.
                bRtn = True
            Catch ex As Exception
                ErrF = True ' エラーが発生した時の処理
            Finally
                If BLOCKRecord > 0 Then
                    FileClose(BLOCKRecord)
                End If
            End Try
            ' Pairs with the ReadIn call above on the same key.
            DataIO.ReadOut(EncodedStringTable.YukaFileKey())
        End If


        Return (bRtn)
    End Function ' 床レベル高さデータを読み込む
    ' 壁の位置データを読み込む
    Public Shared Function Access3KABEhai() As Boolean
        ' Wall records are 64 bytes each, at positions given by ScadTool.GhiRec, in two sets per
        ' level chosen by the last index, 0 and 1.
        Dim bRtn As Boolean = False
        Dim FN As String
        Dim BLOCKRecord As Integer = 0
        Dim ErrF As Boolean = False


        Dim iNo As Integer = 0
        Dim iXpos As Integer = 0
        Dim iYpos As Integer = 0
        Dim iZpos As Integer = 0

        ' Unlike the other two readers, this allocates the full array before the file check, so a
        ' missing file leaves every slot at its default value. The level bound is Nspz rather than
        ' Nspz+1, and level 0 is never filled.
        SIRCADdata.KABEhai = _
            New ScadHAIStructure.KABExHAITI(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz, 1) {}

        FN = DataIO.ReadIn(EncodedStringTable.KabeFileKey())
        If FN <> "" Then

            Try
                If Dir(FN) <> "" Then
                    BLOCKRecord = FreeFile()
                    FileOpen(BLOCKRecord, FN, OpenMode.Binary, , OpenShare.Default)
                End If

                If BLOCKRecord > 0 Then

                    ' X	Y	LEVEL
                    For iZpos = 1 To SIRCADdata.Nspz
                        ' Reset at each level because the second pass sets iNo to 1.
                        iNo = 0
                        ' Set 0 pass: Y runs from 1, and X covers 0 through Nspx+1.
                        For iYpos = 1 To (SIRCADdata.Nspy + 1)
                            For iXpos = 0 To (SIRCADdata.Nspx + 1)

                                ' Example: GhiRec 1 gives byte 1, and GhiRec 3 gives byte 129.
                                Dim ind As Long = (ScadTool.GhiRec(iXpos, iYpos, iZpos, iNo) - 1L) * 64 + 1

                                With SIRCADdata.KABEhai(iXpos, iYpos, iZpos, iNo)
                                    ' Read order follows the record: a 32-byte symbol, four
                                    ' coordinates, four pairs of a one-character type and a
                                    ' single, then 4 reserved bytes.
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 32, ind, True))
                                    .Xi = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .Yi = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .Xj = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .Yj = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 1, ind, True))
                                    .YORII = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .LRT = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 1, ind, True))
                                    .LRI = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .DWT = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 1, ind, True))
                                    .DWI = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .UPT = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 1, ind, True))
                                    .UPI = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 4, ind, True))

                                End With


                            Next iXpos
                        Next iYpos

                        ' Y	X	LEVEL
                        iNo = 1
                        ' Set 1 swaps the ranges, so Y=0 is never filled for set 0 and X=0 is
                        ' never filled for set 1.
                        For iXpos = 1 To (SIRCADdata.Nspx + 1)
                            For iYpos = 0 To (SIRCADdata.Nspy + 1)
                                Dim ind As Long = (ScadTool.GhiRec(iXpos, iYpos, iZpos, iNo) - 1L) * 64 + 1
                                With SIRCADdata.KABEhai(iXpos, iYpos, iZpos, iNo)
                                    ' Same layout as the set 0 pass, so a change to the record
                                    ' format must be made in both places.
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 32, ind, True))

                                    .Xi = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .Yi = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .Xj = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .Yj = Val(ScadTool.FileGetInteger(BLOCKRecord, ind))
                                    .YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 1, ind, True))
                                    .YORII = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .LRT = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 1, ind, True))
                                    .LRI = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .DWT = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 1, ind, True))
                                    .DWI = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .UPT = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 1, ind, True))
                                    .UPI = Val(ScadTool.FileGetSingle(BLOCKRecord, ind))
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(BLOCKRecord, 4, ind, True))

                                End With
                            Next iYpos
                        Next iXpos
                    Next iZpos
                End If

                ' Also reached when the file is absent, returning the default-filled array.
                bRtn = True
            Catch ex As Exception
                ErrF = True ' エラーが発生した時の処理
            Finally
                If BLOCKRecord > 0 Then
                    FileClose(BLOCKRecord)
                End If
            End Try
            ' Pairs with the ReadIn call above on the same key, whatever the outcome of the read.
            DataIO.ReadOut(EncodedStringTable.KabeFileKey())
        End If

        ' False for an empty path or an exception; True otherwise.
        Return (bRtn)
    End Function ' 壁の位置データを読み込む
End Class
