' Loads footing and pile data from binary and text files into the shared SIRCADdata fields, and
' builds a rebar material list from detail arrays already in memory. Access3WWThai takes a file
' path from a DataIO buffer and reads a header of per-slot record counts and head positions. It
' then reads fixed 224-byte records into a table indexed by slot and record. The two detail
' readers walk a nested, count-prefixed layout with one running file position, so every field must
' be read in file order. LoadMageSettings sets defaults before a text file can override them.
' GetRebarMaterial relies on Detail3DArrayNew_Col, Detail3DArrayNew_Gir and their counts being
' filled before it runs.
Partial Public Class SIRCADReadHAI
    'ì“¾ŽÀ¾¯Ä°áÒ°À“ü—Í
    Public Shared Function Access3WWThai() As Boolean
        Dim hirbtn As Boolean = False
        Dim StrCrant As String = ""
        Dim FilePath As String = ""
        Dim fio As Integer = 0

        Dim ErrorFlag As Boolean = False 'ReadError

        Dim geoZokuSu As Integer = 1
        ' Reset to a single element so that an empty path, or a missing file, leaves a one-cell
        ' table rather than rows from an earlier call.
        SIRCADdata.WWThai = New ScadHAIStructure.WWTxHAITI(0, 0) {}

        Dim RecArray() As Integer = New Integer(0) {}
        Dim HeadRecArray() As Long = New Long(0) {}

        ' The path comes from a DataIO buffer; an empty string skips all reading and the ReadOut
        ' call below.
        StrCrant = DataIO.ReadIn(GC.CommonConst.BUFNAME_MENU_TYPEARRAY3DHAI)

        If StrCrant <> "" Then

            Try
                ' When the file is absent, fio stays 0 and the whole read block below is skipped.
                If Dir(StrCrant) <> "" Then
                    fio = FreeFile()
                    FileOpen(fio, StrCrant, OpenMode.Binary)
                End If

                If fio > 0 Then

                    ' Provisional size with a second dimension of 1; it is replaced once the real
                    ' record counts are known.
                    ReDim SIRCADdata.WWThai(SIRCADdata.Nspz + 1, geoZokuSu)
                    ReDim RecArray(SIRCADdata.Nspz + 1)
                    ReDim HeadRecArray(SIRCADdata.Nspz + 1)
                    ReDim SIRCADdata.WWThaiInfo(SIRCADdata.Nspz + 1)
                    ' Reset to 0 so the loop below can take the largest record count as the second
                    ' dimension.
                    geoZokuSu = 0
                    Dim kposi As Long
                    Dim ii As Integer
                    Dim jj As Integer

                    For ii = 0 To SIRCADdata.Nspz + 1
                        ' Header entries are 6 bytes apart, for example ii = 2 gives position 13.
                        ' Each ScadTool read advances kposi, so the head position is read right
                        ' after the count, matching the 2-byte and 4-byte widths written back
                        ' below.
                        kposi = ii * 6 + 1 '1+6*ii
                        SIRCADdata.WWThaiInfo(ii).RecNum = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                        SIRCADdata.WWThaiInfo(ii).HeadRec = CLng(Val(ScadTool.FileGetLong(fio, kposi)))
                        ' Local copies are kept so the repair loop below can change counts without
                        ' rereading the header.
                        RecArray(ii) = SIRCADdata.WWThaiInfo(ii).RecNum
                        HeadRecArray(ii) = SIRCADdata.WWThaiInfo(ii).HeadRec
                        ' Tracks the maximum count over all slots, including slot 0.
                        If geoZokuSu < RecArray(ii) Then
                            geoZokuSu = RecArray(ii)
                        End If
                    Next

                    ' ReDim without Preserve clears the table. Counts of 3, 0 and 5 would size it
                    ' (Nspz + 1, 5), so rows with fewer records leave their upper cells default.
                    ReDim SIRCADdata.WWThai(SIRCADdata.Nspz + 1, geoZokuSu)

                    '20140108 Ì§¸Ø“®“IÎÝÁ®Ú”ð²Ý‘½
                    For ii = 1 To SIRCADdata.Nspz + 1 '> sinnkageno. =2012.06.14
                        ' A count of 8224 is treated as no records. It is set to 0 in memory and
                        ' written back to the header with the head position unchanged, so later
                        ' reads of the file see 0.
                        If RecArray(ii) = 8224 Then
                            RecArray(ii) = 0
                            SIRCADdata.WWThaiInfo(ii).RecNum = RecArray(ii)
                            SIRCADdata.WWThaiInfo(ii).HeadRec = HeadRecArray(ii)
                            ' Same address as this slot's header entry: a 2-byte Short count at
                            ' addr1, then a 4-byte Integer head at addr1 + 2.
                            Dim addr1 As Long = ii * 6 + 1
                            Dim sVal As Short = CShort(SIRCADdata.WWThaiInfo(ii).RecNum) '±°ºÌ§²Ä 
                            FilePut(fio, sVal, addr1)
                            addr1 = addr1 + 2
                            Dim iVal As Integer = CInt(SIRCADdata.WWThaiInfo(ii).HeadRec)    '±°ºÌ§²Ä
                            FilePut(fio, iVal, addr1)
                            addr1 = addr1 + 4
                        End If

                        ' A zero count skips the slot, leaving its row at defaults.
                        For jj = 1 To RecArray(ii)
                            ' Records are 224 bytes each after a 512-byte area, with HeadRec
                            ' counted from 1 and fields starting 100 bytes in. For example,
                            ' HeadRec 3 and jj 2 give 512 + 3 * 224 + 101 = 1285.
                            kposi = 512 + (HeadRecArray(ii) + jj - 2) * 224 + 1 + 100

                            ' Fields follow in a fixed order, and each read advances kposi.
                            ' Inserting, removing or resizing one field shifts every later field
                            ' of the record.
                            SIRCADdata.WWThai(ii, jj).WFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 32, kposi, True))
                            SIRCADdata.WWThai(ii, jj).KFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 32, kposi, True))
                            SIRCADdata.WWThai(ii, jj).STX = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).STY = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).STXP = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).STYP = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).ENX = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).ENY = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).ENXP = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).ENYP = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 1, kposi, True))
                            SIRCADdata.WWThai(ii, jj).YORIS = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).PartFlag = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 1, kposi, True))
                            SIRCADdata.WWThai(ii, jj).LSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 1, kposi, True))

                            SIRCADdata.WWThai(ii, jj).LSODEDE = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).RSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 1, kposi, True))

                            SIRCADdata.WWThai(ii, jj).RSODEDE = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).KOSIITI = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 1, kposi, True))

                            SIRCADdata.WWThai(ii, jj).KOSIDE = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).TAREITI = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 1, kposi, True))

                            SIRCADdata.WWThai(ii, jj).TAREDE = CSng(Val(ScadTool.FileGetInteger(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).LW = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).RW = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).UFlag = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).DFlag = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).LFlag = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).LITI = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).RFlag = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).RITI = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            ' Single-character fields are read as a Char, trimmed as a string,
                            ' then converted back with CChar.
                            SIRCADdata.WWThai(ii, jj).KOSIHF = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(fio, kposi))))
                            SIRCADdata.WWThai(ii, jj).KOSIHS = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).KOSIHE = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).TAREHF = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(fio, kposi))))
                            SIRCADdata.WWThai(ii, jj).TAREHS = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).TAREHE = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).TKai = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).BKai = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).LDOFSETF = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(fio, kposi))))
                            SIRCADdata.WWThai(ii, jj).LDOFSETX = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).LDOFSETY = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).LDOFSETZ = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).RDOFSETF = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(fio, kposi))))
                            SIRCADdata.WWThai(ii, jj).RDOFSETX = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).RDOFSETY = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).RDOFSETZ = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).LUOFSETF = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(fio, kposi))))
                            SIRCADdata.WWThai(ii, jj).LUOFSETX = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).LUOFSETY = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).LUOFSETZ = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).RUOFSETF = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(fio, kposi))))
                            SIRCADdata.WWThai(ii, jj).RUOFSETX = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).RUOFSETY = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))
                            SIRCADdata.WWThai(ii, jj).RUOFSETZ = CSng(Val(ScadTool.FileGetSingle(fio, kposi)))

                            SIRCADdata.WWThai(ii, jj).ATTXY = CChar(MyboxLib.NoSpc(CStr(ScadTool.FileGetChar(fio, kposi))))
                            SIRCADdata.WWThai(ii, jj).ATTNO = CInt(Val(ScadTool.FileGetInteger(fio, kposi)))
                            ' The trailing 17-character string is the last field read from the
                            ' record.
                            SIRCADdata.WWThai(ii, jj).Space = MyboxLib.NoSpc(ScadTool.FileGetString(fio, 17, kposi, True))

                        Next
                    Next

                End If


                ' Also reached when the file did not exist, so True does not mean any data was
                ' read.
                hirbtn = True
            Catch
                ' The flag is local only. The result stays False, and the table may hold rows
                ' filled before the failure.
                ErrorFlag = True
            Finally
                ' Closes only when a handle was opened, on both the success and the error path.
                If fio > 0 Then
                    FileClose(fio)
                End If

            End Try

            '2015.01.09
            Call DataIO.ReadOut(GC.CommonConst.BUFNAME_MENU_TYPEARRAY3DHAI)
        End If

        Return hirbtn

    End Function

    ''' <summary>
    ''' Reads a count at byte 33, then that many nested entries into Detail3DArray, using indexes
    ''' from 1 and leaving index 0 at default. Each level carries its own count: TekNum gives the
    ''' Tek items, each BlockN gives the blocks and each PosN gives the points. One wrong count
    ''' therefore misaligns every later read. There is no error handling, so read failures reach the
    ''' caller; otherwise the result is always True.
    ''' </summary>
    Private Shared Function ReadKisoKuiDetails(ByVal fio As Integer, ByRef spzNum As Long, ByRef Detail3DArray() As ScadPolyStructure.Detail3D_KisoKuiStructure) As Boolean
        Dim result As Boolean = True

        Dim i As Long

        ' The first 32 bytes are skipped before the entry count.
        Dim kposi As Long = 32 + 1

        '2011.01.06 IÀíà
        spzNum = ScadTool.FileGetLong(fio, kposi)
        ' A count of 0 leaves a one-element array, and the loop below does not run.
        ReDim Detail3DArray(CInt(spzNum))

        For i = 1 To spzNum
            ' kposi is shared by all reads and advanced by each one, so the field order here is
            ' the file layout.
            Detail3DArray(i).Fgo = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
            Detail3DArray(i).Hx = ScadTool.FileGetInteger(fio, kposi)
            Detail3DArray(i).Hy = ScadTool.FileGetInteger(fio, kposi)
            Detail3DArray(i).Hz = ScadTool.FileGetInteger(fio, kposi)

            Detail3DArray(i).StPos.X = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).StPos.Y = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).StPos.Z = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).EdPos.X = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).EdPos.Y = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).EdPos.Z = ScadTool.FileGetDouble(fio, kposi)

            Detail3DArray(i).STA1 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
            Detail3DArray(i).STA2 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
            Detail3DArray(i).STA3 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))

            Detail3DArray(i).Typ = ScadTool.FileGetInteger(fio, kposi)
            Detail3DArray(i).TekNum = ScadTool.FileGetLong(fio, kposi)
            ' Each entry's Tek array is sized from the count just read, before its items are
            ' filled.
            ReDim Detail3DArray(i).Tek(CInt(Detail3DArray(i).TekNum))
            For j As Integer = 1 To CInt(Detail3DArray(i).TekNum)
                Detail3DArray(i).Tek(j).ID = ScadTool.FileGetInteger(fio, kposi)
                Detail3DArray(i).Tek(j).Tkei = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                Detail3DArray(i).Tek(j).BlockN = ScadTool.FileGetInteger(fio, kposi)

                ' Block and, below, Pos arrays are sized the same way, from the count read
                ' immediately before them.
                ReDim Detail3DArray(i).Tek(j).Block(Detail3DArray(i).Tek(j).BlockN)
                For k As Integer = 1 To Detail3DArray(i).Tek(j).BlockN
                    Detail3DArray(i).Tek(j).Block(k).Bui = ScadTool.FileGetInteger(fio, kposi)
                    Detail3DArray(i).Tek(j).Block(k).KEIJYO = ScadTool.FileGetInteger(fio, kposi)
                    Detail3DArray(i).Tek(j).Block(k).PosN = ScadTool.FileGetInteger(fio, kposi)

                    ReDim Detail3DArray(i).Tek(j).Block(k).Pos(Detail3DArray(i).Tek(j).Block(k).PosN)
                    For CWK As Integer = 1 To Detail3DArray(i).Tek(j).Block(k).PosN
                        Detail3DArray(i).Tek(j).Block(k).Pos(CWK).X = ScadTool.FileGetDouble(fio, kposi)
                        Detail3DArray(i).Tek(j).Block(k).Pos(CWK).Y = ScadTool.FileGetDouble(fio, kposi)
                        Detail3DArray(i).Tek(j).Block(k).Pos(CWK).Z = ScadTool.FileGetDouble(fio, kposi)
                    Next CWK
                    ' R and Deg come after all of the block's points.
                    Detail3DArray(i).Tek(j).Block(k).R = ScadTool.FileGetSingle(fio, kposi)
                    Detail3DArray(i).Tek(j).Block(k).Deg = ScadTool.FileGetSingle(fio, kposi)
                Next k

            Next j
        Next i

        Return result
    End Function

    ''' <summary>
    ''' Reads the same layout in the same field order as ReadKisoKuiDetails, so a change to one
    ''' reader's order changes what it reads relative to the other.
    ''' </summary>
    Private Shared Function ReadKisoKuiDetailsCopy(ByVal fio As Integer, ByRef spzNum As Long, ByRef Detail3DArray() As ScadPolyStructure.Detail3D_KisoKuiStructure) As Boolean
        Dim result As Boolean = True

        Dim i As Long

        Dim kposi As Long = 32 + 1

        '2011.01.06 IÀíà
        spzNum = ScadTool.FileGetLong(fio, kposi)
        ReDim Detail3DArray(CInt(spzNum))

        For i = 1 To spzNum
            Detail3DArray(i).Fgo = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
            Detail3DArray(i).Hx = ScadTool.FileGetInteger(fio, kposi)
            Detail3DArray(i).Hy = ScadTool.FileGetInteger(fio, kposi)
            Detail3DArray(i).Hz = ScadTool.FileGetInteger(fio, kposi)

            Detail3DArray(i).StPos.X = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).StPos.Y = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).StPos.Z = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).EdPos.X = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).EdPos.Y = ScadTool.FileGetDouble(fio, kposi)
            Detail3DArray(i).EdPos.Z = ScadTool.FileGetDouble(fio, kposi)

            Detail3DArray(i).STA1 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
            Detail3DArray(i).STA2 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
            Detail3DArray(i).STA3 = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))

            Detail3DArray(i).Typ = ScadTool.FileGetInteger(fio, kposi)
            Detail3DArray(i).TekNum = ScadTool.FileGetLong(fio, kposi)
            ReDim Detail3DArray(i).Tek(CInt(Detail3DArray(i).TekNum))
            For j As Integer = 1 To CInt(Detail3DArray(i).TekNum)
                Detail3DArray(i).Tek(j).ID = ScadTool.FileGetInteger(fio, kposi)
                Detail3DArray(i).Tek(j).Tkei = MyboxLib.NoSpc(ScadTool.FileGetString2(fio, kposi))
                Detail3DArray(i).Tek(j).BlockN = ScadTool.FileGetInteger(fio, kposi)

                ReDim Detail3DArray(i).Tek(j).Block(Detail3DArray(i).Tek(j).BlockN)
                For k As Integer = 1 To Detail3DArray(i).Tek(j).BlockN
                    Detail3DArray(i).Tek(j).Block(k).Bui = ScadTool.FileGetInteger(fio, kposi)
                    Detail3DArray(i).Tek(j).Block(k).KEIJYO = ScadTool.FileGetInteger(fio, kposi)
                    Detail3DArray(i).Tek(j).Block(k).PosN = ScadTool.FileGetInteger(fio, kposi)

                    ReDim Detail3DArray(i).Tek(j).Block(k).Pos(Detail3DArray(i).Tek(j).Block(k).PosN)
                    For CWK As Integer = 1 To Detail3DArray(i).Tek(j).Block(k).PosN
                        Detail3DArray(i).Tek(j).Block(k).Pos(CWK).X = ScadTool.FileGetDouble(fio, kposi)
                        Detail3DArray(i).Tek(j).Block(k).Pos(CWK).Y = ScadTool.FileGetDouble(fio, kposi)
                        Detail3DArray(i).Tek(j).Block(k).Pos(CWK).Z = ScadTool.FileGetDouble(fio, kposi)
                    Next CWK
                    Detail3DArray(i).Tek(j).Block(k).R = ScadTool.FileGetSingle(fio, kposi)
                    Detail3DArray(i).Tek(j).Block(k).Deg = ScadTool.FileGetSingle(fio, kposi)
                Next k

            Next j
        Next i

        Return result
    End Function

    ''' <summary>
    ''' Loads six bend settings into TALTANORMage from a Shift-JIS text file, one number per line in
    ''' a fixed order. Always returns True. A missing file throws from the FileStream after the
    ''' defaults are set.
    ''' </summary>
    Private Shared Function LoadMageSettings(ByVal osFileName As String) As Object
        Const RETURN_CODE_OK As Boolean = True

        ' The Boolean is boxed into an Object return value and is never changed afterwards.
        Dim functionReturnValue As Object = RETURN_CODE_OK

        Dim strLine As String

        ' Defaults are set first, so any line that is missing or fails to parse keeps its default
        ' value.
        SIRCADdata.TALTANORMage = New ScadPolyStructure.TALTANORMageStructure
        SIRCADdata.TALTANORMage.MageDKei1 = 16
        SIRCADdata.TALTANORMage.MageDKei2 = 29
        SIRCADdata.TALTANORMage.MageD1 = 3
        SIRCADdata.TALTANORMage.MageD2 = 4
        SIRCADdata.TALTANORMage.MageD3 = 5
        SIRCADdata.TALTANORMage.MageLimit = 80

        Dim fsRead As System.IO.FileStream = Nothing
        Dim tr As System.IO.TextReader = Nothing

        Dim dValue As Double
        Dim err As Boolean

        Try
        ' FileShare.ReadWrite allows the open to succeed while another handle has the file open
        ' for writing.
        fsRead = New System.IO.FileStream(osFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        tr = New System.IO.StreamReader(fsRead, System.Text.Encoding.GetEncoding(GC.CommonConst.SHIFT_JIS))

        strLine = tr.ReadLine
        err = Double.TryParse(MyboxLib.NoSpc(strLine), dValue)
        If err Then
            SIRCADdata.TALTANORMage.MageDKei1 = dValue '“à‘A
        End If
        strLine = tr.ReadLine
        err = Double.TryParse(MyboxLib.NoSpc(strLine), dValue)
        If err Then
            SIRCADdata.TALTANORMage.MageDKei2 = dValue '®@ˆô
        End If
        strLine = tr.ReadLine
        err = Double.TryParse(MyboxLib.NoSpc(strLine), dValue)
        If err Then
            SIRCADdata.TALTANORMage.MageD1 = dValue '“à‘A
        End If
        strLine = tr.ReadLine
        err = Double.TryParse(MyboxLib.NoSpc(strLine), dValue)
        If err Then
            SIRCADdata.TALTANORMage.MageD2 = dValue '®@ˆô
        End If
        strLine = tr.ReadLine
        err = Double.TryParse(MyboxLib.NoSpc(strLine), dValue)
        If err Then
            SIRCADdata.TALTANORMage.MageD3 = dValue '‰ºŒÀÃÞ¯¹
        End If
        strLine = tr.ReadLine
        err = Double.TryParse(MyboxLib.NoSpc(strLine), dValue)
        If err Then
            SIRCADdata.TALTANORMage.MageLimit = dValue '‰ºŒÀÃÞ¯¹
        End If
        Finally
            ' Closing the StreamReader also closes the underlying stream. The second Close on the
            ' FileStream then has no further effect.
            If tr IsNot Nothing Then
                tr.Close()
            End If
            If fsRead IsNot Nothing Then
                fsRead.Close()
            End If
        End Try

        Return functionReturnValue

    End Function

    ''' <summary>
    ''' Collects one material name per main bar (Shukin) and per ObiAbara bar, first for every
    ''' column detail and then for every girder detail. Names go into MaterialArray_RebarStrs from
    ''' index 1 in that order, with duplicates kept.
    ''' </summary>
    Public Shared Sub GetRebarMaterial()
        ' Starts with 100 usable slots; index 0 is never filled.
        ReDim SIRCADdata.MaterialArray_RebarStrs(100)
        Dim matCount As Long = 0

        Dim i As Long
        Dim j As Long

        For i = 1 To SIRCADdata.Detail3DArrayNewNum_Col
            ' The inner loops start at 1, so element 0 of each Shukin and ObiAbara array is
            ' skipped, and a list whose upper bound is 0 adds nothing.
            For j = 1 To UBound(SIRCADdata.Detail3DArrayNew_Col(i).Shukin)
                matCount = matCount + 1
                ' Grows in steps of 100 with Preserve. For example, the 101st name finds an upper
                ' bound of 100, so the array is enlarged to 200 before the write.
                If UBound(SIRCADdata.MaterialArray_RebarStrs) < matCount Then
                    ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(UBound(SIRCADdata.MaterialArray_RebarStrs) + 100)
                End If
                SIRCADdata.MaterialArray_RebarStrs(matCount) = GetRebarName(SIRCADdata.Detail3DArrayNew_Col(i).Shukin(j).Mate)
            Next
            For j = 1 To UBound(SIRCADdata.Detail3DArrayNew_Col(i).ObiAbara)
                matCount = matCount + 1
                If UBound(SIRCADdata.MaterialArray_RebarStrs) < matCount Then
                    ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(UBound(SIRCADdata.MaterialArray_RebarStrs) + 100)
                End If
                SIRCADdata.MaterialArray_RebarStrs(matCount) = GetRebarName(SIRCADdata.Detail3DArrayNew_Col(i).ObiAbara(j).Mate)
            Next
        Next

        ' Girder names continue from the column count, so girders follow columns in one list.
        For i = 1 To SIRCADdata.Detail3DArrayNewNum_Gir
            For j = 1 To UBound(SIRCADdata.Detail3DArrayNew_Gir(i).Shukin)
                matCount = matCount + 1
                If UBound(SIRCADdata.MaterialArray_RebarStrs) < matCount Then
                    ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(UBound(SIRCADdata.MaterialArray_RebarStrs) + 100)
                End If
                SIRCADdata.MaterialArray_RebarStrs(matCount) = GetRebarName(SIRCADdata.Detail3DArrayNew_Gir(i).Shukin(j).Mate)
            Next
            For j = 1 To UBound(SIRCADdata.Detail3DArrayNew_Gir(i).ObiAbara)
                matCount = matCount + 1
                If UBound(SIRCADdata.MaterialArray_RebarStrs) < matCount Then
                    ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(UBound(SIRCADdata.MaterialArray_RebarStrs) + 100)
                End If
                SIRCADdata.MaterialArray_RebarStrs(matCount) = GetRebarName(SIRCADdata.Detail3DArrayNew_Gir(i).ObiAbara(j).Mate)
            Next
        Next

        ' Trims to exactly matCount entries; with no bars at all, only the unused index 0 remains.
        ReDim Preserve SIRCADdata.MaterialArray_RebarStrs(matCount)
    End Sub
End Class
