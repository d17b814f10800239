' Loads two tables of beam records from binary files into the shared SIRCADdata arrays, with one
' method for each file. Each method gets its file name from DataIO.ReadIn with an encoded key and
' later calls DataIO.ReadOut with the same key. Both files share one layout: a header of six-byte
' entries, one for each index 0 to Nspz + 1, holding a record count and a 1-based head record
' number. Fixed-size records follow after byte 612, 160 bytes each for GGThai and 128 for KOBAhai.
' SIRCADdata.Nspz must be set before either call, because it sizes every array and bounds the
' header scan.
Imports ClientDll.MyboxLib
Imports App.Resources

Partial Public Class SIRCADReadHAI


    ''' <summary>
    ''' Returns True once the file has been read, and also when the name points to a file that does
    ''' not exist. Returns False if the name is empty or any read throws, and in that case
    ''' SIRCADdata.GGThai may be partly filled.
    ''' </summary>
    Public Shared Function Access3GGThai() As Boolean
        Access3GGThai = False
        Dim InFileName As String
        InFileName = ""
        Dim RecName As String
        Dim FileNo As Integer
        Dim i As Integer
        Dim HaiError As Boolean
        HaiError = False
        Dim Nsh1 As Integer
        Nsh1 = 1
        ' Reset to a single (0,0) element so callers see an empty table when no file is found.
        ReDim SIRCADdata.GGThai(0, 0)
        Dim GGNum() As Integer
        ReDim GGNum(0)
        Dim GGPoint() As Long
        ReDim GGPoint(0)

        RecName = ""
        ' An empty name means there is nothing to load: the function returns False and skips
        ' ReadOut.
        InFileName = DataIO.ReadIn(EncodedStringTable.DecodeAt18254Len16())
        If InFileName <> "" Then                '20080926
            Try 'V7.2.1



                ' FileNo stays 0 when Dir finds no file, and the FileNo > 0 test below then skips
                ' all reading.
                If Dir(InFileName) <> "" Then
                    FileNo = FreeFile()
                    FileOpen(FileNo, InFileName, OpenMode.Binary)
                End If
                If FileNo > 0 Then
                    ' Provisional size only; the table is re-dimensioned once the largest count is
                    ' known.
                    ReDim SIRCADdata.GGThai(SIRCADdata.Nspz + 1, Nsh1)
                    ReDim GGNum(SIRCADdata.Nspz + 1)
                    ReDim GGPoint(SIRCADdata.Nspz + 1)
                    ReDim SIRCADdata.GGThaiInfo(SIRCADdata.Nspz + 1)
                    ' Reused here as a running maximum of the per-index record counts.
                    Nsh1 = 0
                    For i = 0 To SIRCADdata.Nspz + 1
                        Dim fPosition As Long
                        ' Header entries are 6 bytes each, a 2-byte count then a 4-byte head
                        ' record, as the write-back below shows, so index 2 starts at byte 13.
                        fPosition = i * 6 + 1
                        SIRCADdata.GGThaiInfo(i).RecNum = Val(FileGetInteger(FileNo, fPosition))
                        SIRCADdata.GGThaiInfo(i).HeadRec = Val(FileGetLong(FileNo, fPosition))
                        GGNum(i) = SIRCADdata.GGThaiInfo(i).RecNum
                        GGPoint(i) = SIRCADdata.GGThaiInfo(i).HeadRec
                        ' The maximum is taken over raw counts before the 8224 check below, so a
                        ' stored 8224 still widens the second dimension to 8224.
                        If Nsh1 < GGNum(i) Then Nsh1 = GGNum(i)
                    Next i
                    ' A ReDim without Preserve discards the provisional array. Column 0 is never
                    ' filled, because records are stored from nn = 1.
                    ReDim SIRCADdata.GGThai(SIRCADdata.Nspz + 1, Nsh1)
                    For i = 0 To SIRCADdata.Nspz + 1
                        ' A stored count of 8224 is treated as an empty entry. It is zeroed in
                        ' memory and the header entry is rewritten in the file, so later loads
                        ' read 0 records.
                        If GGNum(i) = 8224 Then
                            GGNum(i) = 0
                            SIRCADdata.GGThaiInfo(i).RecNum = GGNum(i)
                            SIRCADdata.GGThaiInfo(i).HeadRec = GGPoint(i)
                            Dim ftPosition As Long
                            ftPosition = i * 6 + 1
                            Dim tempsht As Short
                            tempsht = SIRCADdata.GGThaiInfo(i).RecNum
                            ' Writing a Short keeps the count at 2 bytes, so the head record
                            ' written next lands at its original offset.
                            FilePut(FileNo, tempsht, ftPosition)

                            ftPosition = ftPosition + 2
                            Dim tempin As Integer
                            ' tempin is a 4-byte Integer, so the Long head value is narrowed to
                            ' the width of the header field.
                            tempin = SIRCADdata.GGThaiInfo(i).HeadRec
                            FilePut(FileNo, tempin, ftPosition)
                            ftPosition = ftPosition + 4
                        End If
                        ' When GGNum(i) is 0, this loop runs no times.
                        For nn = 1 To GGNum(i)
                            Dim fPosition As Long
                            ' Record nn of entry i is 1-based record GGPoint(i) + nn - 1 among the
                            ' 160-byte records after byte 612. For example, GGPoint = 5 and nn = 3
                            ' give 612 + 6 * 160 + 1 = 1573.
                            fPosition = 612 + (GGPoint(i) + nn - 2) * 160 + 1
                            ' Every read shares fPosition, so the order of these lines is the
                            ' record layout; adding, dropping or reordering a read shifts every
                            ' field after it.
                            SIRCADdata.GGThai(i, nn).Fugo = NoSpc(FileGetString(FileNo, 32, fPosition, True))
                            SIRCADdata.GGThai(i, nn).STX = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).STY = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Sdx = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Sdy = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).ENX = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).ENY = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Edx = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Edy = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Level = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).LW = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).DW = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).RW = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).UW = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).YORIT = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).YORIS = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).LSUIHEI = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).RSUIHEI = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Kbr_L = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Kbr_D = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Kbr_R = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Kbr_U = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).LteiF = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).RteiF = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).GS_KEI = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).GS_U1 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GS_U2 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GS_U3 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GS_D1 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GS_D2 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GS_D3 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GE_KEI = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).GE_U1 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GE_U2 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GE_U3 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GE_D1 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GE_D2 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).GE_D3 = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).JOLF = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).JOLL = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).JORF = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).JORL = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).PST = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).PEN = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).SYORIT = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                            SIRCADdata.GGThai(i, nn).SYORIS = Val(FileGetInteger(FileNo, fPosition))
                            ' This read still moves fPosition past these four bytes, even though
                            ' Space is assigned again from the record's last field.
                            SIRCADdata.GGThai(i, nn).Space = NoSpc(FileGetString(FileNo, 4, fPosition, True))
                            SIRCADdata.GGThai(i, nn).SOFSETF = NoSpc(FileGetChar(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).SOFSETZ = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).EOFSETF = NoSpc(FileGetChar(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).EOFSETZ = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).ATTXY = NoSpc(FileGetChar(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).ATTNO = Val(FileGetInteger(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).SCUTOFF = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).ECUTOFF = Val(FileGetSingle(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).SOutIn = NoSpc(FileGetChar(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).EOutIn = NoSpc(FileGetChar(FileNo, fPosition))
                            SIRCADdata.GGThai(i, nn).Space = NoSpc(FileGetString(FileNo, 9, fPosition, True))

                            ' Any PST other than the default end flag is changed to the
                            ' replacement flag, so only those two values remain after loading.
                            If SIRCADdata.GGThai(i, nn).PST = EncodedStringTable.DecodeEndFlagDefault() Then
                            Else
                                SIRCADdata.GGThai(i, nn).PST = EncodedStringTable.DecodeEndFlagReplacement()   '2013.04.04
                            End If
                            ' The same change is applied to PEN.
                            If SIRCADdata.GGThai(i, nn).PEN = EncodedStringTable.DecodeEndFlagDefault() Then
                            Else
                                SIRCADdata.GGThai(i, nn).PEN = EncodedStringTable.DecodeEndFlagReplacement()   '2013.04.04
                            End If
                        Next nn
                    Next i

                End If
                ' Reached only if no read threw; otherwise the Catch leaves the result False.
                Access3GGThai = True
            Catch
                HaiError = True
            Finally
                ' Closes the file on both success and failure; the FileNo guard skips the close
                ' when no file was opened.
                If FileNo > 0 Then
                    FileClose(FileNo)
                End If
            End Try '20080926
            ' Runs whether or not reading succeeded, and pairs with the ReadIn call on the same
            ' key.
            DataIO.ReadOut(EncodedStringTable.DecodeAt18254Len16())
        End If
    End Function

    ''' <summary>
    ''' Unlike Access3GGThai, this method has no exception handling, so a read error reaches the
    ''' caller. It returns False only when the name is empty, and True otherwise, even when the file
    ''' does not exist.
    ''' </summary>
    Public Shared Function Access3KOBAThai() As Boolean
        Access3KOBAThai = False
        ' One scratch structure is reused for every header entry; only KOBAnum and GGPoint keep
        ' the values.
        Dim KOBAhaiInfo As ScadHAIStructure.KORECxHAITI
        Dim GGPoint() As Long
        ' The second dimension starts at 100 and grows in steps of 100.
        Dim NsMax As Integer = 100
        ReDim SIRCADdata.KOBAhai(0, 0)
        ReDim SIRCADdata.KOBAnum(0)
        ReDim GGPoint(0)
        Dim InFileName As String
        InFileName = DataIO.ReadIn(EncodedStringTable.DecodeAt17148Len18())
        ' Returning here skips ReadOut, so ReadOut is only called after a non-empty name.
        If InFileName = "" Then Exit Function
        If Dir(InFileName) <> "" Then
            ReDim SIRCADdata.KOBAhai(SIRCADdata.Nspz + 1, NsMax)
            ReDim SIRCADdata.KOBAnum(SIRCADdata.Nspz + 1)
            ReDim GGPoint(SIRCADdata.Nspz + 1)
            Dim FileNo As Integer
            FileNo = FreeFile()
            FileOpen(FileNo, InFileName, OpenMode.Binary)
            Dim Nsh As Integer = 0
            For i = 0 To SIRCADdata.Nspz + 1
                Dim fPosition As Long
                ' Uses the same 6-byte header entries as Access3GGThai.
                fPosition = i * 6 + 1
                KOBAhaiInfo.RecNum = Val(FileGetInteger(FileNo, fPosition))
                KOBAhaiInfo.HeadRec = Val(FileGetLong(FileNo, fPosition))
                SIRCADdata.KOBAnum(i) = KOBAhaiInfo.RecNum
                GGPoint(i) = KOBAhaiInfo.HeadRec
                ' Nsh ends as the largest raw count, again taken before any 8224 entry is zeroed.
                If Nsh < SIRCADdata.KOBAnum(i) Then Nsh = SIRCADdata.KOBAnum(i)
            Next i
            NsMax = 100
            ' Rounds NsMax up to the first multiple of 100 that is at least Nsh. Nsh = 250 gives
            ' 300, while Nsh = 100 or Nsh = 0 leave it at 100.
            Do Until Nsh <= NsMax
                NsMax = NsMax + 100
            Loop
            Dim j As Integer = SIRCADdata.Nspz + 1
            ' Re-dimensioned only when the 100-wide array is too small; that array holds nothing
            ' yet, so nothing is lost without Preserve.
            If NsMax > 100 Then ReDim SIRCADdata.KOBAhai(j, NsMax)
            For i = 0 To SIRCADdata.Nspz + 1
                ' Same 8224 handling as Access3GGThai: the count is zeroed and the header entry is
                ' rewritten as a 2-byte 0 followed by the unchanged 4-byte head record.
                If SIRCADdata.KOBAnum(i) = 8224 Then
                    SIRCADdata.KOBAnum(i) = 0
                    KOBAhaiInfo.RecNum = SIRCADdata.KOBAnum(i)
                    KOBAhaiInfo.HeadRec = GGPoint(i)
                    Dim ftPosition As Long
                    ftPosition = i * 6 + 1
                    Dim tempsht As Short
                    tempsht = KOBAhaiInfo.RecNum
                    FilePut(FileNo, tempsht, ftPosition)

                    ftPosition = ftPosition + 2
                    Dim tempin As Integer
                    tempin = KOBAhaiInfo.HeadRec
                    FilePut(FileNo, tempin, ftPosition)
                    ftPosition = ftPosition + 4
                End If
                For nn = 1 To SIRCADdata.KOBAnum(i)
                    Dim fPosition As Long
                    ' Records here are 128 bytes in the same data area; GGPoint = 1 and nn = 1
                    ' give 613, the first byte after 612.
                    fPosition = 612 + (GGPoint(i) + nn - 2) * 128 + 1
                    ' Field order again defines the layout, with the 19-character Space read at
                    ' the end filling the record out to its 128 bytes.
                    SIRCADdata.KOBAhai(i, nn).FUGO = NoSpc(FileGetString(FileNo, 32, fPosition, True))
                    SIRCADdata.KOBAhai(i, nn).STX = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).STY = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).Sdx = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).Sdy = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).ENX = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).ENY = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).Edx = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).Edy = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).Level = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).LW = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).DW = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).RW = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).UW = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).LDS = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                    SIRCADdata.KOBAhai(i, nn).LDx = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).LDy = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).RDS = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                    SIRCADdata.KOBAhai(i, nn).RDx = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).RDy = Val(FileGetInteger(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).YORIT = NoSpc(FileGetString(FileNo, 1, fPosition, True))
                    SIRCADdata.KOBAhai(i, nn).YORIS = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).SIGL = NoSpc(FileGetChar(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).SIGR = NoSpc(FileGetChar(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).SOFSETF = NoSpc(FileGetChar(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).SOFSETX = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).SOFSETY = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).SOFSETZ = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).EOFSETF = NoSpc(FileGetChar(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).EOFSETX = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).EOFSETY = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).EOFSETZ = Val(FileGetSingle(FileNo, fPosition))
                    SIRCADdata.KOBAhai(i, nn).Space = NoSpc(FileGetString(FileNo, 19, fPosition, True))
                Next nn
            Next i
            ' Closed only on the normal path, inside the same If that opened the file.
            FileClose(FileNo)
        End If
        ' Also set when Dir found no file; in that case KOBAhai and KOBAnum keep their
        ' single-element arrays.
        Access3KOBAThai = True
        ' Pairs with the ReadIn call on the same key, and is reached for any non-empty name.
        DataIO.ReadOut(EncodedStringTable.DecodeAt17148Len18())
    End Function

End Class
