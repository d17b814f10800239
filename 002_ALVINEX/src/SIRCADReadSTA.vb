' Loads the structural data sets of one job from disk. Each reader asks DataIO.ReadIn for a
' point-file path and a station-file path. It reads the point file, which holds a count, that many
' Fugo entries and then per-point values, and the station file, which holds fixed-length binary
' records. It then hands each key back through DataIO.ReadOut. Some readers fill ByRef arguments
' and others fill shared fields of SIRCADdata, so callers must look where each method writes.
' Arrays are 1-based and slot 0 is left unfilled. LoadMessages and ReadRecordFile read job files
' by path instead.
Imports App.Resources

''' <summary>
''' Holds only Shared members and no fields of its own. Whatever it reads lands in the ByRef
''' arguments or in SIRCADdata, and SIRCADdata.Nspz and SIRCADdata.Z0level decide how wide the point
''' arrays are made.
''' </summary>
Public Class SIRCADReadSTA
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ Принимаем значения
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3BRACsta(ByRef refPOI As ScadSTAStructure.PoiStructure,
                                   ByRef refSTA() As ScadSTAStructure.BRACxSTA) As Integer
        ' Fills refPOI from the BRAC point file and refSTA from the BRAC station file. wRet starts
        ' at 0 and becomes 1 once both files are found, and the checks at the end can then
        ' overwrite it, with an error taking priority. Example: both files read cleanly but the
        ' point count is 0, so the result is -1. If the point file throws but the station file
        ' loads, the result is 0 even though refSTA holds data.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        ' Set by either Catch and never cleared, so a failure in the point file still counts after
        ' the station file has been read without trouble.
        Dim ErFlag As Boolean = False

        ' Both outputs are prepared before any path is looked up. A caller whose key is empty or
        ' whose files are missing still gets refPOI after Initialize and a refSTA holding only
        ' slot 0.
        refPOI.Initialize()

        ' One element, index 0, which the loops never fill. This is all the caller gets when
        ' nothing is read or when the station file is shorter than one record.
        ReDim refSTA(0)

        ' An empty path from ReadIn skips this data set entirely, including the ReadOut for this
        ' key further down.
        Filename1 = DataIO.ReadIn(EncodedStringTable.BracPointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.BracStaKey())
            If Filename2 <> "" Then

                ' Both files have to exist. And evaluates both FileExists calls, and if either
                ' file is missing nothing is opened and wRet stays 0 for the checks at the end.
                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' The point file holds a count N, then N Fugo entries, then the per-point
                        ' values. All Fugo entries come before any value, so the two loops must
                        ' stay separate and in this order.
                        FileOpen(wHandle, Filename1, OpenMode.Binary)
                        Input(wHandle, wNum)
                        ' Sized to upper bound N so the 1-based loop index fits and slot 0 stays
                        ' free. A negative count makes ReDim throw; the Catch then sets ErFlag and
                        ' the call returns 0.
                        ReDim refPOI.Fugo(wNum)
                        ReDim refPOI.Rec(wNum, SIRCADdata.Nspz)
                        ' Num is assigned before any entry is read. A point file that ends early
                        ' therefore still leaves Num = N with only part of the arrays filled, and
                        ' only ErFlag tells the caller.
                        refPOI.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, refPOI.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            ' Reads one value per point into column 1, so columns 2 to Nspz keep
                            ' what ReDim gave them. Example with N = 2: after the count and two
                            ' Fugo entries, the file must supply two more values, one for each
                            ' point.
                            For wJ = 1 To 1
                                Input(wHandle, refPOI.Rec(wI, wJ))
                            Next
                        Next

                    Catch
                        ErFlag = True
                    Finally
                        ' Runs whether or not a read threw, so this handle is released before
                        ' FreeFile picks a number for the station file.
                        FileClose(wHandle)
                    End Try

                    Try

                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 64

                        ' The station file is a run of 64-byte records, and GyouNum = FileLen \ 64
                        ' drops any partial tail. A 200-byte file gives 3 records and its last 8
                        ' bytes are never read. A file under 64 bytes gives 0, so only slot 0
                        ' exists and the loop does not run.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ' GyouNum + 1 slots, so record k lands in refSTA(k) and slot 0 stays as
                        ' ReDim made it.
                        ReDim refSTA(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' File positions for these reads count from 1, hence the + 1: record 1
                            ' starts at byte 1 and record 3 at 64 * 2 + 1 = 129. Pos is recomputed
                            ' from the record number, so a layout slip inside one record cannot
                            ' shift where the next one starts.
                            Dim Pos As Long = (64 * (wI8 - 1)) + 1

                            Dim GyouPos As Integer = 0

                            ' Each element goes through Initialize before its fields are set, so
                            ' members not read below hold whatever Initialize gives them.
                            refSTA(wI8).Initialize()
                            With refSTA(wI8)
                                ' All reads share Pos, so these lines must follow the record's
                                ' field order. The order is a 7-character FUGO, a 2-character Pat,
                                ' five Singles into Sunpo(1) to Sunpo(5), a 1-character MAT, a
                                ' 32-character Space and an integer FileVersion. Moving or
                                ' resizing one read shifts every later field. Text goes through
                                ' MyboxLib.NoSpc and numbers through Val, as in every station
                                ' reader here.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 7, Pos, True))
                                .Pat = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .Sunpo(1) = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .Sunpo(2) = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .Sunpo(3) = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .Sunpo(4) = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .Sunpo(5) = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .MAT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                .FileVersion = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            End With

                        Next

                    Catch
                        ErFlag = True

                    Finally
                        FileClose(wHandle)
                    End Try

                    ' Reached after both Try blocks whether or not either caught something. The
                    ' checks at the end decide whether this 1 survives.
                    wRet = 1

                End If

                ' Each key whose ReadIn returned a path gets its ReadOut, station key first. This
                ' happens even when a file was missing or a read failed.
                DataIO.ReadOut(EncodedStringTable.BracStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.BracPointKey())
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If refPOI.Num = 0 Then
            wRet = -1
        End If

        ' Checked last so that an error outranks the -1 warning.
        If ErFlag Then
            wRet = 0
        End If

        Return wRet

    End Function

    ''' <summary>
    ''' Reads the BW point file into SIRCADdata.BWWpoi and the BW station file into
    ''' SIRCADdata.BWWsta, shared fields rather than arguments, so callers read the results from
    ''' SIRCADdata afterwards. The Boolean result is True once both files were found present;
    ''' station records are 256 bytes long.
    ''' </summary>
    Public Shared Function Access3BWsta() As Boolean
        Dim wRet As Boolean = False
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        ' BWWsta is cut back to slot 0 and BWWpoi goes through Initialize before any lookup, so a
        ' skipped read does not leave earlier BWWsta records behind.
        SIRCADdata.BWWpoi.Initialize()
        ReDim SIRCADdata.BWWsta(0)

        '***************************************
        '***********ファイル名入手
        '***************************************
        Filename1 = DataIO.ReadIn(EncodedStringTable.BwPointKey())
        ' As in the other readers, an empty path skips this data set together with its ReadOut.
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.BwStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Opened for sequential Input, so Input parses the count, the Fugo entries
                        ' and the values as delimited text in file order.
                        FileOpen(wHandle, Filename1, OpenMode.Input)
                        Input(wHandle, wNum)
                        ReDim SIRCADdata.BWWpoi.Fugo(wNum)
                        ' Columns run from 0 to Nspz + 1, though the loop below fills only column
                        ' 1 of each row.
                        ReDim SIRCADdata.BWWpoi.Rec(wNum, SIRCADdata.Nspz + 1)
                        SIRCADdata.BWWpoi.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, SIRCADdata.BWWpoi.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            For wJ = 1 To 1
                                Input(wHandle, SIRCADdata.BWWpoi.Rec(wI, wJ))
                            Next
                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    '***************************************
                    '***********各図データ
                    '***************************************
                    Try
                        ' 256-byte records: a 1024-byte file gives 4 records starting at bytes 1,
                        ' 257, 513 and 769, and a 1023-byte file gives 3.
                        GyouNum = FileLen(Filename2) \ 256

                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim SIRCADdata.BWWsta(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' The 1-based start of record wI8, e.g. 257 for the second record.
                            Dim Pos As Long = (256 * (wI8 - 1)) + 1

                            SIRCADdata.BWWsta(wI8).Initialize()
                            ' Read order: 7-character FUGO, 1-character WTYP, Single ATU,
                            ' 1-character HTYP, then the HAI block and Space.
                            SIRCADdata.BWWsta(wI8).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 7, Pos, True))
                            SIRCADdata.BWWsta(wI8).WTYP = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.BWWsta(wI8).ATU = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.BWWsta(wI8).HTYP = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))

                            ' Twelve HAI entries, each two 3-character strings and a Single PITCH.
                            ' Initialize must give HAI at least indexes 1 to 12; otherwise the
                            ' loop throws, the Catch sets ErFlag and the remaining records are not
                            ' read.
                            For wJ = 1 To 12
                                SIRCADdata.BWWsta(wI8).HAI(wJ).KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                SIRCADdata.BWWsta(wI8).HAI(wJ).KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                SIRCADdata.BWWsta(wI8).HAI(wJ).PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            Next

                            ' The 123-character Space closes the record. The next record's Pos is
                            ' computed afresh, so this width does not move where that record
                            ' starts.
                            SIRCADdata.BWWsta(wI8).Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 123, Pos, True))

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    ' True means both files were present.
                    wRet = True

                End If

                ' The station key is released first, then the point key, each only if its ReadIn
                ' gave a path.
                DataIO.ReadOut(EncodedStringTable.BwStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.BwPointKey())
        End If

        Return wRet

    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3FFsta() As Integer
        ' Reads the FF point file into SIRCADdata.FFpoi and the FF station file into
        ' SIRCADdata.FFsta. It returns the same -1/0/1 scheme as the readers with ByRef arguments,
        ' taking the warning case from SIRCADdata.FFpoi.Num. The point file is read as delimited
        ' text and the station file as 128-byte records.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        ' The shared FF arrays are prepared before any lookup, so a skipped read leaves FFsta with
        ' only slot 0.
        SIRCADdata.FFpoi.Initialize()
        ReDim SIRCADdata.FFsta(0)

        Filename1 = DataIO.ReadIn(EncodedStringTable.FfPointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.FfStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Sequential Input mode; the count comes first and sizes both arrays.
                        FileOpen(wHandle, Filename1, OpenMode.Input)
                        Input(wHandle, wNum)
                        ReDim SIRCADdata.FFpoi.Fugo(wNum)
                        ' Rows have upper bound Nspz + 1, but only column 1 is filled below.
                        ReDim SIRCADdata.FFpoi.Rec(wNum, SIRCADdata.Nspz + 1)
                        SIRCADdata.FFpoi.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, SIRCADdata.FFpoi.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            For wJ = 1 To 1
                                Input(wHandle, SIRCADdata.FFpoi.Rec(wI, wJ))
                            Next
                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    '***************************************
                    '***********各図データ
                    '***************************************
                    Try
                        ' 128-byte records: a 130-byte file gives 1 record, and its 2 extra bytes
                        ' are never read.
                        GyouNum = FileLen(Filename2) \ 128

                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim SIRCADdata.FFsta(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' Record 2 starts at byte 128 + 1 = 129.
                            Dim Pos As Long = (128 * (wI8 - 1)) + 1

                            ' No Initialize is called on FFsta elements, so members not assigned
                            ' here keep the default values ReDim gave them. The record opens with
                            ' a 5-character Dummy and an integer Type.
                            SIRCADdata.FFsta(wI8).Dummy = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.FFsta(wI8).Type = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            ' Nine Singles follow, KEI through GRI. Their order is the record
                            ' layout, so these lines cannot be rearranged.
                            SIRCADdata.FFsta(wI8).KEI = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).Pit = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).Aki = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).BB1 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).BB2 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).FH1 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).FH2 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).STE = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).GRI = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' Six pairs follow, each an integer then a 3-character string, in the
                            ' fixed order DY, DT, DN, UY, UT, UN.
                            SIRCADdata.FFsta(wI8).DYNUM = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).DYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.FFsta(wI8).DTNUM = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).DTKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.FFsta(wI8).DNNUM = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).DNKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.FFsta(wI8).UYNUM = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).UYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.FFsta(wI8).UTNUM = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).UTKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.FFsta(wI8).UNNUM = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).UNKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            ' Four Singles CX, CY, EX and EY, then a 1-character Typ, a
                            ' 2-character KSOU and a Single KLVL.
                            SIRCADdata.FFsta(wI8).CX = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).CY = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).EX = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).EY = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).Typ = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.FFsta(wI8).KSOU = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                            SIRCADdata.FFsta(wI8).KLVL = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' Two 1-character fields, three Singles, an integer KUIM and a Single
                            ' KUIDep follow. A 10-character Space then ends the record.
                            SIRCADdata.FFsta(wI8).DXY = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.FFsta(wI8).KUIT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.FFsta(wI8).KEI2 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).KEI3 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).KUIL = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).KUIM = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).KUIDep = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.FFsta(wI8).Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 10, Pos, True))

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    ' Set once both files existed, whatever the Try blocks caught; the checks
                    ' below may overwrite it.
                    wRet = 1

                End If

                ' ReadOut runs in reverse order of the ReadIn calls.
                DataIO.ReadOut(EncodedStringTable.FfStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.FfPointKey())
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If SIRCADdata.FFpoi.Num = 0 Then
            wRet = -1
        End If

        ' Comes last, so a caught error turns any earlier 1 or -1 into 0.
        If ErFlag Then
            wRet = 0
        End If

        Return wRet

    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3KABEsta(ByRef refPOI As ScadSTAStructure.PoiStructure,
                                   ByRef refSTA() As ScadSTAStructure.KABExSTA) As Integer
        ' Fills refPOI and refSTA from the KABE point and station files, with the same -1/0/1
        ' scheme as the BRAC reader. Station records are 3392 bytes and hold nested blocks of span
        ' and member entries. Most of the work is reading those blocks in the exact order they
        ' occur.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        ' The arguments are prepared before lookup, so an empty key or a missing file still hands
        ' back a refSTA with only slot 0.
        refPOI.Initialize()
        ReDim refSTA(0)

        Filename1 = DataIO.ReadIn(EncodedStringTable.KabePointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.KabeStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Opened in Binary mode, as in the BRAC and YUKA readers. The count, the
                        ' Fugo entries and then one value per point are read in that order.
                        FileOpen(wHandle, Filename1, OpenMode.Binary)
                        Input(wHandle, wNum)
                        ReDim refPOI.Fugo(wNum)
                        ' Rec gets upper bound Nspz for its columns, but only column 1 is filled
                        ' below.
                        ReDim refPOI.Rec(wNum, SIRCADdata.Nspz)
                        refPOI.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, refPOI.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            For wJ = 1 To 1
                                Input(wHandle, refPOI.Rec(wI, wJ))
                            Next
                        Next

                    Catch ex As Exception
                        ' Any exception in the point file is recorded here, and the station file
                        ' is still tried afterwards.
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try

                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 3392

                        ' 3392-byte records: a 6784-byte file gives 2 records starting at bytes 1
                        ' and 3393.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim refSTA(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' The 1-based start of record wI8, e.g. 3393 for the second record.
                            Dim Pos As Long = (3392 * (wI8 - 1)) + 1

                            Dim GyouPos As Integer = 0

                            ' Initialize must size SPNX and SPNY to at least index 15, and KOBH,
                            ' MABAH and VBRAH to at least index 20, since the loops below index
                            ' that far. A shorter array throws, the Catch sets ErFlag and the call
                            ' returns 0.
                            refSTA(wI8).Initialize()
                            With refSTA(wI8)
                                ' Record header: a 32-character FUGO, integers BUNX and BUNY, then
                                ' the 1-character GridX and GridY.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                .BUNX = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .BUNY = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .GridX = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .GridY = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))

                                ' Fifteen SPNX entries, each a 1-character HEI and STI, a Single
                                ' ST, a 1-character ENI and a Single EN.
                                For wJ = 1 To 15
                                    .SPNX(wJ).HEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SPNX(wJ).STI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SPNX(wJ).ST = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .SPNX(wJ).ENI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SPNX(wJ).EN = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                Next

                                ' Fifteen SPNY entries with the same layout as SPNX, read straight
                                ' after them.
                                For wJ = 1 To 15
                                    .SPNY(wJ).HEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SPNY(wJ).STI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SPNY(wJ).ST = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .SPNY(wJ).ENI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SPNY(wJ).EN = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                Next

                                ' A 16-character DMY1 separates the span blocks from the KOBH
                                ' block. Dropping it would shift every later field.
                                .DMY1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 16, Pos, True))

                                ' Twenty KOBH entries, each a 32-character FUGO, three integers,
                                ' three 1-character fields, an integer Level and a 1-character
                                ' Danmen.
                                For wJ = 1 To 20
                                    .KOBH(wJ).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                    .KOBH(wJ).TORIY = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).STX = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).ENX = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).TOSI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).SPIN = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).EPIN = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).Level = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).Danmen = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                Next

                                ' A second 16-character filler comes before the MABAH block.
                                .DMY2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 16, Pos, True))

                                ' Twenty MABAH entries, each a 32-character FUGO, three integers,
                                ' two 1-character pins, a 3-character Angle, a 1-character YORIT
                                ' and an integer YORII.
                                For wJ = 1 To 20
                                    .MABAH(wJ).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                    .MABAH(wJ).TORIX = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .MABAH(wJ).DNY = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .MABAH(wJ).UPY = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .MABAH(wJ).DPIN = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .MABAH(wJ).UPIN = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .MABAH(wJ).Angle = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                    .MABAH(wJ).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .MABAH(wJ).YORII = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                Next

                                ' A 40-character DMY3 comes before the VBRAH block.
                                .DMY3 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 40, Pos, True))

                                ' Twenty VBRAH entries, each a 32-character FUGO followed by
                                ' twelve integers, Xi through RUy, in the order written here.
                                For wJ = 1 To 20
                                    .VBRAH(wJ).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                    .VBRAH(wJ).Xi = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).Yi = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).Xj = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).Yj = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).LDx = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).LDy = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).LUx = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).LUy = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).RDx = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).RDy = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).RUx = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .VBRAH(wJ).RUy = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                Next

                                ' The 32-character DMY4 ends the record.
                                .DMY4 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))

                            End With

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    ' Set once both files existed; the checks below may overwrite it.
                    wRet = 1

                End If

                DataIO.ReadOut(EncodedStringTable.KabeStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.KabePointKey())
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If refPOI.Num = 0 Then
            ' The warning comes only from the point count, even when station records were read.
            wRet = -1
        End If

        If ErFlag Then
            ' An error from either file outranks the warning.
            wRet = 0
        End If

        Return wRet

    End Function

    ''' <summary>
    ''' Reads the KK point file into SIRCADdata.KKKpoi and the KK station file, made of 128-byte
    ''' records, into SIRCADdata.KKKsta. It returns True once both files were present and has no
    ''' separate warning or error result.
    ''' </summary>
    Public Shared Function Access3KKsta() As Boolean
        Dim wRet As Boolean = False
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        ' The shared KK arrays are prepared before any lookup, so a skipped read leaves KKKsta
        ' with only slot 0.
        SIRCADdata.KKKpoi.Initialize()
        ReDim SIRCADdata.KKKsta(0)

        Filename1 = DataIO.ReadIn(EncodedStringTable.KkPointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.KkStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try
                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Sequential Input mode; the count comes first and sizes both arrays.
                        FileOpen(wHandle, Filename1, OpenMode.Input)
                        Input(wHandle, wNum)
                        ReDim SIRCADdata.KKKpoi.Fugo(wNum)
                        ' Rows have upper bound Nspz + 1, but only column 1 is filled below.
                        ReDim SIRCADdata.KKKpoi.Rec(wNum, SIRCADdata.Nspz + 1)
                        SIRCADdata.KKKpoi.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, SIRCADdata.KKKpoi.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            For wJ = 1 To 1
                                Input(wHandle, SIRCADdata.KKKpoi.Rec(wI, wJ))
                            Next
                        Next
                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    '***************************************
                    '***********各図データ
                    '***************************************
                    Try

                        ' 128-byte records: a 384-byte file gives 3 records at bytes 1, 129 and
                        ' 257.
                        GyouNum = FileLen(Filename2) \ 128

                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim SIRCADdata.KKKsta(GyouNum)

                        For wI8 = 1 To GyouNum

                            Dim Pos As Long = (128 * (wI8 - 1)) + 1

                            ' Initialize must provide Dat with at least indexes 1 to 4, because
                            ' the loop below writes that far.
                            SIRCADdata.KKKsta(wI8).Initialize()
                            ' The 12-character field and the 1-character field after it are read
                            ' into locals first, so the Dat entries start after them.
                            Dim KkFugo As String = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 12, Pos, True))
                            Dim KkKi1 As String = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            ' Four Dat entries follow. Each is a 1-character SYU, XIT and XSG, a
                            ' Single XLL, a 1-character YIT and YSG, then Singles YLL, WWW and
                            ' HHH, in that order.
                            For wJ = 1 To 4
                                SIRCADdata.KKKsta(wI8).Dat(wJ).SYU = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                SIRCADdata.KKKsta(wI8).Dat(wJ).XIT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                SIRCADdata.KKKsta(wI8).Dat(wJ).XSG = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                SIRCADdata.KKKsta(wI8).Dat(wJ).XLL = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                SIRCADdata.KKKsta(wI8).Dat(wJ).YIT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                SIRCADdata.KKKsta(wI8).Dat(wJ).YSG = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                SIRCADdata.KKKsta(wI8).Dat(wJ).YLL = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                SIRCADdata.KKKsta(wI8).Dat(wJ).WWW = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                SIRCADdata.KKKsta(wI8).Dat(wJ).HHH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            Next
                            ' The trailing 31-character field closes the record and goes to a
                            ' local.
                            Dim KkSeigen1 As String = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 31, Pos, True))

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    ' True once both files were present.
                    wRet = True

                End If

                DataIO.ReadOut(EncodedStringTable.KkStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.KkPointKey())
        End If

        Return wRet
    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3KUIinp() As Integer
        ' Reads the KUI text file into SIRCADdata.KUIsta, one element per nonblank line. Ret
        ' starts at -1 and becomes 1 once the file exists and the loop ends. It drops back to -1
        ' when no row was added, and to 0 when a line failed. Example: a file of only blank lines
        ' gives -1. A file whose third line has too few fields gives 0, with two full rows and one
        ' partial row.
        Dim Ret As Integer = -1
        Dim Filename1 As String
        Dim ErFlag As Boolean = False

        ' Slot 0 only. Rows are appended from index 1, so UBound equals the number of rows added.
        ReDim SIRCADdata.KUIsta(0)

        ' Unlike the binary readers, this reader has one file and one key.
        Filename1 = DataIO.ReadIn(EncodedStringTable.KuiInputKey())
        If Filename1 <> "" Then

            If My.Computer.FileSystem.FileExists(Filename1) Then

                ' Opened with the platform's default text encoding. The reader is created before
                ' the Try, and the Finally closes it after the loop.
                Dim sr As New IO.StreamReader(Filename1, Text.Encoding.Default)

                Try
                    '***************************************
                    '*********** ポイントデータ読込
                    '***************************************

                    While sr.EndOfStream = False

                        ' Each line read yields at most one row, and reading continues until the
                        ' stream ends or a line throws.
                        Dim Line = sr.ReadLine()

                        ' Only a truly empty line is skipped. A line of spaces still gets a row
                        ' and then fails at sp(1) unless it contains the separator.
                        If Line = "" Then
                            Continue While
                        End If

                        ' The array grows by one before the line is parsed. A line that throws
                        ' partway therefore leaves its row in place with the fields set so far.
                        ReDim Preserve SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta) + 1)

                        ' Split at the separator from EncodedStringTable. Fields 0 to 20 are used,
                        ' so a line needs at least 21 fields; otherwise indexing sp throws, the
                        ' Catch sets ErFlag and no later lines are read. Extra fields are ignored.
                        Dim sp() As String = Split(Line, EncodedStringTable.KuiFieldSeparator())
                        ' The first field is kept as trimmed text, while every other field goes
                        ' through Val. Val reads the leading number and yields 0 for text that
                        ' does not start with one; e.g. "12.5mm" gives 12.5 and "abc" gives 0.
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KisoFugo = sp(0).Trim

                        ' Fields 1 to 4 fill KEI1 to KEI4.
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KEI1 = Val(sp(1))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KEI2 = Val(sp(2))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KEI3 = Val(sp(3))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KEI4 = Val(sp(4))

                        ' Fields 5 to 8 are two KIN and KIND pairs.
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIN1 = Val(sp(5))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIND1 = Val(sp(6))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIN2 = Val(sp(7))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIND2 = Val(sp(8))

                        ' Fields 9 to 12 repeat the two pairs for the _Foot members.
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIN1_Foot = Val(sp(9))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIND1_Foot = Val(sp(10))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIN2_Foot = Val(sp(11))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).KIND2_Foot = Val(sp(12))

                        ' Fields 13 to 16 fill the four HOOP values.
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HOOPxA1 = Val(sp(13))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HOOPxA2 = Val(sp(14))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HOOPxB1 = Val(sp(15))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HOOPxB2 = Val(sp(16))

                        ' Fields 17 to 20 are the HKIN and HKIND pairs, the last fields read from
                        ' a line.
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HKIN1 = Val(sp(17))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HKIND1 = Val(sp(18))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HKIN2 = Val(sp(19))
                        SIRCADdata.KUIsta(UBound(SIRCADdata.KUIsta)).HKIND2 = Val(sp(20))

                    End While

                Catch
                    ErFlag = True
                Finally
                    ' Closes the reader whether or not a line threw.
                    sr.Close()
                End Try

                ' Reached even when ErFlag is set; the checks below decide the final result.
                Ret = 1

            End If
        End If

        ' Called whatever ReadIn returned, so the key is released even when the path was empty.
        DataIO.ReadOut(EncodedStringTable.KuiInputKey())

        '***************************************
        '*********** リターン
        '***************************************
        If UBound(SIRCADdata.KUIsta) = 0 Then
            Ret = -1
        End If

        ' Comes last, so an error outranks the empty-file warning.
        If ErFlag Then
            Ret = 0
        End If

        Return Ret

    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3RCsta(ByVal Flag As Integer,
                                   ByRef refPOI As ScadSTAStructure.PoiStructure,
                                   ByRef refSTA() As ScadSTAStructure.RCxSTA) As Integer
        ' Flag picks one of three key pairs. For Flag 0 and 1 the point file is read into refPOI
        ' with Nspz values per point. For Flag 2 the point file must still exist but is not read.
        ' The station file goes into refSTA as 256-byte records, and the -1/0/1 result is built as
        ' in the other Integer readers.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        Dim pgKeyWord1 As String = ""
        Dim pgKeyWord2 As String = ""

        ' Any Flag other than 0, 1 or 2 leaves both keys as empty strings, and those are what
        ' ReadIn receives.
        Select Case Flag
            Case 0
                pgKeyWord1 = EncodedStringTable.RcPointKey0()
                pgKeyWord2 = EncodedStringTable.RcStaKey0()
            Case 1
                pgKeyWord1 = EncodedStringTable.RcPointKey1()
                pgKeyWord2 = EncodedStringTable.RcStaKey1()
            Case 2
                pgKeyWord1 = EncodedStringTable.RcPointKey2()
                pgKeyWord2 = EncodedStringTable.RcStaKey2()
        End Select

        ' Prepared before lookup; with Flag 2 this is the only state refPOI gets.
        refPOI.Initialize()
        ReDim refSTA(0)

        Filename1 = DataIO.ReadIn(pgKeyWord1)
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(pgKeyWord2)
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    ' For Flag 2 the point file is skipped. The Num check at the end then sees
                    ' whatever Initialize left, and that value alone decides between 1 and -1.
                    If Flag = 0 Or Flag = 1 Then

                        Try

                            '***************************************
                            '*********** ポイントデータ読込
                            '***************************************
                            wHandle = FreeFile()
                            ' Sequential Input mode: the count, then the Fugo entries, then the
                            ' values.
                            FileOpen(wHandle, Filename1, OpenMode.Input)
                            Input(wHandle, wNum)
                            ReDim refPOI.Fugo(wNum)
                            ' Upper bound Nspz + 1, while the loop below fills columns 1 to Nspz.
                            ReDim refPOI.Rec(wNum, SIRCADdata.Nspz + 1)
                            refPOI.Num = wNum
                            For wI = 1 To wNum
                                '符号
                                Input(wHandle, refPOI.Fugo(wI))
                            Next
                            ' Values are stored point by point. With Nspz = 3 and two points, the
                            ' file supplies six values after the Fugo entries: point 1 columns 1
                            ' to 3, then point 2 columns 1 to 3.
                            For wI = 1 To wNum
                                For wJ = 1 To SIRCADdata.Nspz
                                    Input(wHandle, refPOI.Rec(wI, wJ))
                                Next
                            Next

                        Catch
                            ErFlag = True
                        Finally
                            FileClose(wHandle)
                        End Try

                    End If

                    Try
                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 256

                        ' 256-byte records, e.g. a 768-byte file gives 3.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim refSTA(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' e.g. record 3 starts at byte 2 * 256 + 1 = 513.
                            Dim Pos As Long = (256 * (wI8 - 1)) + 1

                            Dim GyouPos As Integer = 0

                            ' Initialize must give TOP and BTM at least index 8, and TSIN and BSIN
                            ' at least index 4, because the loops below write that far.
                            refSTA(wI8).Initialize()
                            ' Header: a 7-character FUGO, a 1-character KEIJYO, Singles Dx and Dy,
                            ' and a 1-character Type.
                            refSTA(wI8).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 7, Pos, True))
                            refSTA(wI8).KEIJYO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            refSTA(wI8).Dx = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).Dy = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).Type = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            ' The top group is two 3-character strings and eight integers, TOP(1)
                            ' to TOP(8). The bottom group that follows has the same shape.
                            refSTA(wI8).TFUTO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).THOSO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            For wJ = 1 To 8
                                refSTA(wI8).TOP(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next
                            refSTA(wI8).BFUTO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).BHOSO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            For wJ = 1 To 8
                                refSTA(wI8).BTM(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next
                            ' Two groups follow, TH then BH, each a 10-character string, a
                            ' 3-character string and a Single.
                            refSTA(wI8).THKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 10, Pos, True))
                            refSTA(wI8).THTYP = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).THPIT = Val(ScadTool.FileGetSingle(wHandle, Pos))

                            refSTA(wI8).BHKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 10, Pos, True))
                            refSTA(wI8).BHTYP = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).BHPIT = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' The TS group is two 5-character strings, four integers and two
                            ' Singles. The BS group follows with the same shape.
                            refSTA(wI8).TSFUTO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            refSTA(wI8).TSHOSO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            For wJ = 1 To 4
                                refSTA(wI8).TSIN(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next
                            refSTA(wI8).TDsx = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).TDsy = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).BSFUTO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            refSTA(wI8).BSHOSO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            For wJ = 1 To 4
                                refSTA(wI8).BSIN(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next
                            refSTA(wI8).BDsx = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).BDsy = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' Two pairs of a 3-character string and a Single, HABAT then HABAB.
                            refSTA(wI8).HABATKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).HABATPIT = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).HABABKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).HABABPIT = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' TH and BH each end with two integers and one value from FileGetChar,
                            ' TH first.
                            refSTA(wI8).THTYPX = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            refSTA(wI8).THTYPY = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            refSTA(wI8).THTYPS = MyboxLib.NoSpc(ScadTool.FileGetChar(wHandle, Pos))
                            refSTA(wI8).BHTYPX = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            refSTA(wI8).BHTYPY = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            refSTA(wI8).BHTYPS = MyboxLib.NoSpc(ScadTool.FileGetChar(wHandle, Pos))
                            ' An 83-character Space comes before FileVersion, so the version is
                            ' the last field read from the record.
                            refSTA(wI8).Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 83, Pos, True))
                            refSTA(wI8).FileVersion = Val(ScadTool.FileGetInteger(wHandle, Pos))

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    wRet = 1

                End If

                DataIO.ReadOut(pgKeyWord2)
            End If

            DataIO.ReadOut(pgKeyWord1)
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If refPOI.Num = 0 Then
            wRet = -1
        End If

        If ErFlag Then
            wRet = 0
        End If

        Return wRet

    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3RGsta(ByVal Flag As Integer,
                                   ByRef refPOI As ScadSTAStructure.PoiStructure,
                                   ByRef refSTA() As ScadSTAStructure.StaRecord) As Integer
        ' Flag 0 to 7 picks the key pair. The same Flag decides how many values each point carries
        ' in the point file: Nspz + 1 for Flags 0 and 1, and one for Flags 2 to 7. Station records
        ' of 256 bytes go into refSTA, and the result uses the -1/0/1 scheme.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long
        Dim ErFlag As Boolean = False

        Dim pgKeyWord1 As String = ""
        Dim pgKeyWord2 As String = ""

        ' Flags outside 0 to 7 leave both keys empty, and those empty keys go to ReadIn.
        Select Case Flag
            Case 0
                pgKeyWord1 = EncodedStringTable.RgPointKey0()
                pgKeyWord2 = EncodedStringTable.RgStaKey0()
            Case 1
                pgKeyWord1 = EncodedStringTable.RgPointKey1()
                pgKeyWord2 = EncodedStringTable.RgStaKey1()
            Case 2
                pgKeyWord1 = EncodedStringTable.RgPointKey2()
                pgKeyWord2 = EncodedStringTable.RgStaKey2()
            Case 3
                pgKeyWord1 = EncodedStringTable.RgPointKey3()
                pgKeyWord2 = EncodedStringTable.RgStaKey3()
            Case 4
                pgKeyWord1 = EncodedStringTable.RgPointKey4()
                pgKeyWord2 = EncodedStringTable.RgStaKey4()
            Case 5
                pgKeyWord1 = EncodedStringTable.RgPointKey5()
                pgKeyWord2 = EncodedStringTable.RgStaKey5()
            Case 6
                pgKeyWord1 = EncodedStringTable.RgPointKey6()
                pgKeyWord2 = EncodedStringTable.RgStaKey6()
            Case 7
                pgKeyWord1 = EncodedStringTable.RgPointKey7()
                pgKeyWord2 = EncodedStringTable.RgStaKey7()
        End Select

        refPOI.Initialize()
        ReDim refSTA(0)

        Filename1 = DataIO.ReadIn(pgKeyWord1)
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(pgKeyWord2)
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Sequential Input mode: the count, then the Fugo entries, then the
                        ' values.
                        FileOpen(wHandle, Filename1, OpenMode.Input)
                        Input(wHandle, wNum)
                        ReDim refPOI.Fugo(wNum)
                        ' Upper bound Nspz + 1, so that Flags 0 and 1 can fill columns 1 to Nspz +
                        ' 1.
                        ReDim refPOI.Rec(wNum, SIRCADdata.Nspz + 1)
                        refPOI.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, refPOI.Fugo(wI))
                        Next
                        For wI = 1 To wNum

                            ' Example with Nspz = 2: Flag 0 reads three values per point into
                            ' columns 1 to 3, while Flag 4 reads one into column 1. A Flag outside
                            ' 0 to 7 matches neither case and reads no values.
                            Select Case Flag
                                Case 0, 1
                                    For wJ = 1 To SIRCADdata.Nspz + 1
                                        Input(wHandle, refPOI.Rec(wI, wJ))
                                    Next
                                Case 2 To 7
                                    Input(wHandle, refPOI.Rec(wI, 1))
                            End Select
                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try
                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 256

                        ' 256-byte records; a file of 600 bytes gives 2, and its last 88 bytes are
                        ' not read.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim refSTA(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' Record 2 starts at byte 257.
                            Dim Pos As Long = (256 * (wI8 - 1)) + 1

                            Dim GyouPos As Integer = 0

                            ' Initialize must provide LTEK, CTEK and RTEK up to index 8, and L3TK,
                            ' C3TK and R3TK up to index 4.
                            refSTA(wI8).Initialize()
                            ' A 9-character FUGO, two characters longer than in the RC and SC
                            ' records, then a 1-character Type.
                            refSTA(wI8).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 9, Pos, True))
                            refSTA(wI8).Type = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))

                            ' Eight Singles: the B and D values for L, C and R, then LLL and RLL.
                            refSTA(wI8).LBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).LDD = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).CBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).CDD = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).RBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).RDD = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).LLL = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).RLL = Val(ScadTool.FileGetSingle(wHandle, Pos))

                            ' L, C and R each get two 3-character strings and eight integers, in
                            ' that order.
                            refSTA(wI8).LFKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).LHKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            For wJ = 1 To 8
                                refSTA(wI8).LTEK(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next

                            refSTA(wI8).CFKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).CHKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            For wJ = 1 To 8
                                refSTA(wI8).CTEK(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next

                            refSTA(wI8).RFKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).RHKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            For wJ = 1 To 8
                                refSTA(wI8).RTEK(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next

                            ' Three groups, L then C then R, each a 10-character string, a
                            ' 3-character string and a Single.
                            refSTA(wI8).LSTRK = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 10, Pos, True))
                            refSTA(wI8).LSTRT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).LSTRP = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).CSTRK = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 10, Pos, True))
                            refSTA(wI8).CSTRT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).CSTRP = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).RSTRK = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 10, Pos, True))
                            refSTA(wI8).RSTRT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).RSTRP = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' An integer HARD, a 3-character HARK and an integer STRS.
                            refSTA(wI8).HARD = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            refSTA(wI8).HARK = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            refSTA(wI8).STRS = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            ' Three sets of four integers, L then C then R.
                            For wJ = 1 To 4
                                refSTA(wI8).L3TK(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next
                            For wJ = 1 To 4
                                refSTA(wI8).C3TK(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next
                            For wJ = 1 To 4
                                refSTA(wI8).R3TK(wJ) = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            Next

                            ' L, C and R each get an integer followed by a FileGetChar value.
                            refSTA(wI8).LSTRTN = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            refSTA(wI8).LSTRTS = MyboxLib.NoSpc(ScadTool.FileGetChar(wHandle, Pos))
                            refSTA(wI8).CSTRTN = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            refSTA(wI8).CSTRTS = MyboxLib.NoSpc(ScadTool.FileGetChar(wHandle, Pos))
                            refSTA(wI8).RSTRTN = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            refSTA(wI8).RSTRTS = MyboxLib.NoSpc(ScadTool.FileGetChar(wHandle, Pos))
                            ' Two Singles and then a 47-character Space end the record.
                            refSTA(wI8).SCUTOFF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).ECUTOFF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            refSTA(wI8).Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 47, Pos, True))

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    wRet = 1

                End If

                DataIO.ReadOut(pgKeyWord2)
            End If

            DataIO.ReadOut(pgKeyWord1)
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If refPOI.Num = 0 Then
            wRet = -1
        End If

        If ErFlag Then
            wRet = 0
        End If

        Return wRet

    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3SCsta(ByVal Flag As Integer,
                                   ByRef refPOI As ScadSTAStructure.PoiStructure,
                                   ByRef refSTA() As ScadSTAStructure.SCxSTA) As Integer
        ' Flag 0 or 1 picks the key pair, and the point file gives Nspz values per point. Each
        ' 256-byte station record holds two blocks with the same layout, read into
        ' refSTA(k).Dan(0) and Dan(1). The result uses the -1/0/1 scheme.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        Dim pgKeyWord1 As String = ""
        Dim pgKeyWord2 As String = ""

        ' Any other Flag leaves both keys empty for ReadIn.
        Select Case Flag
            Case 0
                pgKeyWord1 = EncodedStringTable.ScPointKey0()
                pgKeyWord2 = EncodedStringTable.ScStaKey0()
            Case 1
                pgKeyWord1 = EncodedStringTable.ScPointKey1()
                pgKeyWord2 = EncodedStringTable.ScStaKey1()
        End Select

        refPOI.Initialize()
        ReDim refSTA(0)

        Filename1 = DataIO.ReadIn(pgKeyWord1)
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(pgKeyWord2)
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Sequential Input mode: the count, then the Fugo entries, then the
                        ' values.
                        FileOpen(wHandle, Filename1, OpenMode.Input)
                        Input(wHandle, wNum)
                        ReDim refPOI.Fugo(wNum)
                        ReDim refPOI.Rec(wNum, SIRCADdata.Nspz + 1)
                        refPOI.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, refPOI.Fugo(wI))
                        Next
                        For wI = 1 To wNum

                            ' Nspz values per point go into columns 1 to Nspz of rows whose upper
                            ' bound is Nspz + 1.
                            For wJ = 1 To SIRCADdata.Nspz
                                Input(wHandle, refPOI.Rec(wI, wJ))
                            Next

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try

                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 256

                        ' Each 256-byte record holds both Dan blocks, so two blocks must fit in
                        ' one record.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim refSTA(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' The start of the record, which is also the start of Dan(0).
                            Dim Pos As Long = (256 * (wI8 - 1)) + 1

                            Dim GyouPos As Integer = 0

                            ' Initialize must create Dan with indexes 0 and 1.
                            refSTA(wI8).Initialize()

                            ' Pos2 carries the read position into the second block.
                            Dim Pos2 As Long

                            With refSTA(wI8).Dan(0)

                                ' Block header: a 7-character FUGO, a 1-character Type and a
                                ' 2-character TPat.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 7, Pos, True))
                                .Type = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .TPat = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                ' Four sub-groups follow, TX, TY, BX and BY, with BPAT before BX.
                                ' Each is a 2-character string, Singles HH, BB, TW and TF, and a
                                ' 1-character MM.
                                .TXKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .TXHH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .TXBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .TXTW = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .TXTF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .TXMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .TYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .TYHH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .TYBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .TYTW = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .TYTF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .TYMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .BPAT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .BXKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .BXHH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .BXBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .BXTW = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .BXTF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .BXMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .BYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .BYHH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .BYBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .BYTW = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .BYTF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .BYMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                ' A 1-character TOSI, then eight Singles from KTWX to KBFY.
                                .TOSI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .KTWX = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .KTFX = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .KTWY = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .KTFY = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .KBWX = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .KBFX = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .KBWY = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .KBFY = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                ' Integers XRR and YRR, a 1-character CFT and an integer
                                ' FileVersion close the block.
                                .XRR = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .YRR = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .CFT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .FileVersion = Val(ScadTool.FileGetInteger(wHandle, Pos))

                            End With

                            ' Takes the position reached after Dan(0)'s FileVersion, so Dan(1)
                            ' reads the following bytes with the same layout. Starting again from
                            ' the record start would make Dan(1) a copy of Dan(0).
                            Pos2 = Pos

                            ' Field for field the same reads as Dan(0), but through Pos2.
                            With refSTA(wI8).Dan(1)

                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 7, Pos2, True))
                                .Type = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos2, True))
                                .TPat = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos2, True))
                                .TXKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos2, True))
                                .TXHH = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .TXBB = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .TXTW = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .TXTF = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .TXMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos2, True))
                                .TYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos2, True))
                                .TYHH = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .TYBB = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .TYTW = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .TYTF = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .TYMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos2, True))
                                .BPAT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos2, True))
                                .BXKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos2, True))
                                .BXHH = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .BXBB = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .BXTW = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .BXTF = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .BXMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos2, True))
                                .BYKEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos2, True))
                                .BYHH = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .BYBB = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .BYTW = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .BYTF = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .BYMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos2, True))
                                .TOSI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos2, True))
                                .KTWX = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .KTFX = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .KTWY = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .KTFY = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .KBWX = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .KBFX = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .KBWY = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .KBFY = Val(ScadTool.FileGetSingle(wHandle, Pos2))
                                .XRR = Val(ScadTool.FileGetInteger(wHandle, Pos2))
                                .YRR = Val(ScadTool.FileGetInteger(wHandle, Pos2))
                                .CFT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos2, True))
                                .FileVersion = Val(ScadTool.FileGetInteger(wHandle, Pos2))

                            End With

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    wRet = 1

                End If

                DataIO.ReadOut(pgKeyWord2)
            End If

            DataIO.ReadOut(pgKeyWord1)
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If refPOI.Num = 0 Then
            wRet = -1
        End If

        If ErFlag Then
            wRet = 0
        End If

        Return wRet

    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3SGsta(ByVal Flag As Integer,
                                   ByRef refPOI As ScadSTAStructure.PoiStructure,
                                   ByRef refSTA() As ScadSTAStructure.SGxSTA) As Integer
        ' Flag 0 to 3 picks the key pair. Flag 0 reads Nspz + 1 values per point, and Flags 1 to 3
        ' read one. The point file is opened in Binary mode, the station file is 128-byte records,
        ' and the result uses the -1/0/1 scheme.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        Dim pgKeyWord1 As String = ""
        Dim pgKeyWord2 As String = ""

        ' Any other Flag leaves both keys empty for ReadIn.
        Select Case Flag
            Case 0
                pgKeyWord1 = EncodedStringTable.SgPointKey0()
                pgKeyWord2 = EncodedStringTable.SgStaKey0()
            Case 1
                pgKeyWord1 = EncodedStringTable.SgPointKey1()
                pgKeyWord2 = EncodedStringTable.SgStaKey1()
            Case 2
                pgKeyWord1 = EncodedStringTable.SgPointKey2()
                pgKeyWord2 = EncodedStringTable.SgStaKey2()
            Case 3
                pgKeyWord1 = EncodedStringTable.SgPointKey3()
                pgKeyWord2 = EncodedStringTable.SgStaKey3()
        End Select

        refPOI.Initialize()
        ReDim refSTA(0)

        Filename1 = DataIO.ReadIn(pgKeyWord1)
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(pgKeyWord2)
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Binary mode here, where the RC and RG readers use Input mode; the count,
                        ' Fugo entries and values still come in the same order.
                        FileOpen(wHandle, Filename1, OpenMode.Binary)
                        Input(wHandle, wNum)
                        ReDim refPOI.Fugo(wNum)
                        ' Upper bound Nspz + 1, so Flag 0 can fill columns 1 to Nspz + 1.
                        ReDim refPOI.Rec(wNum, SIRCADdata.Nspz + 1)
                        refPOI.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, refPOI.Fugo(wI))
                        Next
                        For wI = 1 To wNum

                            ' Example with Nspz = 4: Flag 0 reads five values per point and Flag 2
                            ' reads one. A Flag outside 0 to 3 reads no values.
                            Select Case Flag
                                Case 0
                                    For wJ = 1 To SIRCADdata.Nspz + 1
                                        Input(wHandle, refPOI.Rec(wI, wJ))
                                    Next
                                Case 1 To 3
                                    Input(wHandle, refPOI.Rec(wI, 1))
                            End Select

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try
                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 128

                        ' 128-byte records; a 300-byte file gives 2.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim refSTA(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' Record 4 starts at byte 3 * 128 + 1 = 385.
                            Dim Pos As Long = (128 * (wI8 - 1)) + 1

                            Dim GyouPos As Integer = 0

                            ' No Initialize is called on these elements, so members not read below
                            ' keep ReDim's defaults.
                            With refSTA(wI8)
                                ' An 8-character FUGO and a 1-character Type come first. Then come
                                ' the L, C and R groups, each a 2-character type, Singles HH, BB,
                                ' TW and TF, and a 1-character MM.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 8, Pos, True))
                                .Type = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .LTP = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .LHH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .LBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .LTW = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .LTF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .LMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .CTP = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .CHH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .CBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .CTW = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .CTF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .CMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .RTP = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .RHH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .RBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .RTW = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .RTF = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .RMM = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                ' A 4-character DMY comes next, then LLL and RLL, then two E
                                ' values each for L, C and R, then integers LRR, CRR and RRR.
                                .DMY = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 4, Pos, True))
                                .LLL = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .RLL = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .LE1 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .LE2 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .CE1 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .CE2 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .RE1 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .RE2 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .LRR = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .CRR = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .RRR = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                ' An 18-character Space ends the record.
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 18, Pos, True))
                            End With

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    wRet = 1

                End If

                DataIO.ReadOut(pgKeyWord2)
            End If

            DataIO.ReadOut(pgKeyWord1)
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If refPOI.Num = 0 Then
            wRet = -1
        End If

        If ErFlag Then
            wRet = 0
        End If

        Return wRet

    End Function

    ''' <summary>
    ''' Reads the SLB point file into SIRCADdata.SLBpoi and the SLB station file, made of 256-byte
    ''' records, into SIRCADdata.SLBsta. It returns True once both files were present.
    ''' </summary>
    Public Shared Function Access3SLsta() As Boolean
        Dim wRet As Boolean = False
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ, wK As Integer
        Dim wI8 As Long
        Dim GyouNum As Long
        Dim ErFlag As Boolean = False

        ' The shared SLB arrays are prepared before any lookup, so a skipped read leaves SLBsta
        ' with only slot 0.
        SIRCADdata.SLBpoi.Initialize()
        ReDim SIRCADdata.SLBsta(0)
        ' When Z0level is nonzero, Rec gets upper bound Nspz + 2 instead of Nspz + 1. This width
        ' only remains when the point file is not read, because reading it ReDims Rec again.
        If SIRCADdata.Z0level = 0 Then
            ReDim SIRCADdata.SLBpoi.Rec(0, SIRCADdata.Nspz + 1)
        Else
            ReDim SIRCADdata.SLBpoi.Rec(0, SIRCADdata.Nspz + 2)
        End If

        Filename1 = DataIO.ReadIn(EncodedStringTable.SlbPointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.SlbStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Sequential Input mode: the count, then the Fugo entries, then the
                        ' values.
                        FileOpen(wHandle, Filename1, OpenMode.Input)
                        Input(wHandle, wNum)
                        ReDim SIRCADdata.SLBpoi.Fugo(wNum)
                        ' Upper bound Nspz + 1 whatever Z0level is, so after the point file opens,
                        ' the wider Z0level shape set above is gone.
                        ReDim SIRCADdata.SLBpoi.Rec(wNum, SIRCADdata.Nspz + 1)
                        SIRCADdata.SLBpoi.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, SIRCADdata.SLBpoi.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            For wJ = 1 To 1
                                Input(wHandle, SIRCADdata.SLBpoi.Rec(wI, wJ))
                            Next
                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try

                        '***************************************
                        '***********各図データ
                        '***************************************

                        GyouNum = FileLen(Filename2) \ 256

                        ' 256-byte records; a 512-byte file gives 2.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim SIRCADdata.SLBsta(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' Record 2 starts at byte 257.
                            Dim Pos As Long = (256 * (wI8 - 1)) + 1

                            ' Initialize must provide HAI1 and HAI2 up to index 6. The record then
                            ' opens with FUGO1, FUGO2 and FUGO3 of 2, 1 and 4 characters.
                            SIRCADdata.SLBsta(wI8).Initialize()
                            SIRCADdata.SLBsta(wI8).FUGO1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                            SIRCADdata.SLBsta(wI8).FUGO2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.SLBsta(wI8).FUGO3 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 4, Pos, True))
                            ' Singles ATU and JYU, then the 1-character Type and HOKO.
                            SIRCADdata.SLBsta(wI8).ATU = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.SLBsta(wI8).JYU = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.SLBsta(wI8).Type = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.SLBsta(wI8).HOKO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))

                            ' Six HAI1 entries, each two 3-character strings and a Single. Six
                            ' HAI2 entries with the same layout follow.
                            For wJ = 1 To 6
                                SIRCADdata.SLBsta(wI8).HAI1(wJ).KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                SIRCADdata.SLBsta(wI8).HAI1(wJ).KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                SIRCADdata.SLBsta(wI8).HAI1(wJ).PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            Next

                            For wJ = 1 To 6
                                SIRCADdata.SLBsta(wI8).HAI2(wJ).KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                SIRCADdata.SLBsta(wI8).HAI2(wJ).KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                SIRCADdata.SLBsta(wI8).HAI2(wJ).PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            Next

                            ' Four Singles: the ATU and LNG pairs for HN1, then HN2.
                            SIRCADdata.SLBsta(wI8).HN1ATU = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.SLBsta(wI8).HN1LNG = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.SLBsta(wI8).HN2ATU = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.SLBsta(wI8).HN2LNG = Val(ScadTool.FileGetSingle(wHandle, Pos))

                            ' A 1-character HaikinT and a 100-character Space close the record.
                            SIRCADdata.SLBsta(wI8).HaikinT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.SLBsta(wI8).Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 100, Pos, True))

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    ' True once both files were present.
                    wRet = True

                End If

                DataIO.ReadOut(EncodedStringTable.SlbStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.SlbPointKey())
        End If

        Return wRet

    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3VBRAsta(ByRef refPOI As ScadSTAStructure.PoiStructure,
                                   ByRef refSTA() As ScadSTAStructure.VBRAxSTA) As Integer
        ' Fills refPOI and refSTA from the VBRA files. The point file is opened in Binary mode and
        ' carries Nspz values per point, and station records are 64 bytes. The result uses the
        ' -1/0/1 scheme.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        refPOI.Initialize()
        ReDim refSTA(0)

        Filename1 = DataIO.ReadIn(EncodedStringTable.VbraPointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.VbraStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try
                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Binary mode: the count, then the Fugo entries, then the values.
                        FileOpen(wHandle, Filename1, OpenMode.Binary)
                        Input(wHandle, wNum)
                        ReDim refPOI.Fugo(wNum)
                        ' Upper bound Nspz, so filling columns 1 to Nspz uses every column except
                        ' 0.
                        ReDim refPOI.Rec(wNum, SIRCADdata.Nspz)
                        refPOI.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, refPOI.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            ' Nspz values for one point, then Nspz for the next; e.g. with Nspz =
                            ' 2 and three points, six values follow the Fugo entries.
                            For wJ = 1 To SIRCADdata.Nspz
                                Input(wHandle, refPOI.Rec(wI, wJ))
                            Next
                        Next
                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try
                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 64

                        ' 64-byte records: a 640-byte file gives 10.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim refSTA(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' Record 10 starts at byte 9 * 64 + 1 = 577.
                            Dim Pos As Long = (64 * (wI8 - 1)) + 1

                            Dim GyouPos As Integer = 0

                            ' No Initialize is called, so unread members keep ReDim's defaults.
                            ' The record opens with a 7-character FUGO, a 2-character Pat, Singles
                            ' LL1 and LL2, a 2-character KEI and five Singles, PP1 to PP5.
                            With refSTA(wI8)
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 7, Pos, True))
                                .Pat = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .LL1 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .LL2 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .KEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 2, Pos, True))
                                .PP1 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .PP2 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .PP3 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .PP4 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .PP5 = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                ' A 1-character MAT, then six 1-character fields: HO, BD and TD
                                ' for L, then the same three for R.
                                .MAT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .LHO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .LBD = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .LTD = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .RHO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .RBD = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .RTD = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                ' Three integers, BKEI, BGYO and BRET, then a 12-character Space
                                ' end the record.
                                .BKEI = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .BGYO = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .BRET = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 12, Pos, True))
                            End With
                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    wRet = 1

                End If

                DataIO.ReadOut(EncodedStringTable.VbraStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.VbraPointKey())
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If refPOI.Num = 0 Then
            wRet = -1
        End If

        If ErFlag Then
            wRet = 0
        End If

        Return wRet

    End Function

    ''' <summary>
    ''' Reads the VOID point file into SIRCADdata.VOIDpoi and the VOID station file, made of
    ''' 256-byte records, into SIRCADdata.VOIDsta. It returns True once both files were present.
    ''' </summary>
    Public Shared Function Access3VOIDsta() As Boolean
        Dim wRet As Boolean = False
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ, wK As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        SIRCADdata.VOIDpoi.Initialize()
        ReDim SIRCADdata.VOIDsta(0)

        ' As in the SLB reader, this Z0level-dependent width lasts only until the point file is
        ' read and Rec is ReDimmed.
        If SIRCADdata.Z0level = 0 Then
            ReDim SIRCADdata.VOIDpoi.Rec(0, SIRCADdata.Nspz + 1)
        Else
            ReDim SIRCADdata.VOIDpoi.Rec(0, SIRCADdata.Nspz + 2)
        End If

        Filename1 = DataIO.ReadIn(EncodedStringTable.VoidPointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.VoidStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Sequential Input mode: the count, then the Fugo entries, then the
                        ' values.
                        FileOpen(wHandle, Filename1, OpenMode.Input)
                        Input(wHandle, wNum)
                        ReDim SIRCADdata.VOIDpoi.Fugo(wNum)
                        ' Upper bound Nspz + 1 whatever Z0level is; only column 1 is filled.
                        ReDim SIRCADdata.VOIDpoi.Rec(wNum, SIRCADdata.Nspz + 1)
                        SIRCADdata.VOIDpoi.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, SIRCADdata.VOIDpoi.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            For wJ = 1 To 1
                                Input(wHandle, SIRCADdata.VOIDpoi.Rec(wI, wJ))
                            Next
                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try
                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 256

                        ' 256-byte records; a 700-byte file gives 2.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim SIRCADdata.VOIDsta(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' Record 2 starts at byte 257.
                            Dim Pos As Long = (256 * (wI8 - 1)) + 1
                            ' Initialize must give SATU at least index 9, because the loop near
                            ' the end of the record writes that far.
                            SIRCADdata.VOIDsta(wI8).Initialize()
                            ' Header: a 7-character FUGO, a Single HATU, and the 1-character HTYP
                            ' and VPAT.
                            SIRCADdata.VOIDsta(wI8).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 7, Pos, True))
                            SIRCADdata.VOIDsta(wI8).HATU = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).HTYP = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.VOIDsta(wI8).VPAT = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))

                            ' Three Singles: VBBB, VDDD and VPIT.
                            SIRCADdata.VOIDsta(wI8).VBBB = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).VDDD = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).VPIT = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' The four prefixes SE, SC, LE and LC each take the same run. Each run
                            ' is a US and a DS group, each group being integer, 3-character
                            ' string, integer, 3-character string. It is followed by a UH and a DH
                            ' group, each a 5-character string, a 5-character string and a Single.
                            SIRCADdata.VOIDsta(wI8).SEUS.NUM1 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SEUS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SEUS.NUM2 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SEUS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SEDS.NUM1 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SEDS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SEDS.NUM2 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SEDS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))

                            ' The UH and DH groups of the SE prefix.
                            SIRCADdata.VOIDsta(wI8).SEUH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SEUH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SEUH.PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SEDH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SEDH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SEDH.PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' The SC prefix, with the same run as SE.
                            SIRCADdata.VOIDsta(wI8).SCUS.NUM1 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SCUS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SCUS.NUM2 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SCUS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SCDS.NUM1 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SCDS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SCDS.NUM2 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SCDS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))

                            SIRCADdata.VOIDsta(wI8).SCUH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SCUH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SCUH.PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).SCDH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SCDH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).SCDH.PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' The LE prefix, with the same run again.
                            SIRCADdata.VOIDsta(wI8).LEUS.NUM1 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LEUS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LEUS.NUM2 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LEUS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LEDS.NUM1 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LEDS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LEDS.NUM2 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LEDS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))

                            SIRCADdata.VOIDsta(wI8).LEUH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LEUH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LEUH.PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LEDH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LEDH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LEDH.PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            ' The LC prefix, the last of the four runs.
                            SIRCADdata.VOIDsta(wI8).LCUS.NUM1 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LCUS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LCUS.NUM2 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LCUS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LCDS.NUM1 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LCDS.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LCDS.NUM2 = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LCDS.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))

                            SIRCADdata.VOIDsta(wI8).LCUH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LCUH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LCUH.PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.VOIDsta(wI8).LCDH.KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LCDH.KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 5, Pos, True))
                            SIRCADdata.VOIDsta(wI8).LCDH.PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))

                            ' Nine Singles, SATU(1) to SATU(9).
                            For wK = 1 To 9
                                SIRCADdata.VOIDsta(wI8).SATU(wK) = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            Next

                            ' A 1-character Space, then the integer FileVersion as the final
                            ' field.
                            SIRCADdata.VOIDsta(wI8).Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.VOIDsta(wI8).FileVersion = Val(ScadTool.FileGetInteger(wHandle, Pos))
                        Next
                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    wRet = True

                End If

                DataIO.ReadOut(EncodedStringTable.VoidStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.VoidPointKey())
        End If

        Return wRet

    End Function

    ''' <summary>
    ''' Reads the WW point file into SIRCADdata.WWWpoi and the WW station file, made of 128-byte
    ''' records, into SIRCADdata.WWWsta. It returns True once both files were present.
    ''' </summary>
    Public Shared Function Access3WWsta() As Boolean
        Dim wRet As Boolean = False
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ, wK As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        ' The shared WW arrays are prepared before any lookup, so a skipped read leaves WWWsta
        ' with only slot 0.
        SIRCADdata.WWWpoi.Initialize()
        ReDim SIRCADdata.WWWsta(0)

        Filename1 = DataIO.ReadIn(EncodedStringTable.WwPointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.WwStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try

                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Sequential Input mode: the count, then the Fugo entries, then the
                        ' values.
                        FileOpen(wHandle, Filename1, OpenMode.Input)
                        Input(wHandle, wNum)
                        ReDim SIRCADdata.WWWpoi.Fugo(wNum)
                        ReDim SIRCADdata.WWWpoi.Rec(wNum, SIRCADdata.Nspz + 1)
                        SIRCADdata.WWWpoi.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, SIRCADdata.WWWpoi.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            For wJ = 1 To 1
                                Input(wHandle, SIRCADdata.WWWpoi.Rec(wI, wJ))
                            Next
                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try
                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 128

                        ' 128-byte records; a 256-byte file gives 2.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim SIRCADdata.WWWsta(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' Record 2 starts at byte 129.
                            Dim Pos As Long = (128 * (wI8 - 1)) + 1

                            ' Initialize must give HAI at least indexes 1 to 4.
                            SIRCADdata.WWWsta(wI8).Initialize()
                            ' A 7-character FUGO, Singles ATU and JYU, and a 1-character Typ.
                            SIRCADdata.WWWsta(wI8).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 7, Pos, True))
                            SIRCADdata.WWWsta(wI8).ATU = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.WWWsta(wI8).JYU = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            SIRCADdata.WWWsta(wI8).Typ = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            ' Four HAI entries, each two 3-character strings and a Single PITCH.
                            For wJ = 1 To 4
                                SIRCADdata.WWWsta(wI8).HAI(wJ).KEI1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                SIRCADdata.WWWsta(wI8).HAI(wJ).KEI2 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                                SIRCADdata.WWWsta(wI8).HAI(wJ).PITCH = Val(ScadTool.FileGetSingle(wHandle, Pos))
                            Next
                            ' Three pairs of an integer and a 3-character string: KT, then KY,
                            ' then KN.
                            SIRCADdata.WWWsta(wI8).KTN = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.WWWsta(wI8).KTK = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.WWWsta(wI8).KYN = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.WWWsta(wI8).KYK = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            SIRCADdata.WWWsta(wI8).KNN = Val(ScadTool.FileGetInteger(wHandle, Pos))
                            SIRCADdata.WWWsta(wI8).KNK = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 3, Pos, True))
                            ' A 1-character OIB and a 56-character Space close the record.
                            SIRCADdata.WWWsta(wI8).OIB = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                            SIRCADdata.WWWsta(wI8).Space = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 56, Pos, True))

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    wRet = True

                End If

                DataIO.ReadOut(EncodedStringTable.WwStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.WwPointKey())
        End If

        Return wRet

    End Function

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+ 戻り値
    '+
    '+ 戻り値：-1=Warning, 0=Error, 1=Complete
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function Access3YUKAsta(ByRef refPOI As ScadSTAStructure.PoiStructure,
                                   ByRef refSTA() As ScadSTAStructure.MemberRecord) As Integer
        ' Fills refPOI and refSTA with YUKA data. The point file is opened in Binary mode and
        ' carries one value per point. Station records are 7170 bytes, the largest in this class,
        ' and the result uses the -1/0/1 scheme.
        Dim wRet As Integer = 0
        Dim Filename1, Filename2 As String
        Dim wHandle As Integer
        Dim wNum As Integer

        Dim wI, wJ As Integer
        Dim wI8 As Long
        Dim GyouNum As Long

        Dim ErFlag As Boolean = False

        ' Prepared before lookup, so an empty key or a missing file still returns a refSTA with
        ' only slot 0.
        refPOI.Initialize()
        ReDim refSTA(0)

        Filename1 = DataIO.ReadIn(EncodedStringTable.YukaPointKey())
        If Filename1 <> "" Then

            Filename2 = DataIO.ReadIn(EncodedStringTable.YukaStaKey())
            If Filename2 <> "" Then

                If My.Computer.FileSystem.FileExists(Filename1) And My.Computer.FileSystem.FileExists(Filename2) Then

                    Try
                        '***************************************
                        '*********** ポイントデータ読込
                        '***************************************
                        wHandle = FreeFile()
                        ' Binary mode: the count, then the Fugo entries, then one value per point.
                        FileOpen(wHandle, Filename1, OpenMode.Binary)
                        Input(wHandle, wNum)
                        ReDim refPOI.Fugo(wNum)
                        ' Upper bound Nspz for the columns; only column 1 is filled below.
                        ReDim refPOI.Rec(wNum, SIRCADdata.Nspz)
                        refPOI.Num = wNum
                        For wI = 1 To wNum
                            '符号
                            Input(wHandle, refPOI.Fugo(wI))
                        Next
                        For wI = 1 To wNum
                            For wJ = 1 To 1
                                Input(wHandle, refPOI.Rec(wI, wJ))
                            Next
                        Next
                    Catch ex As Exception
                        ' A point-file failure is recorded here, and the station file is still
                        ' tried.
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    Try

                        '***************************************
                        '***********各図データ
                        '***************************************
                        GyouNum = FileLen(Filename2) \ 7170

                        ' 7170-byte records: a 14340-byte file gives 2 records at bytes 1 and
                        ' 7171, while 14339 bytes gives 1.
                        wHandle = FreeFile()

                        FileOpen(wHandle, Filename2, OpenMode.Binary)
                        ReDim refSTA(GyouNum)

                        For wI8 = 1 To GyouNum

                            ' Record 2 starts at byte 7170 + 1 = 7171.
                            Dim Pos As Long = (7170 * (wI8 - 1)) + 1

                            Dim GyouPos As Integer = 0

                            ' Initialize must size SpnX and SpnY to index 15, KOBH to 40, KABH to
                            ' 20, SLBH to 40 and BRAH to 20. A shorter array throws mid-record and
                            ' the whole call returns 0.
                            refSTA(wI8).Initialize()
                            With refSTA(wI8)
                                ' Header: a 32-character FUGO, integers BUNX and BUNY, Singles PDx
                                ' and PDy, an integer Pflag, and the 1-character GridX and GridY.
                                .FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                .BUNX = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .BUNY = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .PDx = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .PDy = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                .Pflag = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                .GridX = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                .GridY = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))

                                ' Fifteen SpnX entries with the span layout of the KABE reader
                                ' plus a trailing Single Rr.
                                For wJ = 1 To 15
                                    .SpnX(wJ).HEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SpnX(wJ).STI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SpnX(wJ).st = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .SpnX(wJ).ENI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SpnX(wJ).EN = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .SpnX(wJ).Rr = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                Next

                                ' Fifteen SpnY entries in the same layout, read straight after
                                ' SpnX.
                                For wJ = 1 To 15
                                    .SpnY(wJ).HEI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SpnY(wJ).STI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SpnY(wJ).st = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .SpnY(wJ).ENI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SpnY(wJ).EN = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .SpnY(wJ).Rr = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                Next

                                ' A 14-character DMY1 comes before the KOBH block.
                                .DMY1 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 14, Pos, True))

                                ' Forty KOBH entries, each with a 32-character FUGO, the TORI
                                ' fields, integer ends, pins, Level, Yori, four integers LW to UW,
                                ' and left and right D groups of a 1-character flag and two
                                ' integers.
                                For wJ = 1 To 40
                                    .KOBH(wJ).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                    .KOBH(wJ).TORI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).TORIS = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).STJ = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).ENJ = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).TOSI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).LPIN = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).RPIN = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).Level = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).Yori = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).LW = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).DW = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).RW = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).UW = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).LDS = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).LDx = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).LDy = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).RDS = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KOBH(wJ).RDx = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KOBH(wJ).RDy = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                Next

                                ' Twenty KABH entries, read directly after KOBH with no filler in
                                ' between.
                                For wJ = 1 To 20
                                    .KABH(wJ).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                    .KABH(wJ).TORI = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KABH(wJ).TORIS = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KABH(wJ).STJ = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KABH(wJ).STI = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KABH(wJ).LENG = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KABH(wJ).Yori = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .KABH(wJ).LW = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .KABH(wJ).RW = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                Next

                                ' A 40-character DMY3 comes before the SLBH block.
                                .DMY3 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 40, Pos, True))

                                ' Forty SLBH entries, each a 32-character FUGO, an integer HN, a
                                ' 1-character Typ and SYU, and integers Level, UW and DW.
                                For wJ = 1 To 40
                                    .SLBH(wJ).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                    .SLBH(wJ).HN = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .SLBH(wJ).Typ = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SLBH(wJ).SYU = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .SLBH(wJ).Level = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .SLBH(wJ).UW = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .SLBH(wJ).DW = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                Next
                                ' A 50-character DMY4 comes before the BRAH block.
                                .DMY4 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 50, Pos, True))

                                ' Twenty BRAH entries. Each is a 32-character FUGO and a
                                ' 1-character Lvl, then a start and an end group of two integers,
                                ' three Singles and a 1-character pin, then a 1-character Danmen.
                                For wJ = 1 To 20
                                    .BRAH(wJ).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 32, Pos, True))
                                    .BRAH(wJ).Lvl = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .BRAH(wJ).Xi = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .BRAH(wJ).Yi = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .BRAH(wJ).Slvl = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .BRAH(wJ).Sdx = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .BRAH(wJ).Sdy = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .BRAH(wJ).SPIN = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .BRAH(wJ).Xj = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .BRAH(wJ).Yj = Val(ScadTool.FileGetInteger(wHandle, Pos))
                                    .BRAH(wJ).Elvl = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .BRAH(wJ).Edx = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .BRAH(wJ).Edy = Val(ScadTool.FileGetSingle(wHandle, Pos))
                                    .BRAH(wJ).EPIN = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                    .BRAH(wJ).Danmen = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 1, Pos, True))
                                Next
                                ' The 48-character DMY5 ends the record.
                                .DMY5 = MyboxLib.NoSpc(ScadTool.FileGetString(wHandle, 48, Pos, True))

                            End With

                        Next

                    Catch
                        ErFlag = True
                    Finally
                        FileClose(wHandle)
                    End Try

                    wRet = 1

                End If

                DataIO.ReadOut(EncodedStringTable.YukaStaKey())
            End If

            DataIO.ReadOut(EncodedStringTable.YukaPointKey())
        End If

        '***************************************
        '*********** リターン
        '***************************************
        If refPOI.Num = 0 Then
            ' The warning comes from the point count only, even when station records were loaded.
            wRet = -1
        End If

        If ErFlag Then
            wRet = 0
        End If

        Return wRet

    End Function

    ''' <summary>
    ''' Rebuilds SIRCADdata.BeamList from the member data file of the current job. The list is
    ''' replaced with an empty one first, so a missing file leaves an empty list rather than the
    ''' previous contents.
    ''' </summary>
    Friend Shared Sub LoadMessages()
        SIRCADdata.BeamList = New List(Of PlacementRecord)

        ' The data path, the file name from EncodedStringTable and the job extension are joined as
        ' they are, with no separator added here.
        Dim Path As String = BasicTool.DataPath() + EncodedStringTable.MemberDataFileName() + BasicTool.JobExtension(BasicTool.JobName())

        If IO.File.Exists(Path) Then

            ' The whole file is read at once; an empty file skips the loop and leaves the list
            ' empty.
            Dim bytes() As Byte = IO.File.ReadAllBytes(Path)
            Dim i As Integer = 0
            Dim mm As PlacementRecord

            ' The loop ends only when i reaches the end of bytes. Each PlacementRecord built from
            ' (bytes, i) must therefore move i past what it consumed, and records are added in
            ' file order.
            While i < bytes.Length
                mm = New PlacementRecord(bytes, i)
                SIRCADdata.BeamList.Add(mm)
            End While

        End If

    End Sub

    ''' <summary>
    ''' Turns the level file for lv into LevelRecord rows, one per line and in file order. A missing
    ''' file gives an empty list. A line that cannot be parsed throws out of the method, since
    ''' nothing here catches.
    ''' </summary>
    Friend Shared Function ReadRecordFile(lv As String) As List(Of LevelRecord)

        Dim dl As New List(Of LevelRecord)
        ' The data path, lv, a suffix from EncodedStringTable and the job extension are joined as
        ' they are.
        Dim Path As String = BasicTool.DataPath() + lv + EncodedStringTable.DecodeAt74Len2() + BasicTool.JobExtension(BasicTool.JobName())

        If IO.File.Exists(Path) Then

            ' The file is read with an encoding looked up by name from EncodedStringTable, all
            ' lines at once.
            Dim AllLines As String() = IO.File.ReadAllLines(Path, Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()))

            For i As Integer = 0 To AllLines.Length - 1

                ' Plain comma split with no quoting, so a comma inside a field shifts every later
                ' index.
                Dim sp() As String = AllLines(i).Split(","c)

                If sp.Length = 0 Then
                    Continue For
                End If

                Dim d As New LevelRecord
                Dim dd() As String

                ' When the first field holds the range separator it gives two levels; otherwise it
                ' gives one level used for both.
                If sp(0).Contains(EncodedStringTable.LevelRangeSeparator()) Then
                    ' Split at '-' after trimming, and each part is converted with CInt. CInt
                    ' rounds halves to even, so "2.5" gives 2 and "3.5" gives 4, while text that
                    ' is not a number throws.
                    dd = sp(0).Trim.Split("-"c)
                    d.FirstLevel = CInt(dd(0).Trim)
                    d.SecondLevel = CInt(dd(1).Trim)
                Else
                    ' A single level sets both bounds; e.g. "7" gives FirstLevel 7 and SecondLevel
                    ' 7. A blank line ends up here and CInt("") throws.
                    d.FirstLevel = CInt(sp(0).Trim)
                    d.SecondLevel = d.FirstLevel
                End If

                ' sp(1), sp(3) and sp(9) are indexed without a length check, so every line needs
                ' at least 10 fields.
                d.Fugo = sp(1).Trim

                ' TryParse writes 0 when the text is not a number, so an empty field 9 sets
                ' TopRatioX to 0.
                Dim ss As String = sp(9).Trim
                Double.TryParse(ss, d.TopRatioX)

                ' Fields 18, 29 and 38 are optional and guarded by length. A 30-field line sets
                ' TopRatioY and BottomRatioX, but leaves BottomRatioY unset.
                If sp.Length > 18 Then
                    ss = sp(18).Trim
                    Double.TryParse(ss, d.TopRatioY)
                End If

                If sp.Length > 29 Then
                    ss = sp(29).Trim
                    Double.TryParse(ss, d.BottomRatioX)
                End If

                If sp.Length > 38 Then
                    ss = sp(38).Trim
                    Double.TryParse(ss, d.BottomRatioY)
                End If

                ' Runs after the optional reads, so when field 3 holds the mark, the top ratios
                ' overwrite anything parsed from fields 29 and 38.
                If sp(3).Trim = EncodedStringTable.SameSectionMark() Then
                    d.BottomRatioX = d.TopRatioX
                    d.BottomRatioY = d.TopRatioY
                End If

                dl.Add(d)

            Next

        End If

        ' Rows come back in file order; no de-duplication or sorting by level is done.
        Return dl

    End Function

End Class
