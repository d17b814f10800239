' Reads two binary collection files into shared arrays and writes five project settings into a
' third binary file. Each routine gets its path from ReadIn with a collection constant and calls
' ReadOut with the same constant on the way out, except that the read functions return False
' straight away on an empty path. The readers reset their array to a single unused slot, read a
' record count, then fill slots 1 to count field by field at the position held in seekp, so the
' read order must match the file layout exactly. They return True only when every record was read
' without an exception.
Imports ALVINEX.ConstantEntity
Imports ALVINEX.ConstantEntity.EnumConst
Imports ALVINEX.Commons
Imports ALVINEX.SIRCADVariable
Imports ALVINEX.SIRCADdata
Imports ALVINEX.SIRCADStructure
Imports ALVINEX.SIRCADConstant
Imports ALVINEX.ScadTool
Imports ALVINEX.MaterialStructure
Imports ALVINEX.DataIO
Imports ALVINEX.MyboxLib

Partial Public Class SIRCADReadHAI

    Public Shared Function ReadMateFile_Steel() As Boolean
        Dim ret As Boolean
        Dim filename As String = ""
        Dim fn As Integer = 0
        Dim errf As Boolean = False
        Dim seekp As Long = 0

        Const xMM As Integer = 4
        Dim n As Integer

        ret = False

        ' Reset first so that a missing file or a failed read never leaves records from an earlier
        ' call; slot 0 stays unused.
        ReDim MaterialArray_Steel(0)

        filename = ReadIn(COLLECTION_MATERIAL_STEEL)

        If filename = "" Then Return False

        If Dir(filename) <> "" Then
            Try
                fn = FreeFile()
                FileOpen(fn, filename, OpenMode.Binary)
                ' Binary positions in VB FileOpen are 1-based, so the count is the first value in
                ' the file.
                seekp = 1
                MaterialArrayNum_Steel = FileGetLong(fn, seekp)
                ' ReDim(N) gives slots 0 to N, so with a count of 3 the records land in slots 1 to
                ' 3.
                ReDim MaterialArray_Steel(MaterialArrayNum_Steel)
                For cnt As Long = 1 To MaterialArrayNum_Steel
                    MaterialArray_Steel(cnt).PolyRec = FileGetLong(fn, seekp)
                    ' MM gets slots 0 to 4, of which 1 to 4 are filled, each through NoSpc.
                    ReDim MaterialArray_Steel(cnt).MM(xMM)
                    For n = 1 To xMM
                        MaterialArray_Steel(cnt).MM(n) = NoSpc(FileGetString(fn, 1, seekp, True))
                    Next
                Next
                ret = True
            Catch ex As Exception
                ' ret stays False, so the caller sees failure while the array keeps whatever
                ' records were read before the exception.
                errf = True
            Finally
                If fn > 0 Then FileClose(fn)
            End Try
        End If

        ReadOut(COLLECTION_MATERIAL_STEEL)

        Return ret
    End Function

    Public Shared Function ReadPolygonArrayNew() As Boolean
        Dim ret = False
        Dim filename As String = ""
        Dim fn As Integer = 0
        Dim errf As Boolean = False
        Dim seekp As Long = 0
        Dim cnt As Long = 0
        Dim sidx As Integer = 0, pntidx As Integer = 0

        ReDim PolygonArrayNew(0)

        filename = ReadIn(COLLECTION_POLY)

        If filename = "" Then Return False

        If Dir(filename) <> "" Then
            Try
                fn = FreeFile()
                FileOpen(fn, filename, OpenMode.Binary)
                ' The count sits after the first 32 bytes, which are skipped without being read.
                seekp = 33
                Polygon3DArrayNewNum = FileGetLong(fn, seekp)

                ReDim PolygonArrayNew(Polygon3DArrayNewNum)

                For cnt = 1 To Polygon3DArrayNewNum
                    'ポリゴン情報
                    PolygonArrayNew(cnt).LineID = FileGetInteger(fn, seekp)
                    PolygonArrayNew(cnt).SolidNum = FileGetInteger(fn, seekp)
                    PolygonArrayNew(cnt).SakuzuFlag = FileGetLong(fn, seekp)

                    PolygonArrayNew(cnt).HaiFile = NoSpc(FileGetString(fn, 10, seekp, False))
                    PolygonArrayNew(cnt).HaiRec = FileGetLong(fn, seekp)

                    PolygonArrayNew(cnt).Det3DRec = FileGetLong(fn, seekp)

                    PolygonArrayNew(cnt).StaFile = NoSpc(FileGetString(fn, 10, seekp, False))
                    PolygonArrayNew(cnt).StaRec = FileGetLong(fn, seekp)

                    PolygonArrayNew(cnt).Buzai1 = FileGetDouble(fn, seekp)                   '部材の性質（CLTの厚み） 0:90向き 1:0(180)向き

                    PolygonArrayNew(cnt).FgoID = FileGetInteger(fn, seekp)                   '方向識別 0:表面  1:左 2:上 3:右 4:下 5:裏面
                    PolygonArrayNew(cnt).FgoName = NoSpc(FileGetString(fn, 20, seekp, False))    '方向識別 文字列名（当面 裏面 左面右面, 上面 下面）
                    PolygonArrayNew(cnt).Buzai2 = FileGetDouble(fn, seekp)                   '部材の回転角度  Rotation_Angle  CADの線の方向(開始点 終端点)が0度基準となる

                    PolygonArrayNew(cnt).SinSx = FileGetDouble(fn, seekp)
                    PolygonArrayNew(cnt).SinSy = FileGetDouble(fn, seekp)
                    PolygonArrayNew(cnt).SinSz = FileGetDouble(fn, seekp)
                    PolygonArrayNew(cnt).SinEx = FileGetDouble(fn, seekp)
                    PolygonArrayNew(cnt).SinEy = FileGetDouble(fn, seekp)
                    PolygonArrayNew(cnt).SinEz = FileGetDouble(fn, seekp)

                    ' Sized SolidNum, and the loop below runs from 0 to SolidNum, so SolidNum 2
                    ' reads three solid records, while SolidNum 0 reads none and leaves one empty
                    ' slot.
                    ReDim PolygonArrayNew(cnt).SolidN(PolygonArrayNew(cnt).SolidNum)

                    If PolygonArrayNew(cnt).SolidNum > 0 Then
                        For sidx = 0 To PolygonArrayNew(cnt).SolidNum
                            PolygonArrayNew(cnt).SolidN(sidx).PointNum = FileGetInteger(fn, seekp)
                            PolygonArrayNew(cnt).SolidN(sidx).PointFlag = FileGetDouble(fn, seekp)
                            PolygonArrayNew(cnt).SolidN(sidx).PointNot = FileGetInteger(fn, seekp)

                            Dim numVorNum As Long = PolygonArrayNew(cnt).SolidN(sidx).PointNum
                            ' A PointNum of -1 is read as 4, giving five points in slots 0 to 4;
                            ' any positive n likewise reads n+1 points, and 0 reads none.
                            If (numVorNum = -1) Then
                                numVorNum = 4
                            End If

                            ReDim PolygonArrayNew(cnt).SolidN(sidx).XYZ(numVorNum)

                            If (numVorNum > 0) Then
                                For pntidx = 0 To numVorNum
                                    PolygonArrayNew(cnt).SolidN(sidx).XYZ(pntidx).X = FileGetDouble(fn, seekp)
                                    PolygonArrayNew(cnt).SolidN(sidx).XYZ(pntidx).Y = FileGetDouble(fn, seekp)
                                    PolygonArrayNew(cnt).SolidN(sidx).XYZ(pntidx).z = FileGetDouble(fn, seekp)
                                Next
                            End If
                        Next
                    End If

                    ' The five cover values follow the solids of each record in the order U, D, L,
                    ' R, M.
                    PolygonArrayNew(cnt).kabU = FileGetLong(fn, seekp)
                    PolygonArrayNew(cnt).kabD = FileGetLong(fn, seekp)
                    PolygonArrayNew(cnt).kabL = FileGetLong(fn, seekp)
                    PolygonArrayNew(cnt).kabR = FileGetLong(fn, seekp)
                    PolygonArrayNew(cnt).kabM = FileGetLong(fn, seekp)
                Next

                ret = True

            Catch ex As Exception
                errf = True
            Finally
                If fn > 0 Then FileClose(fn)
            End Try
        End If

        ReadOut(COLLECTION_POLY)

        Return ret
    End Function

    ''' <summary>
    ''' Stores five Integer settings in the SIRCAD siguti file, so any reader has to take them in
    ''' the same order.
    ''' </summary>
    Public Shared Function WriteSigutiInfo() As Boolean

        Dim RebarUnitMM As Integer
        Dim TakasaUnitMM As Integer
        Dim BuildHeight As Integer
        Dim ConcreteKatashu As Integer
        Dim ConcreteUnit As Integer


        Dim RebarFileUnitKey As String
        Dim TakasaFileUnitKey As String
        Dim HeightKey As String
        Dim KatashuKey As String
        Dim UnitKey As String
        Dim UnitVolKey As String

        ' This is a two-step lookup: these calls return the key names used by the second group of
        ' calls below. GetSetting returns a string, and the key names are kept as strings.
        RebarFileUnitKey = GetSetting(YearFolderName, COLLECTION_GROUP, NAME_KEY_REBARFILE_UNIT_MM, SECTION_APPPATH)
        TakasaFileUnitKey = GetSetting(YearFolderName, COLLECTION_GROUP, NAME_KEY_TAKASAFILE_UNIT_MM, SECTION_APPPATH)
        KatashuKey = GetSetting(YearFolderName, COLLECTION_GROUP, NAME_KEY_BUILD_KATASHU, SECTION_APPPATH)
        HeightKey = GetSetting(YearFolderName, COLLECTION_GROUP, NAME_KEY_BUILD_HEIGHT, SECTION_APPPATH)
        UnitKey = GetSetting(YearFolderName, COLLECTION_GROUP, NAME_KEY_CONC_UNIT, SECTION_APPPATH)
        UnitVolKey = GetSetting(YearFolderName, COLLECTION_GROUP, NAME_KEY_CONC_VOL_UNIT, SECTION_APPPATH)

        ' Each String result is converted implicitly to Integer; a non-numeric value throws, and
        ' nothing here catches it.
        RebarUnitMM = GetSetting(YearFolderName, COLLECTION_GROUP, RebarFileUnitKey, SECTION_APPPATH)
        TakasaUnitMM = GetSetting(YearFolderName, COLLECTION_GROUP, TakasaFileUnitKey, SECTION_APPPATH)
        BuildHeight = GetSetting(YearFolderName, COLLECTION_GROUP, HeightKey, SECTION_APPPATH)
        ' Only these two fall back to their own defaults when the key is absent; the three above
        ' fall back to SECTION_APPPATH.
        ConcreteKatashu = GetSetting(YearFolderName, COLLECTION_GROUP, KatashuKey, SETTING_DEFAULT_BUIL_KAYASHU)
        ConcreteUnit = GetSetting(YearFolderName, COLLECTION_GROUP, UnitKey, SETTING_DEFAULT_CONC_UNIT)


        '---------------------------------------------------------
        '   データファイルへの出力
        '---------------------------------------------------------
        Dim DataFile As String = ""
        Dim wfn As Integer = 0

        DataFile = ReadIn(COLLECTION_SIRCAD_SIGUTI)
        ' Deleting the old file first matters because FilePut in Binary mode overwrites from the
        ' start without truncating, so longer old content would otherwise remain after the new
        ' values.
        If Dir(DataFile) <> "" Then Kill(DataFile)
        wfn = FreeFile()
        FileOpen(wfn, DataFile, OpenMode.Binary)

        ' Each Integer is written as 4 bytes back to back, giving 20 bytes in this order, which
        ' differs from the order the settings were read above.
        FilePut(wfn, TakasaUnitMM)
        FilePut(wfn, BuildHeight)
        FilePut(wfn, RebarUnitMM)
        FilePut(wfn, ConcreteKatashu)
        FilePut(wfn, ConcreteUnit)

        FileClose(wfn)

        ReadOut(COLLECTION_SIRCAD_SIGUTI)
        ' Always True here; failures surface as exceptions rather than as a False result.
        Return True
        '----------------------------------------------------------
    End Function


End Class
