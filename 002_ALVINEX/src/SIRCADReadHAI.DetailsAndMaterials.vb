' Loads the job's structural detail files and material tables into the shared SIRCADdata arrays,
' and builds lists of concrete grades, rebar material records and rebar sizes from comma-separated
' text tables. The binary readers share one pattern: reset the target array, get a path from
' DataIO.ReadIn, read with ScadTool helpers that move a shared file position, close the file, then
' call DataIO.ReadOut. The text loaders read whole files with File.ReadAllLines in the
' ScadDataPath encoding and return an empty list when no file is found. ReadMateFile_Bar also
' writes into SIRCADdata.PolygonArrayNew, so that array must already hold an entry for each
' PolyRec it reads.
Imports App.Resources

Partial Public Class SIRCADReadHAI

    ''' <summary>
    ''' Maps a rebar number string to its display name through the CommonConst NUM/NAME pairs; the
    ''' first matching Case wins.
    ''' </summary>
    Public Shared Function GetRebarName(ByVal num As String) As String
        Dim Ret As String = ""
        Select Case num
            Case CommonConst.REBAR_CIR_NUM : Ret = CommonConst.REBAR_CIR_NAME
            Case CommonConst.REBAR_FLAT_NUM : Ret = CommonConst.REBAR_FLAT_NAME
            Case CommonConst.REBAR_DEF_NUM  : Ret = CommonConst.REBAR_DEF_NAME
            Case CommonConst.REBAR_D10_NUM  : Ret = CommonConst.REBAR_D10_NAME
            Case CommonConst.REBAR_D13_NUM  : Ret = CommonConst.REBAR_D13_NAME
            Case CommonConst.REBAR_D16_NUM  : Ret = CommonConst.REBAR_D16_NAME
            Case CommonConst.REBAR_D19_NUM  : Ret = CommonConst.REBAR_D19_NAME
            Case CommonConst.REBAR_D22_NUM  : Ret = CommonConst.REBAR_D22_NAME
            Case CommonConst.REBAR_D25_NUM  : Ret = CommonConst.REBAR_D25_NAME
            Case CommonConst.REBAR_D29_NUM  : Ret = CommonConst.REBAR_D29_NAME
            Case CommonConst.REBAR_D32_NUM  : Ret = CommonConst.REBAR_D32_NAME
            Case CommonConst.REBAR_D35_NUM  : Ret = CommonConst.REBAR_D35_NAME
            Case CommonConst.REBAR_D38_NUM  : Ret = CommonConst.REBAR_D38_NAME
            Case CommonConst.REBAR_D41_NUM  : Ret = CommonConst.REBAR_D41_NAME
            Case CommonConst.REBAR_D51_NUM  : Ret = CommonConst.REBAR_D51_NAME
        End Select
        ' Any number not listed above leaves Ret at the empty string.
        Return Ret
    End Function
    '========================================================================================
    '   機能説明  : 詳細入力ファイル(HDT)を読み込み、情報をSIRCADdata.Detail3DArrayNew_*に格納する
    '   備考      : Private Function ScadPolyDetail3DReadNew() As Boolean から変更
    '========================================================================================
    Public Shared Function ReadDetailArrayNew() As Boolean

        Dim FileName As String = ""
        Dim Fno As Integer = 0, Bln As Boolean = False
        Dim Rec As Long = 0
        Dim Lng As Integer = 0
        Dim PolyIndex As Integer = 0

        Dim IsExistDetailCol As Boolean = False
        Dim IsExistDetailGir As Boolean = False
        Dim IsExistDetailKis As Boolean = False
        Dim IsExistDetailKui As Boolean = False
        Dim IsExistDetailTiku As Boolean = False

        ' The result stays False unless at least one member detail file reads successfully and the
        ' Tiku settings also load.
        ReadDetailArrayNew = False

        ' The array is reset to a single element before each read, so a missing or failed file
        ' leaves no data from an earlier job.
        ReDim SIRCADdata.Detail3DArrayNew_Col(0)
        ' ReadIn supplies the path, and ReadOut is called for every non-empty name, even when the
        ' file is absent; an empty name skips both calls.
        FileName = DataIO.ReadIn(ScadDataPath.DetailCol)
        If FileName <> "" Then
            ' Dir returns an empty string when the file does not exist, so the read is skipped and
            ' the flag stays False.
            If Dir(FileName) <> "" Then
                Try
                    Fno = FreeFile()
                    FileOpen(Fno, FileName, OpenMode.Binary)
                    '下部で読込
                    IsExistDetailCol = DetailRead(Fno, SIRCADdata.Detail3DArrayNewNum_Col, SIRCADdata.Detail3DArrayNew_Col)
                Catch
                    ' Any read error is swallowed here; IsExistDetailCol keeps False, so this
                    ' member type counts as absent in the final check.
                    Bln = True
                Finally
                    ' The handle is closed whether DetailRead returns or throws.
                    If Fno > 0 Then FileClose(Fno)
                End Try
            End If
            DataIO.ReadOut(ScadDataPath.DetailCol)
        End If

        ReDim SIRCADdata.Detail3DArrayNew_Gir(0)
        FileName = DataIO.ReadIn(ScadDataPath.DetailGir)
        If FileName <> "" Then
            If Dir(FileName) <> "" Then
                Try
                    Fno = FreeFile()
                    FileOpen(Fno, FileName, OpenMode.Binary)
                    '下部で読込
                    IsExistDetailGir = DetailRead(Fno, SIRCADdata.Detail3DArrayNewNum_Gir, SIRCADdata.Detail3DArrayNew_Gir)
                Catch
                    Bln = True
                Finally
                    If Fno > 0 Then FileClose(Fno)
                End Try
            End If
            DataIO.ReadOut(ScadDataPath.DetailGir)
        End If

        ReDim SIRCADdata.Detail3DArrayNew_Kis(0)
        FileName = DataIO.ReadIn(ScadDataPath.DetailKis)
        If FileName <> "" Then
            If Dir(FileName) <> "" Then
                Try
                    Fno = FreeFile()
                    FileOpen(Fno, FileName, OpenMode.Binary)
                    '下部で読込
                    IsExistDetailKis = ReadKisoKuiDetails(Fno, SIRCADdata.Detail3DArrayNewNum_Kis, SIRCADdata.Detail3DArrayNew_Kis)
                Catch
                    Bln = True
                Finally
                    If Fno > 0 Then FileClose(Fno)
                End Try
            End If
            DataIO.ReadOut(ScadDataPath.DetailKis)
        End If

        ReDim SIRCADdata.Detail3DArrayNew_Kui(0)
        FileName = DataIO.ReadIn(ScadDataPath.DetailKui)
        If FileName <> "" Then
            If Dir(FileName) <> "" Then
                Try
                    Fno = FreeFile()
                    FileOpen(Fno, FileName, OpenMode.Binary)
                    '下部で読込
                    IsExistDetailKui = ReadKisoKuiDetailsCopy(Fno, SIRCADdata.Detail3DArrayNewNum_Kui, SIRCADdata.Detail3DArrayNew_Kui)
                Catch
                    Bln = True
                Finally
                    If Fno > 0 Then FileClose(Fno)
                End Try
            End If
            DataIO.ReadOut(ScadDataPath.DetailKui)
        End If

        ' The Tiku settings are loaded by path through LoadMageSettings, with no binary handle and
        ' no array reset. This call is not inside a Try, so an exception from it reaches the
        ' caller before ReadOut runs.
        FileName = DataIO.ReadIn(ScadDataPath.Deatil3DTiku)
        If FileName <> "" Then
            If Dir(FileName) <> "" Then
                IsExistDetailTiku = CBool(LoadMageSettings(FileName))
            End If
            DataIO.ReadOut(ScadDataPath.Deatil3DTiku)
        End If

        ' Example: if only the column file reads and the Tiku settings load, the result is True.
        ' If all four member files read but Tiku fails, the result is False.
        If (IsExistDetailCol = True) Or (IsExistDetailGir = True) Or (IsExistDetailKis = True) Or (IsExistDetailKui = True) Then
            If IsExistDetailTiku = True Then
                ReadDetailArrayNew = True
            End If
        End If

    End Function
    '========================================================================================
    '   機能説明  : 材料テーブル(Zsetu)を読み込み、データをSIRCADdata.MaterialArray_Concに格納する
    '             : 旧sintyku.dat
    '   備考      : 共通部から使用する為、Public関数として宣言
    '========================================================================================
    Public Shared Function ReadMateFile_Conc() As Boolean
        Dim FileName As String = ""
        Dim Fno As Integer = 0, Bln As Boolean = False
        Dim Rec As Long = 0
        ReadMateFile_Conc = False

        ' The array is reset first, so a missing file leaves only index 0.
        ReDim SIRCADdata.MaterialArray_Conc(0)

        FileName = DataIO.ReadIn(ScadDataPath.Material_Conc)
        If FileName <> "" Then
            If Dir(FileName) <> "" Then

                Try
                    Fno = FreeFile()
                    FileOpen(Fno, FileName, OpenMode.Binary)
                    ' Binary file positions start at 1. Each ScadTool read uses Pos, and the loop
                    ' relies on those helpers moving Pos past the value they read.
                    Dim Pos As Long = 1
                    SIRCADdata.MaterialArrayNum_Conc = ScadTool.FileGetLong(Fno, Pos)
                    ' The header count N sizes the array to 0..N, and records fill 1..N. Example:
                    ' a count of 3 gives indices 0 to 3, with index 0 unused.
                    ReDim SIRCADdata.MaterialArray_Conc(SIRCADdata.MaterialArrayNum_Conc)
                    ' Each record is a Long PolyRec, a 2-character type string passed through
                    ' NoSpc, and a Single FC. A count of 0 skips the loop and still returns True.
                    For Rec = 1 To SIRCADdata.MaterialArrayNum_Conc
                        SIRCADdata.MaterialArray_Conc(Rec).PolyRec = ScadTool.FileGetLong(Fno, Pos)
                        SIRCADdata.MaterialArray_Conc(Rec).ConcType = MyboxLib.NoSpc(ScadTool.FileGetString(Fno, 2, Pos, True))
                        SIRCADdata.MaterialArray_Conc(Rec).ConcFC = ScadTool.FileGetSingle(Fno, Pos)
                    Next
                    ' True is set only after every record is read. A failure partway leaves
                    ' earlier records in place and returns False.
                    ReadMateFile_Conc = True
                Catch ex As Exception
                    Bln = True
                Finally
                    If Fno > 0 Then FileClose(Fno)
                End Try
            End If
            DataIO.ReadOut(ScadDataPath.Material_Conc)
        End If
    End Function

    Friend Shared Function LoadConcTypes() As List(Of ConcreteGrade)
        Dim ConcInfoList As New List(Of ConcreteGrade)

        ' The path is built from the data path, the base table name and the job's extension. If no
        ' file is there, the list comes back empty.
        Dim FileName As String = BasicTool.DataPath() & ScadDataPath.Material_Conc_HAI_Base & BasicTool.JobExtension(BasicTool.JobName())
        If System.IO.File.Exists(FileName) Then
            Dim FileLines = System.IO.File.ReadAllLines(FileName, System.Text.Encoding.GetEncoding(ScadDataPath.Encoding))
            Dim Items = FileLines.Select(Function(d) d.ToString).ToList
            ' The loop starts at 1, so the first line is skipped. Columns are: floor or floor
            ' range, kind, concrete type, FC. A line with fewer than four fields raises an index
            ' error that is not caught here.
            For i = 1 To Items.Count - 1
                Dim b = Items(i).Split(",")
                Dim ConcInfo As New ConcreteGrade
                ConcInfo.ConcType = b(2).Trim

                ' A range field is split on "-" and ordered. Example: "5-2" gives f1 5 and f2 2,
                ' so FL1 is 2 and FL2 is 5.
                If b(0).Contains(ScadDataPath.Material_Conc_HAI_FLoorRange) = True Then
                    Dim arr = b(0).Split("-")
                    Dim f1 As Integer = 0
                    Dim f2 As Integer = 0
                    ' A part that fails to parse stays 0.
                    Integer.TryParse(arr(0), f1)
                    Integer.TryParse(arr(1), f2)
                    ConcInfo.FL1 = Math.Min(f1, f2)
                    ConcInfo.FL2 = Math.Max(f1, f2)
                Else
                    ' A single floor sets FL1 and FL2 to the same value. An unparseable field
                    ' gives 0 for both.
                    Integer.TryParse(b(0), ConcInfo.FL1)
                    ConcInfo.FL2 = ConcInfo.FL1
                End If
                Integer.TryParse(b(1), ConcInfo.Kind)
                Integer.TryParse(b(3), ConcInfo.FC)
                ConcInfoList.Add(ConcInfo)
            Next
        End If

        Return ConcInfoList
    End Function


    '========================================================================================
    '   機能説明  : 鉄筋材料テーブル(Zbar)を読み込み、データをSIRCADdata.MaterialArray_Rebarに格納する
    '             : 旧btekikan.dat
    '   備考      : 共通部から使用する為、Public関数として宣言
    '========================================================================================
    Public Shared Function ReadMateFile_Bar() As Boolean
        Dim FileName As String = ""
        Dim Fno As Integer = 0, Bln As Boolean = False
        Dim Rec As Long = 0
        ReadMateFile_Bar = False

        ReDim SIRCADdata.MaterialArray_Rebar(0)

        FileName = DataIO.ReadIn(ScadDataPath.Material_Rebar)
        If FileName <> "" Then
            If Dir(FileName) <> "" Then

                Try
                    Fno = FreeFile()
                    FileOpen(Fno, FileName, OpenMode.Binary)
                    Dim Pos As Long = 1
                    ' The file uses the same count header as the concrete table. Each record is a
                    ' Long PolyRec followed by two 1-character strings passed through NoSpc.
                    SIRCADdata.MaterialArrayNum_Rebar = ScadTool.FileGetLong(Fno, Pos)
                    ReDim SIRCADdata.MaterialArray_Rebar(SIRCADdata.MaterialArrayNum_Rebar)
                    For Rec = 1 To SIRCADdata.MaterialArrayNum_Rebar
                        SIRCADdata.MaterialArray_Rebar(Rec).PolyRec = ScadTool.FileGetLong(Fno, Pos)
                        SIRCADdata.MaterialArray_Rebar(Rec).Syukin = MyboxLib.NoSpc(ScadTool.FileGetString(Fno, 1, Pos, True))
                        SIRCADdata.MaterialArray_Rebar(Rec).ObiAba = MyboxLib.NoSpc(ScadTool.FileGetString(Fno, 1, Pos, True))
                        ''2017.06.14 鉄筋部構造モードの場合修正を行う
                        SIRCADdata.PolygonArrayNew(SIRCADdata.MaterialArray_Rebar(Rec).PolyRec).Shukin = SIRCADdata.MaterialArray_Rebar(Rec).Syukin
                        SIRCADdata.PolygonArrayNew(SIRCADdata.MaterialArray_Rebar(Rec).PolyRec).ObiAbara = SIRCADdata.MaterialArray_Rebar(Rec).ObiAba

                    Next
                    ReadMateFile_Bar = True
                Catch ex As Exception
                    Bln = True
                Finally
                    If Fno > 0 Then FileClose(Fno)
                End Try
            End If
            DataIO.ReadOut(ScadDataPath.Material_Rebar)
        End If
    End Function

    Private Shared Function LoadTypeRecords(ByVal obiaba As Integer) As List(Of MateTable)
        Dim RebarInfoList As New List(Of MateTable)

        ' The job-specific table is used if it exists. Otherwise the common table is looked for
        ' two directory levels above the data path, with GetDirectoryName applied twice.
        Dim FileName = BasicTool.DataPath() & ScadDataPath.Material_Rebar_HAI_Base & BasicTool.JobExtension(BasicTool.JobName())
        If System.IO.File.Exists(FileName) = False Then
            Dim BasePath = BasicTool.DataPath()
            BasePath = IO.Path.GetDirectoryName(BasePath)
            BasePath = IO.Path.GetDirectoryName(BasePath)
            FileName = BasePath & ScadDataPath.Material_Rebar_CommonHAI
        End If

        If System.IO.File.Exists(FileName) Then
            Dim FileLines = System.IO.File.ReadAllLines(FileName, System.Text.Encoding.GetEncoding(ScadDataPath.Encoding))
            ' Only lines whose trimmed first field equals the obiaba number as text are kept, so
            ' no header line is skipped by position.
            Dim FileLinesList = FileLines.Where(Function(p) p.ToString.Split(",")(0).Trim = obiaba.ToString).ToList
            For i = 0 To FileLinesList.Count - 1
                Dim Items = FileLinesList(i).Split(",")

                ' Type1 is 0 when field 1 equals the Type1_0 marker, and 2 otherwise. Direction is
                ' 1 when field 2 equals the Direction_1 marker, and 0 otherwise. FL is fixed at
                ' -999, and Mate holds every field from index 3 on.
                Dim Info As New MateTable With {.Type1 = If(Items(1).Trim = ScadDataPath.Material_Rebar_HAI_Type1_0, 0, 2),
                                                .Direction = If(Items(2).Trim = ScadDataPath.Material_Rebar_HAI_Direction_1, 1, 0),
                                                .FL = -999,
                                                .Mate = Items.Skip(3).Select(Function(e) e.ToString).ToList}
                RebarInfoList.Add(Info)

                ' Each Type1 2 record also adds a Type1 1 copy. The copy shares the same Mate list
                ' object, so changing one list changes both.
                If Info.Type1 = 2 Then
                    Dim AtamaInfo As New MateTable With {.Type1 = 1, .Direction = Info.Direction, .FL = Info.FL, .Mate = Info.Mate}
                    RebarInfoList.Add(AtamaInfo)
                End If

                ' A line whose field 1 equals the Type1_2 marker also adds a Type1 0 copy. When
                ' that marker differs from Type1_0, the line yields three entries: Type1 2, 1 and
                ' 0.
                If Items(1).Trim = ScadDataPath.Material_Rebar_HAI_Type1_2 Then
                    Dim HaraInfo As New MateTable With {.Type1 = 0, .Direction = Info.Direction, .FL = Info.FL, .Mate = Info.Mate}
                    RebarInfoList.Add(HaraInfo)
                End If
            Next
        End If

        Return RebarInfoList
    End Function

    Friend Shared Function LoadDetailRecords(ByVal PolyStructureString As String) As List(Of MateTable)
        Dim RebarInfoList As New List(Of MateTable)

        ' The file name is built by inserting the structure string into the format pattern and
        ' adding the job's extension.
        Dim FileName = BasicTool.DataPath() & String.Format(ScadDataPath.Material_Rebar_MemberPolygon, PolyStructureString) & BasicTool.JobExtension(BasicTool.JobName())
        If System.IO.File.Exists(FileName) Then
            Dim FileLines = System.IO.File.ReadAllLines(FileName, System.Text.Encoding.GetEncoding(ScadDataPath.Encoding))
            Dim RebarType1 As Integer = 0
            Dim RebarDirection As Integer = 0
            ' The first line is skipped. A line matching the FL-range pattern sets the Type1 and
            ' Direction used by the data lines after it, until the next such line. Example: a
            ' matching line whose "-" parts are 2 and 1, followed by "3,a,b", gives Type1 2,
            ' Direction 1, FL 3 and Mate [a, b].
            For i = 1 To FileLines.Length - 1
                If System.Text.RegularExpressions.Regex.IsMatch(FileLines(i), ScadDataPath.Material_Rebar_MemberPolygon_FLRange) = True Then
                    Dim items = FileLines(i).Split("-")
                    Integer.TryParse(items(0), RebarType1)
                    Integer.TryParse(items(1), RebarDirection)
                Else
                    Dim items = FileLines(i).Split(",")
                    Dim Info As New MateTable With {.Type1 = RebarType1,
                                                    .Direction = RebarDirection,
                                                    .Mate = items.Skip(1).Select(Function(e) e.ToString).ToList}
                    ' An unparseable floor field leaves FL at 0.
                    Integer.TryParse(items(0).Trim, Info.FL)
                    RebarInfoList.Add(Info)
                End If
            Next
        End If

        ' After the per-floor records from the file, the general type records for the matching
        ' structure index 0 to 8 are appended, so they come last in the list. An unmatched string
        ' appends none.
        Select Case PolyStructureString
            Case ScadDataPath.Material_Rebar_ColumnPolygon
                RebarInfoList.AddRange(LoadTypeRecords(0))
            Case ScadDataPath.Material_Rebar_GirderPolygon
                RebarInfoList.AddRange(LoadTypeRecords(1))
            Case ScadDataPath.Material_Rebar_WallPolygon
                RebarInfoList.AddRange(LoadTypeRecords(2))
            Case ScadDataPath.Material_Rebar_SlabPolygon
                RebarInfoList.AddRange(LoadTypeRecords(3))
            Case ScadDataPath.Material_Rebar_StairsPolygon
                RebarInfoList.AddRange(LoadTypeRecords(4))
            Case ScadDataPath.Material_Rebar_BeamPolygon
                RebarInfoList.AddRange(LoadTypeRecords(5))
            Case ScadDataPath.Material_Rebar_BracePolygon
                RebarInfoList.AddRange(LoadTypeRecords(6))
            Case ScadDataPath.Material_Rebar_OpeningPolygon
                RebarInfoList.AddRange(LoadTypeRecords(7))
            Case ScadDataPath.Material_Rebar_FoundationsPolygon
                RebarInfoList.AddRange(LoadTypeRecords(8))
        End Select

        Return RebarInfoList
    End Function

    Friend Shared Function LoadRebarSizes() As List(Of RebarMarkInfo)
        Dim RebarConstructionList As New List(Of RebarMarkInfo)
        ' The lookup has three steps: the job-specific file, then the file two directory levels
        ' above the data path, then the user-named file in the parent of Commons.ExtraPath. The
        ' first one found is used.
        Dim FileName As String = BasicTool.DataPath() & ScadDataPath.Material_RebarConstruction & BasicTool.JobExtension(BasicTool.JobName())
        If System.IO.File.Exists(FileName) = False Then
            Dim BasePath = BasicTool.DataPath()
            BasePath = IO.Path.GetDirectoryName(BasePath)
            BasePath = IO.Path.GetDirectoryName(BasePath)
            FileName = BasePath & ScadDataPath.Material_RebarConstruction
        End If
        If System.IO.File.Exists(FileName) = False Then
            Dim BasePath = Commons.ExtraPath
            BasePath = IO.Path.GetDirectoryName(BasePath)
            FileName = BasePath & ScadDataPath.Material_RebarConstruction_inUser
        End If
        If System.IO.File.Exists(FileName) Then
            Dim FileLines = System.IO.File.ReadAllLines(FileName, System.Text.Encoding.GetEncoding(ScadDataPath.Encoding))
            ' Every line is used, including the first. Each line needs at least five
            ' comma-separated fields, or the loop below raises an index error.
            Dim FileLineList = FileLines.Select(Function(d) d.ToString.Split(",")).ToList

            For i = 0 To FileLineList.Count - 1
                ' Fields are trimmed and taken in the order mark, diameter, material, area,
                ' weight.
                Dim info As New RebarMarkInfo With {.Mark = FileLineList(i)(0).Trim, .Diameter = FileLineList(i)(1).Trim, .Material = FileLineList(i)(2).Trim, .Area = FileLineList(i)(3).Trim, .Weight = FileLineList(i)(4).Trim}
                RebarConstructionList.Add(info)
            Next
        End If

        Return RebarConstructionList
    End Function

End Class
