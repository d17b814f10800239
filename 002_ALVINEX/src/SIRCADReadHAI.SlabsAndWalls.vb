' Loads fixed-layout binary records into the shared SIRCADdata arrays: Access3SLABThai fills
' SLABnum and SLABhai per level from the SLAB file, and Access3WWhai fills WWhai and, when its
' companion file exists, WWfks, indexed by J, I, k and a 0/1 selector, from the 壁 and 壁継手 files.
' The paths come from DataIO.ReadIn, and DataIO.ReadOut is called for the same entries once
' reading ends. Each file is opened with FileOpen in Binary mode, and fields are read one after
' another through ScadTool helpers starting from a computed 1-based byte position. Both loaders
' depend on SIRCADdata.Nspx, Nspy and Nspz already holding the grid sizes, because every array
' bound and loop range is taken from them. Both reset their arrays first, so an empty path or a
' missing file leaves them empty instead of holding an earlier load.
Option Strict Off
Option Explicit On

Imports ClientDll.DATAIO
Partial Public Class SIRCADReadHAI


    ''' <summary>
    ''' Returns False only when DataIO.ReadIn gives an empty path. A missing file still returns True
    ''' with empty arrays. An exception while reading propagates to the caller after the file is
    ''' closed and ReadOut runs, because there is no Catch. On success SLABnum(K) holds the slab
    ''' count of level K and SLABhai(K, 1 to count) holds its records.
    ''' </summary>
    Public Shared Function Access3SLABThai() As Boolean
        Dim ws As String
        Dim rec As ScadHAIStructure.KORECxHAITI

        Dim I As Integer
        Dim J As Integer
        Dim Rec1 As Long
        Dim Rec2 As Long
        Dim Mx As Integer
        Dim mDB As Integer
        Dim mflg As Integer

        ' HeadRec(K) keeps the 1-based record number of the first slab of level K, read from the
        ' header and used to locate that level's slab records.
        Dim HeadRec() As Long

        ws = ""
        rec = New ScadHAIStructure.KORECxHAITI
        Access3SLABThai = False

        ' Mx starts at 1 only for the provisional sizing below. It is reset to 0 before the header
        ' scan, so it ends as the largest count.
        Mx = 1

        ' Shrinking to single-element arrays first means an empty path or a missing file leaves no
        ' data from an earlier call.
        ReDim SIRCADdata.SLABhai(0, 0)
        ReDim SIRCADdata.SLABnum(0)
        ReDim HeadRec(0)

        ' An empty path means there is no slab data: the method returns False and neither opens a
        ' file nor calls ReadOut.
        ws = DataIO.ReadIn(Ctx.Text.DBフォルダ.SLAB)
        If ws <> "" Then
          Try
            ' Dir returns an empty string when nothing matches the path, so a missing file skips
            ' all reading.
            If Dir(ws) <> "" Then

                ' Provisional size with one slab per level; the second dimension is replaced once
                ' the header scan has found the largest count.
                ReDim SIRCADdata.SLABhai(SIRCADdata.Nspz + 1, Mx)
                ReDim SIRCADdata.SLABnum(SIRCADdata.Nspz + 1)
                ReDim HeadRec(SIRCADdata.Nspz + 1)

                mDB = FreeFile()
                FileOpen(mDB, ws, OpenMode.Binary)
              Try
                Mx = 0
                For I = 0 To SIRCADdata.Nspz + 1
                    Rec1 = I * 6L + 1
                    rec.RecNum = Val(ScadTool.FileGetInteger(mDB, Rec1))
                    rec.HeadRec = Val(ScadTool.FileGetLong(mDB, Rec1))
                    SIRCADdata.SLABnum(I) = rec.RecNum
                    HeadRec(I) = rec.HeadRec
                    ' Mx tracks the largest count over all levels; with counts 3, 0 and 5 it ends
                    ' at 5.
                    If Mx < SIRCADdata.SLABnum(I) Then Mx = SIRCADdata.SLABnum(I)
                Next

                J = 0
                J = SIRCADdata.Nspz + 1
                ' Every level shares the second dimension Mx. With Mx = 5, a level of 3 slabs
                ' leaves slots 4 and 5 at their defaults. Index 0 is never filled because slabs
                ' are numbered from 1.
                ReDim SIRCADdata.SLABhai(J, Mx)

                For K As Integer = 0 To SIRCADdata.Nspz + 1
                    ' A stored count of 8224 is treated as no slabs. It becomes 0 in memory, and
                    ' the header entry is rewritten with count 0 and the unchanged first record
                    ' number, so loading can change the file.
                    If SIRCADdata.SLABnum(K) = 8224 Then
                        SIRCADdata.SLABnum(K) = 0
                        rec.RecNum = SIRCADdata.SLABnum(K)
                        rec.HeadRec = HeadRec(K)
                        Rec1 = K * 6L + 1
                        ' FilePut writes a Short as 2 bytes and an Integer as 4, matching the
                        ' entry layout, so the rewrite stays inside the 6-byte entry.
                        FilePut(mDB, CShort(rec.RecNum), Rec1)
                        Rec1 = Rec1 + 2
                        FilePut(mDB, CInt(rec.HeadRec), Rec1)
                        Rec1 = Rec1 + 4
                    End If
                    ' Runs zero times when the count is 0, including a count just reset from 8224.
                    For I = 1 To SIRCADdata.SLABnum(K)
                        Rec2 = 612 + (HeadRec(K) + I - 2) * 192 + 1
                        SIRCADdata.SLABhai(K, I).Initialize()
                        ' Fields are read in sequence from Rec2, so their order and widths must
                        ' match the file layout. Adding or widening a field here shifts every
                        ' later field and must be kept consistent with the 192-byte stride.
                        SIRCADdata.SLABhai(K, I).FUGO = MyboxLib.NoSpc(ScadTool.FileGetString(mDB, 32, Rec2, True))
                        SIRCADdata.SLABhai(K, I).Corner = Val(ScadTool.FileGetInteger(mDB, Rec2))
                        ' Eight points are read in order, each as two integers Tx, Ty and then two
                        ' singles DX, DY, filling Point(1) to Point(8).
                        For J = 1 To 8
                            SIRCADdata.SLABhai(K, I).Point(J).Tx = Val(ScadTool.FileGetInteger(mDB, Rec2))
                            SIRCADdata.SLABhai(K, I).Point(J).Ty = Val(ScadTool.FileGetInteger(mDB, Rec2))
                            SIRCADdata.SLABhai(K, I).Point(J).DX = Val(ScadTool.FileGetSingle(mDB, Rec2))
                            SIRCADdata.SLABhai(K, I).Point(J).DY = Val(ScadTool.FileGetSingle(mDB, Rec2))
                        Next
                        SIRCADdata.SLABhai(K, I).Osae = MyboxLib.NoSpc(ScadTool.FileGetString(mDB, 1, Rec2, True))
                        SIRCADdata.SLABhai(K, I).Level = Val(ScadTool.FileGetInteger(mDB, Rec2))
                        SIRCADdata.SLABhai(K, I).UW = Val(ScadTool.FileGetInteger(mDB, Rec2))
                        SIRCADdata.SLABhai(K, I).DW = Val(ScadTool.FileGetInteger(mDB, Rec2))
                        SIRCADdata.SLABhai(K, I).ShuFlag = Val(ScadTool.FileGetInteger(mDB, Rec2))
                        SIRCADdata.SLABhai(K, I).OfsFlag = MyboxLib.NoSpc(ScadTool.FileGetChar(mDB, Rec2))
                        ' ReDim gives OffsetZ indexes 0 to 8; only 1 to 8 are read, so index 0
                        ' stays 0.
                        ReDim SIRCADdata.SLABhai(K, I).OffsetZ(8)
                        For J = 1 To 8
                            SIRCADdata.SLABhai(K, I).OffsetZ(J) = Val(ScadTool.FileGetSingle(mDB, Rec2))
                        Next
                        SIRCADdata.SLABhai(K, I).Space = MyboxLib.NoSpc(ScadTool.FileGetString(mDB, 20, Rec2, True))
                    Next
                Next

              Finally
                ' Closed in Finally, so an exception during the read does not leave the handle
                ' open.
                FileClose(mDB)
              End Try
            End If

            ' Also reached when the file does not exist, so True does not mean any slab was
            ' loaded.
            Access3SLABThai = True
          Finally
            ' Runs for every non-empty path, whether reading succeeded, the file was missing or an
            ' exception is on its way out.
            DataIO.ReadOut(Ctx.Text.DBフォルダ.SLAB)
          End Try
        End If


        Return Access3SLABThai
    End Function

    ''' <summary>
    ''' Returns False when the 壁 path is empty or when any exception occurs while reading; the Catch
    ''' swallows the exception, so the caller sees only False. Returns True with empty arrays when
    ''' the 壁 file does not exist. The 壁継手 file is optional: without it, WWfks is sized but left at
    ''' defaults.
    ''' </summary>
    Public Shared Function Access3WWhai() As Boolean
        ' Stride of 壁 records: record n starts at byte (n - 1) * WW_LEN + 1.
        Const WW_LEN = 192
        ' Stride of 壁継手 records, each holding LW, RW and a 4-character Space.
        Const WWK_LEN = 8

        Dim ws As String
        Dim rec As ScadHAIStructure.WWxHAITI

        Dim I As Integer, J As Integer, k As Integer
        ' A handle of 0 marks a file that was not opened, because FreeFile returns numbers from 1;
        ' the reading and closing code tests for > 0.
        Dim mDBW As Integer, mDBFKS As Integer '5.0C COR INS
        Dim Rec2fks As Long '5.0C COR INS
        Dim rec2k As Long
        Dim ii As Integer

        '5.0C COR INS Start
        Dim wws As String
        '5.0C COR INS End


        Access3WWhai = False
        ws = ""
        wws = ""        '5.0C COR INS

        '=========================[V6.0.0]=================================
        Dim outputErrorLog As Boolean = False

        ' Reset first, so an empty path or a missing 壁 file leaves empty arrays rather than an
        ' earlier load.
        ReDim SIRCADdata.WWhai(0, 0, 0, 0)
        ReDim SIRCADdata.WWfks(0, 0, 0, 0)
        '==================================================================

        ws = DataIO.ReadIn(Ctx.Text.DBフォルダ.壁)
        wws = DataIO.ReadIn(Ctx.Text.DBフォルダ.壁継手)

        ' An empty 壁 path ends the method with the result still False, before any file is opened.
        If ws = "" Then
            Exit Function
        End If

        Try

            ' Each file is opened only if Dir finds it; otherwise its handle stays 0 and it is
            ' neither read nor closed.
            If Dir(ws) <> "" Then
                mDBW = FreeFile()
                FileOpen(mDBW, ws, OpenMode.Binary)
            End If
            '5.0C COR INS Start
            If Dir(wws) <> "" Then
                mDBFKS = FreeFile()
                FileOpen(mDBFKS, wws, OpenMode.Binary)
            End If
            '5.0C COR INS End

            If mDBW > 0 Then
                ' The last dimension selects one of two record sets, filled by the passes below
                ' with ii = 0 and ii = 1. WWfks gets the same shape so both arrays share indexes.
                ReDim SIRCADdata.WWhai(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)

                '5.0C COR INS Start
                ReDim SIRCADdata.WWfks(SIRCADdata.Nspx + 1, SIRCADdata.Nspy + 1, SIRCADdata.Nspz + 1, 1)
                '5.0C COR INS End

                For k = 0 To SIRCADdata.Nspz + 1
                    ii = 0
                    For I = 1 To SIRCADdata.Nspy + 1   '##012
                        For J = 0 To SIRCADdata.Nspx + 1
                            ' ScadTool.GhiRec maps the four indexes to a 1-based record number;
                            ' record 3 starts at byte (3 - 1) * 192 + 1 = 385. The same number is
                            ' used for the 壁継手 file, so both files must hold their records in the
                            ' same order.
                            rec2k = (ScadTool.GhiRec(J, I, k, ii) - 1) * WW_LEN + 1
                            ' Fields are read in sequence from rec2k. Their order and widths must
                            ' match the file layout exactly and must stay identical to the second
                            ' pass.
                            SIRCADdata.WWhai(J, I, k, ii).WFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 32, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).KFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 32, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).YORIS = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).DMY1 = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).STX = Val(ScadTool.FileGetInteger(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).STY = Val(ScadTool.FileGetInteger(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).DMY2 = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).ENX = Val(ScadTool.FileGetInteger(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).ENY = Val(ScadTool.FileGetInteger(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).DELNG = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).PartFlag = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).LSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).LSODEDE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).RSODEDE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).KOSIITI = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).KOSIDE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).TAREITI = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).TAREDE = Val(ScadTool.FileGetSingle(mDBW, rec2k))

                            '**--**
                            SIRCADdata.WWhai(J, I, k, ii).KOSIHF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).KOSIHS = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).KOSIHE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).TAREHF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).TAREHS = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).TAREHE = Val(ScadTool.FileGetSingle(mDBW, rec2k))  '5.0C NOTE
                            SIRCADdata.WWhai(J, I, k, ii).TKai = Val(ScadTool.FileGetInteger(mDBW, rec2k))   '5.0C NOTE
                            SIRCADdata.WWhai(J, I, k, ii).BKai = Val(ScadTool.FileGetInteger(mDBW, rec2k))   '5.0C NOTE
                            '**--**
                            SIRCADdata.WWhai(J, I, k, ii).LDOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LDOFSETX = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LDOFSETY = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LDOFSETZ = Val(ScadTool.FileGetSingle(mDBW, rec2k))

                            SIRCADdata.WWhai(J, I, k, ii).RDOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RDOFSETX = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RDOFSETY = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RDOFSETZ = Val(ScadTool.FileGetSingle(mDBW, rec2k))

                            SIRCADdata.WWhai(J, I, k, ii).LUOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LUOFSETX = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LUOFSETY = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LUOFSETZ = Val(ScadTool.FileGetSingle(mDBW, rec2k))

                            SIRCADdata.WWhai(J, I, k, ii).RUOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RUOFSETX = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RUOFSETY = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RUOFSETZ = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            '**--**

                            SIRCADdata.WWhai(J, I, k, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 14, rec2k, True))
                            '5.0C COR INS Start
                            If mDBFKS > 0 Then
                                ' For record 3 the 壁継手 record starts at (3 - 1) * 8 + 1 = 17. It
                                ' is read only when that file was opened; otherwise WWfks keeps
                                ' its defaults.
                                Rec2fks = (ScadTool.GhiRec(J, I, k, ii) - 1) * WWK_LEN + 1
                                SIRCADdata.WWfks(J, I, k, ii).LW = Val(ScadTool.FileGetInteger(mDBFKS, Rec2fks))
                                SIRCADdata.WWfks(J, I, k, ii).RW = Val(ScadTool.FileGetInteger(mDBFKS, Rec2fks))
                                SIRCADdata.WWfks(J, I, k, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(mDBFKS, 4, Rec2fks, True))
                            End If
                            '5.0C COR INS End
                        Next
                    Next
                    ii = 1
                    For J = 1 To SIRCADdata.Nspx + 1   '##012
                        For I = 0 To SIRCADdata.Nspy + 1   '##012
                            ' Same record lookup as the first pass, with ii = 1 passed to GhiRec.
                            rec2k = (ScadTool.GhiRec(J, I, k, ii) - 1) * WW_LEN + 1  '##012 ##013
                            SIRCADdata.WWhai(J, I, k, ii).WFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 32, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).KFUGO = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 32, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).YORIT = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).YORIS = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).DMY1 = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).STX = Val(ScadTool.FileGetInteger(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).STY = Val(ScadTool.FileGetInteger(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).DMY2 = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).ENX = Val(ScadTool.FileGetInteger(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).ENY = Val(ScadTool.FileGetInteger(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).DELNG = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).PartFlag = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).LSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).LSODEDE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RSODEITI = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).RSODEDE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).KOSIITI = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).KOSIDE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).TAREITI = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 1, rec2k, True))
                            SIRCADdata.WWhai(J, I, k, ii).TAREDE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            '**--**
                            SIRCADdata.WWhai(J, I, k, ii).KOSIHF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).KOSIHS = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).KOSIHE = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).TAREHF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).TAREHS = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).TAREHE = Val(ScadTool.FileGetSingle(mDBW, rec2k))  '5.0C NOTE
                            SIRCADdata.WWhai(J, I, k, ii).TKai = Val(ScadTool.FileGetInteger(mDBW, rec2k))   '5.0C NOTE
                            SIRCADdata.WWhai(J, I, k, ii).BKai = Val(ScadTool.FileGetInteger(mDBW, rec2k))   '5.0C NOTE
                            '**--**
                            SIRCADdata.WWhai(J, I, k, ii).LDOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LDOFSETX = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LDOFSETY = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LDOFSETZ = Val(ScadTool.FileGetSingle(mDBW, rec2k))

                            SIRCADdata.WWhai(J, I, k, ii).RDOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RDOFSETX = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RDOFSETY = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RDOFSETZ = Val(ScadTool.FileGetSingle(mDBW, rec2k))

                            SIRCADdata.WWhai(J, I, k, ii).LUOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LUOFSETX = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LUOFSETY = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).LUOFSETZ = Val(ScadTool.FileGetSingle(mDBW, rec2k))

                            SIRCADdata.WWhai(J, I, k, ii).RUOFSETF = MyboxLib.NoSpc(ScadTool.FileGetChar(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RUOFSETX = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RUOFSETY = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            SIRCADdata.WWhai(J, I, k, ii).RUOFSETZ = Val(ScadTool.FileGetSingle(mDBW, rec2k))
                            '**--**

                            SIRCADdata.WWhai(J, I, k, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(mDBW, 14, rec2k, True))
                            '5.0C COR INS Start
                            If mDBFKS > 0 Then
                                Rec2fks = (ScadTool.GhiRec(J, I, k, ii) - 1) * WWK_LEN + 1
                                SIRCADdata.WWfks(J, I, k, ii).LW = Val(ScadTool.FileGetInteger(mDBFKS, Rec2fks))
                                SIRCADdata.WWfks(J, I, k, ii).RW = Val(ScadTool.FileGetInteger(mDBFKS, Rec2fks))
                                SIRCADdata.WWfks(J, I, k, ii).Space = MyboxLib.NoSpc(ScadTool.FileGetString(mDBFKS, 4, Rec2fks, True))
                            End If
                            '5.0C COR INS End
                        Next
                    Next
                Next
            End If
            ' Set only after both passes finish for every level, or straight away when the 壁 file
            ' is missing and nothing was read.
            Access3WWhai = True
        Catch
            ' Any exception ends up here and the method returns False; WWhai and WWfks may already
            ' be partly filled at that point.
            outputErrorLog = True
        Finally
            ' Each handle is closed only when its file was opened, and this runs on success and
            ' after a caught exception alike.
            If mDBW > 0 Then FileClose(mDBW) '5.0
            If mDBFKS > 0 Then FileClose(mDBFKS) '5.0C COR INS
        End Try


        ' ReadOut for both entries runs after the Try, whether reading succeeded or failed, as
        ' long as the 壁 path was not empty.
        DataIO.ReadOut(Ctx.Text.DBフォルダ.壁)
        DataIO.ReadOut(Ctx.Text.DBフォルダ.壁継手)

    End Function

End Class
