' Loads three binary structure files into shared SIRCADdata arrays: XWhai and VVThai, indexed by
' floor and record number, and VBRAhai, indexed by grid position, level and layer. Each loader
' gets its file path from DataIO.ReadIn with a key from EncodedStringTable, reads the file, and
' then calls DataIO.ReadOut with the same key. The two floor-indexed files start with a 6-byte
' header entry per floor, holding a 2-byte record count and a 4-byte head record number, followed
' by fixed-size records from byte 613 on. The grid file has no header and is addressed through
' ScadTool.GhiRec. All three loaders depend on Nspx, Nspy and Nspz being set before they run.
Imports ALVINEX.ScadHAIStructure
Imports ClientDll
Imports App.Resources


Partial Public Class SIRCADReadHAI

    ''' <summary>
    ''' Returns True once a non-empty path is read, even if no file exists at that path. It returns
    ''' False when the path is empty or when any exception occurs, because the Catch swallows the
    ''' exception.
    ''' </summary>
    Public Shared Function Access3XWThai() As Boolean
        Dim XWTFileName As String
        Dim FileidXWT As Integer
        Dim XWThaiInfo As New KORECxHAITI

        Access3XWThai = False
        XWTFileName = ""
        Dim RecMax As Integer
        Dim Rec() As Long
        RecMax = 1
        ' Shrinks the shared arrays to one element first, so callers see an empty table whenever
        ' nothing is loaded.
        ReDim SIRCADdata.XWhai(0, 0)
        ReDim SIRCADdata.XWnum(0)
        ReDim Rec(0)

        Try
            XWTFileName = DataIO.ReadIn(EncodedStringTable.XwtFileKey())
            If XWTFileName <> "" Then
                If Dir(XWTFileName) <> "" Then
                    ReDim SIRCADdata.XWhai(SIRCADdata.Nspz + 1, RecMax)
                    ReDim SIRCADdata.XWnum(SIRCADdata.Nspz + 1)
                    ReDim Rec(SIRCADdata.Nspz + 1)
                    FileidXWT = FreeFile()
                    FileOpen(FileidXWT, XWTFileName, OpenMode.Binary)
                    ' RecMax restarts at 0 and rises to the largest per-floor count, which becomes
                    ' the second dimension of XWhai.
                    RecMax = 0
                    Dim XsPos2 As Long
                    For i As Integer = 0 To SIRCADdata.Nspz + 1
                        ' Header entries are 6 bytes each, starting at byte 1. For example, i = 0
                        ' is at byte 1 and i = 2 is at byte 13.
                        XsPos2 = i * 6 + 1
                        ' Both reads use the same XsPos2 variable, so the count is read first and
                        ' the head record second. The write-back below uses the same layout: an
                        ' Int16 followed by a 4-byte Integer.
                        XWThaiInfo.RecNum = Val(ScadTool.FileGetInteger(FileidXWT, XsPos2))
                        XWThaiInfo.HeadRec = Val(ScadTool.FileGetLong(FileidXWT, XsPos2))
                        SIRCADdata.XWnum(i) = XWThaiInfo.RecNum
                        Rec(i) = XWThaiInfo.HeadRec
                        If RecMax < SIRCADdata.XWnum(i) Then RecMax = SIRCADdata.XWnum(i)
                    Next i
                    Dim RecMax2 As Integer
                    RecMax2 = 0
                    RecMax2 = SIRCADdata.Nspz + 1
                    ' ReDim without Preserve clears everything, so records are loaded only after
                    ' this. Column 0 of the second dimension is never filled because j starts at
                    ' 1.
                    ReDim SIRCADdata.XWhai(RecMax2, RecMax)
                    For i As Integer = 0 To SIRCADdata.Nspz + 1
                        Dim NewXsPos As Long
                        ' A stored count of exactly 8224 is treated as no records. The count is
                        ' zeroed in memory and rewritten into that floor's header entry in place,
                        ' and the head record is written back unchanged.
                        If SIRCADdata.XWnum(i) = 8224 Then
                            SIRCADdata.XWnum(i) = 0
                            XWThaiInfo.RecNum = SIRCADdata.XWnum(i)
                            XWThaiInfo.HeadRec = Rec(i)
                            NewXsPos = CLng(i) * 6 + 1
                            Dim WriteInt16 As Int16
                            WriteInt16 = XWThaiInfo.RecNum
                            FilePut(FileidXWT, WriteInt16, NewXsPos)
                            NewXsPos += 2
                            Dim WriteInt4 As Integer
                            WriteInt4 = XWThaiInfo.HeadRec
                            FilePut(FileidXWT, WriteInt4, NewXsPos)
                            NewXsPos += 4
                        End If
                        ' When a count is 0 this loop does nothing, so the floor's row keeps
                        ' default values.
                        For j As Integer = 1 To SIRCADdata.XWnum(i)
                            Dim XsPos3 As Long
                            ' Records are 192 bytes (8*24). Rec(i) is the 1-based number of the
                            ' floor's first record, and j counts from 1. For example, Rec(i) = 3
                            ' and j = 2 gives 612 + 3*192 + 1 = 1189.
                            XsPos3 = 612 + (Rec(i) + j - 2) * 8 * 24 + 1
                            ' Each field is read from the shared XsPos3 in the order listed, so
                            ' this sequence must match the record layout exactly. String fields
                            ' are passed through MyboxLib.NoSpc after reading.
                            SIRCADdata.XWhai(i, j).WFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FileidXWT, 32, XsPos3, True))
                            SIRCADdata.XWhai(i, j).KFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(FileidXWT, 32, XsPos3, True))
                            SIRCADdata.XWhai(i, j).STX = Val(ScadTool.FileGetInteger(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).STY = Val(ScadTool.FileGetInteger(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).STXP = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).STYP = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).ENX = Val(ScadTool.FileGetInteger(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).ENY = Val(ScadTool.FileGetInteger(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).ENXP = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).ENYP = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LW = Val(ScadTool.FileGetInteger(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RW = Val(ScadTool.FileGetInteger(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).DWITI = MyboxLib.NoSpc(ScadTool.FileGetString(FileidXWT, 1, XsPos3, True))
                            SIRCADdata.XWhai(i, j).DW = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).UWITI = MyboxLib.NoSpc(ScadTool.FileGetString(FileidXWT, 1, XsPos3, True))
                            SIRCADdata.XWhai(i, j).UW = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(FileidXWT, 1, XsPos3, True))
                            SIRCADdata.XWhai(i, j).YORIS = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).KOSIHF = MyboxLib.NoSpc(ScadTool.FileGetChar(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).KOSIHS = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).KOSIHE = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).TAREHF = MyboxLib.NoSpc(ScadTool.FileGetChar(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).TAREHS = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).TAREHE = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).TKai = Val(ScadTool.FileGetInteger(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).BKai = Val(ScadTool.FileGetInteger(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LDOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LDOFSETX = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LDOFSETY = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LDOFSETZ = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RDOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RDOFSETX = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RDOFSETY = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RDOFSETZ = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LUOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LUOFSETX = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LUOFSETY = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).LUOFSETZ = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RUOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RUOFSETX = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RUOFSETY = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            SIRCADdata.XWhai(i, j).RUOFSETZ = Val(ScadTool.FileGetSingle(FileidXWT, XsPos3))
                            ' The final 11-character field is read into Space and completes the
                            ' 192-byte record.
                            SIRCADdata.XWhai(i, j).Space = MyboxLib.NoSpc(ScadTool.FileGetString(FileidXWT, 11, XsPos3, True))
                        Next j
                    Next i
                    FileClose(FileidXWT)
                End If
                Access3XWThai = True
                ' ReadOut runs only on the success path here, whereas the other two loaders call
                ' it after their Finally block.
                DataIO.ReadOut(EncodedStringTable.XwtFileKey())
            End If
        Catch ex As Exception

            ' The exception is discarded, so the function returns False with whatever was loaded
            ' before the failure.
            Dim StrErr As System.String
            StrErr = ""
        Finally
            ' FileidXWT stays 0 until FreeFile assigns a number, so this close happens only if a
            ' file number was taken.
            If FileidXWT > 0 Then FileClose(FileidXWT)
        End Try
    End Function

    ''' <summary>
    ''' Fills VBRAhai for every grid point (i, j) at each level k, in two layers, L = 0 and L = 1.
    ''' Like the others, it returns True when the path is non-empty and no exception occurs, even if
    ''' the file does not exist.
    ''' </summary>
    Public Shared Function Access3VBRAhai() As Boolean
        Access3VBRAhai = False
        Dim AreaFileName As String
        Dim VBRAfileID As Integer
        AreaFileName = ""
        VBRAfileID = 0
        Dim i As Integer, j As Integer, k As Integer, L As Integer
        Dim isError As Boolean = False
        ' Sized before the path is read, so the array is reset on every call. The bounds are i
        ' 0..Nspx+1, j 0..Nspy+1, k 0..Nspz and L 0..1. Because every loop starts at 1, the
        ' index-0 slots of i, j and k keep default values.
        ReDim SIRCADdata.VBRAhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz, 1)
        AreaFileName = DataIO.ReadIn(EncodedStringTable.VbraFileKey())
        If AreaFileName <> "" Then

            Try
                If Dir(AreaFileName) <> "" Then
                    VBRAfileID = FreeFile()
                    FileOpen(VBRAfileID, AreaFileName, OpenMode.Binary)
                End If
                ' VBRAfileID stays 0 when Dir finds no file, which skips all reading.
                If VBRAfileID > 0 Then
                    For k = 1 To SIRCADdata.Nspz
                        L = 0
                        For j = 1 To SIRCADdata.Nspy + 1
                            For i = 1 To SIRCADdata.Nspx + 1
                                Dim XsPos3 As Long
                                ' GhiRec gives a 1-based record number for the grid point, level
                                ' and layer. Records are 96 bytes (8*12) counted from byte 1 with
                                ' no header, so a record number of 5 gives byte 385.
                                XsPos3 = (ScadTool.GhiRec(i, j, k, L) - 1) * 8 * 12 + 1
                                With SIRCADdata.VBRAhai(i, j, k, L)
                                    ' Fields are read in layout order from the shared position
                                    ' variable: a 32-character name, four integers, twelve
                                    ' singles, two integers and a 4-character trailing field.
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(VBRAfileID, 32, XsPos3, True))
                                    .STX = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos3))
                                    .STY = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos3))
                                    .ENX = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos3))
                                    .ENY = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos3))
                                    .DX1 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .DY1 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .DX2 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .DY2 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .DX3 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .DY3 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .DX4 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .DY4 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .YY1 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .YY2 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .YY3 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .YY4 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos3))
                                    .TKai = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos3))
                                    .BKai = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos3))
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(VBRAfileID, 4, XsPos3, True))
                                End With
                            Next i
                        Next j
                        ' A second pass over the same grid for layer 1, with the same field
                        ' layout. Only the record numbers returned by GhiRec differ.
                        L = 1
                        For j = 1 To SIRCADdata.Nspy + 1
                            For i = 1 To SIRCADdata.Nspx + 1
                                Dim XsPos2 As Long
                                XsPos2 = (ScadTool.GhiRec(i, j, k, L) - 1) * 8 * 12 + 1
                                With SIRCADdata.VBRAhai(i, j, k, L)
                                    .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(VBRAfileID, 32, XsPos2, True))
                                    .STX = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos2))
                                    .STY = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos2))
                                    .ENX = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos2))
                                    .ENY = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos2))
                                    .DX1 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .DY1 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .DX2 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .DY2 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .DX3 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .DY3 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .DX4 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .DY4 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .YY1 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .YY2 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .YY3 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .YY4 = Val(ScadTool.FileGetSingle(VBRAfileID, XsPos2))
                                    .TKai = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos2))
                                    .BKai = Val(ScadTool.FileGetInteger(VBRAfileID, XsPos2))
                                    .Space = MyboxLib.NoSpc(ScadTool.FileGetString(VBRAfileID, 4, XsPos2, True))
                                End With
                            Next i
                        Next j
                    Next k

                End If

                ' Reached even when no file was opened. An exception skips this line, so the
                ' function returns False.
                Access3VBRAhai = True
            Catch
                isError = True
            Finally
                If VBRAfileID > 0 Then FileClose(VBRAfileID)
            End Try
            ' Runs after Finally whenever the path was non-empty, whether loading succeeded or
            ' failed.
            DataIO.ReadOut(EncodedStringTable.VbraFileKey())
        End If
    End Function

    ''' <summary>
    ''' Loads VVThai in the same header-then-records way as Access3XWThai, but with 96-byte records.
    ''' It also keeps each floor's header entry in SIRCADdata.VVThaiInfo.
    ''' </summary>
    Public Shared Function Access3VVThai() As Boolean
        Access3VVThai = False
        Dim VVFileName As String
        Dim VVfileID As Integer
        VVFileName = ""
        VVfileID = 0
        Dim isError As Boolean
        Dim RecMax As Integer
        Dim Num() As Integer
        Dim Rec() As Long
        RecMax = 1
        ReDim SIRCADdata.VVThai(0, 0)
        ReDim Num(0)
        ReDim Rec(0)
        VVFileName = DataIO.ReadIn(EncodedStringTable.VvtFileKey())
        If VVFileName <> "" Then
            Try
                If Dir(VVFileName) <> "" Then
                    VVfileID = FreeFile()
                    FileOpen(VVfileID, VVFileName, OpenMode.Binary)
                End If
                If VVfileID > 0 Then
                    ReDim SIRCADdata.VVThai(SIRCADdata.Nspz + 1, RecMax)
                    ReDim Num(SIRCADdata.Nspz + 1)
                    ReDim Rec(SIRCADdata.Nspz + 1)
                    ' VVThaiInfo keeps each floor's count and head record after this method
                    ' returns. The local Num and Rec copies drive the record loop.
                    ReDim SIRCADdata.VVThaiInfo(SIRCADdata.Nspz + 1)
                    RecMax = 0
                    Dim XsPos2 As Long
                    For i As Integer = 0 To SIRCADdata.Nspz + 1
                        XsPos2 = i * 6 + 1
                        With SIRCADdata.VVThaiInfo(i)
                            .RecNum = Val(ScadTool.FileGetInteger(VVfileID, XsPos2))
                            .HeadRec = Val(ScadTool.FileGetLong(VVfileID, XsPos2))
                        End With
                        Num(i) = SIRCADdata.VVThaiInfo(i).RecNum
                        Rec(i) = SIRCADdata.VVThaiInfo(i).HeadRec
                        If RecMax < Num(i) Then RecMax = Num(i)
                    Next i

                    ReDim SIRCADdata.VVThai(SIRCADdata.Nspz + 1, RecMax)
                    ' Starts at 1, so the header entry for index 0 is read but its records are
                    ' never loaded. Row 0 of VVThai keeps default values.
                    For i As Integer = 1 To SIRCADdata.Nspz + 1
                        Dim NewXsPos As Long
                        If Num(i) = 8224 Then
                            Num(i) = 0
                            SIRCADdata.VVThaiInfo(i).RecNum = Num(i)
                            SIRCADdata.VVThaiInfo(i).HeadRec = Rec(i)
                            NewXsPos = CLng(i) * 6 + 1
                            Dim WriteInt16 As Int16
                            WriteInt16 = SIRCADdata.VVThaiInfo(i).RecNum
                            FilePut(VVfileID, WriteInt16, NewXsPos)
                            NewXsPos += 2
                            Dim WriteInt4 As Integer
                            WriteInt4 = SIRCADdata.VVThaiInfo(i).HeadRec
                            FilePut(VVfileID, WriteInt4, NewXsPos)
                            NewXsPos += 4
                        End If

                        For j As Integer = 1 To Num(i)
                            Dim XsPos3 As Long
                            ' Records are 96 bytes (8*12) after the 612-byte offset. For example,
                            ' Rec(i) = 2 and j = 3 gives 612 + 3*96 + 1 = 901, and Rec(i) = 1, j =
                            ' 1 gives 613.
                            XsPos3 = 612 + (Rec(i) + j - 2) * 8 * 12 + 1
                            SIRCADdata.VVThai(i, j).Fugo = MyboxLib.NoSpc(ScadTool.FileGetString(VVfileID, 32, XsPos3, True))
                            SIRCADdata.VVThai(i, j).STX = Val(ScadTool.FileGetInteger(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).STY = Val(ScadTool.FileGetInteger(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).ENX = Val(ScadTool.FileGetInteger(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).ENY = Val(ScadTool.FileGetInteger(VVfileID, XsPos3))

                            SIRCADdata.VVThai(i, j).DX1 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).DY1 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).DX2 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).DY2 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).DX3 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).DY3 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).DX4 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).DY4 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))

                            SIRCADdata.VVThai(i, j).YY1 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).YY2 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).YY3 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).YY4 = Val(ScadTool.FileGetSingle(VVfileID, XsPos3))

                            SIRCADdata.VVThai(i, j).TKai = Val(ScadTool.FileGetInteger(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).BKai = Val(ScadTool.FileGetInteger(VVfileID, XsPos3))
                            ' ATTXY is a single character read with FileGetChar and passed through
                            ' NoSpc. It is followed by the integer ATTNO and a 1-character Space
                            ' field that ends the record.
                            SIRCADdata.VVThai(i, j).ATTXY = MyboxLib.NoSpc(ScadTool.FileGetChar(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).ATTNO = Val(ScadTool.FileGetInteger(VVfileID, XsPos3))
                            SIRCADdata.VVThai(i, j).Space = MyboxLib.NoSpc(ScadTool.FileGetString(VVfileID, 1, XsPos3, True))
                        Next j
                    Next i
                End If
                ' Set whenever no exception occurred, including when the file was absent and no
                ' records were loaded.
                Access3VVThai = True
            Catch
                isError = True
            Finally
                If VVfileID > 0 Then FileClose(VVfileID)
            End Try
            ' Called after Finally for any non-empty path, so it runs after failures as well as
            ' successes.
            DataIO.ReadOut(EncodedStringTable.VvtFileKey())
        End If
    End Function

End Class
