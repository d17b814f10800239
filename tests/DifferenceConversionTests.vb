Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' The difference conversion of the Quavonia edition (SCNPCheck.QuavoniaFlag = 1): a first run of
''' DoSIRCAD.Convert_SircadData on a stand-in document, then a second one in difference mode
''' (picked in Quavonia_MenuForm) on the same document with a changed job. The message boxes are
''' answered by ConversionTests (the window manager activates the forms that work in Activated);
''' the Quavonia dialogs, which wait for a button, are answered here.
''' </summary>
<Collection("AddinSharedState")>
Public Class DifferenceConversionTests
    Implements IDisposable

    Private ReadOnly job As New ConversionTests()
    Private WithEvents clicker As New Timer With {.Interval = 100, .Enabled = True}
    ''' <summary>Ticks the difference items of Quavonia_SabunForm before its OK (second run).</summary>
    Private difference As Boolean
    ' The add-in's Shared state a Quavonia run leaves behind: put back for the other tests.
    Private ReadOnly savedBasePath As String = Commons.BasePath
    Private ReadOnly savedMapping As Dictionary(Of String, Commons.MappingTableStruct) = Commons.MappingTable
    Private ReadOnly savedMappingReady As Boolean = Commons.MappingReady
    Private ReadOnly savedPartNames As Dictionary(Of String, String) = Commons.PartNameMap
    Private ReadOnly savedSizes As List(Of Commons.SizeRecord) = Commons.SizeRecords
    Private ReadOnly savedLabels As List(Of String) = MakeBuzaiForm.Labels
    Private ReadOnly savedStrip As String = MakeBuzaiForm.StripText
    Private ReadOnly savedLastFlag As Boolean = MakeBuzaiForm.IsLastFlagSet

    Public Sub Dispose() Implements IDisposable.Dispose
        clicker.Dispose()
        Commons.BasePath = savedBasePath
        Commons.MappingTable = savedMapping
        Commons.MappingReady = savedMappingReady
        Commons.PartNameMap = savedPartNames
        Commons.SizeRecords = savedSizes
        MakeBuzaiForm.Labels = savedLabels
        MakeBuzaiForm.StripText = savedStrip
        MakeBuzaiForm.IsLastFlagSet = savedLastFlag
        MakeBuzaiForm.DifferenceRows = Nothing
        MakeBuzaiForm.HostEntries = Nothing
        MakeBuzaiForm.LinkEntries = Nothing
        MakeBuzaiForm.AltRecords = Nothing
        SCNPCheck.QuavoniaFlag = 2
        DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal
        job.Dispose()
    End Sub

    ''' <summary>
    ''' The user's part in the Quavonia dialogs: OK in the settings of the assumed sections (in the
    ''' difference run with the column row filled in), in SabunForm (in the difference run with
    ''' "表示", "階高", "鉄筋情報" and "ヒモづけ情報を表示" ticked, the last forcing "スパン名" and
    ''' "戻し") and in the exclude list (left empty).
    ''' </summary>
    Private Sub clicker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles clicker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible).ToList()
            If TypeOf f Is Quavonia_SettingForm Then
                Dim q As Quavonia_SettingForm = DirectCast(f, Quavonia_SettingForm)
                If difference Then
                    q.CheckBox1.Checked = True
                    q.TextBox1.Text = "D13"
                    q.NumericUpDown1.Value = 100
                    q.TextBox5.Text = "SD295"
                End If
                q.Button1.PerformClick()
            ElseIf TypeOf f Is Quavonia_SabunForm Then
                Dim s As Quavonia_SabunForm = DirectCast(f, Quavonia_SabunForm)
                If difference Then
                    s.CheckBox10.Checked = True
                    s.CheckBox1_Kaidaka.Checked = True
                    s.CheckBox_Buzai.Checked = True
                    s.CheckBox4_Rein.Checked = True
                End If
                s.Button3.PerformClick()
            ElseIf TypeOf f Is Quavonia_ExcludeForm Then
                DirectCast(f, Quavonia_ExcludeForm).Button1.PerformClick()
            End If
        Next
    End Sub

    ''' <summary>
    ''' The job's files: the grid file with the given positions (X1..X3, Y1..Y3, 1FL..RFL), the RC
    ''' member, point and section files, and the columns on line Y2 at storey 1 (member records
    ''' (3 x 3) x 1 + 3 x 1 + i for grid point Xi/Y2, ScadTool.AIndToriz).
    ''' </summary>
    Private Shared Sub WriteJob(ByVal positions As Double(), ByVal ParamArray columns As Action(Of BinaryWriter)())
        ConversionTests.WriteGridFile(DataIO.ReadIn(EncodedStringTable.KeiSpanKey()), positions)
        ConversionTests.WritePolygonFile(DataIO.ReadIn(ConstantEntity.COLLECTION_POLY), columns)
        MemberConversionTests.WriteColumnMemberFile(DataIO.ReadIn(EncodedStringTable.DecodeAt19552Len16()), 13, 14, 15)
        MemberConversionTests.WriteColumnSectionFiles(DataIO.ReadIn(EncodedStringTable.RcPointKey0()), DataIO.ReadIn(EncodedStringTable.RcStaKey0()))
    End Sub

    Private Shared Function Columns(ByVal doc As Document) As List(Of FamilyInstance)
        Return New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_StructuralColumns).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().OrderBy(Function(c) DirectCast(c.Location, LocationPoint).Point.X).ToList()
    End Function

    Private Shared Function Mm(ByVal v As Double) As Double
        Return Math.Round(v * 304.8, 6)
    End Function

    ''' <summary>
    ''' First run (normal): the levels, the grids (Quavonia puts the job origin X1/Y1 at the
    ''' document origin) and the columns at X1/Y2 and X2/Y2. Second run, difference mode, on the
    ''' changed job (2FL 3500 -> 4000, X3 12000 -> 13000, the X1/Y2 column gone, one new at X3/Y2,
    ''' the X2/Y2 one up to the new 2FL): the levels and grids are moved, not made again; the X2/Y2
    ''' column is the same element, the X3/Y2 one is made new, and the column type takes the column
    ''' row of the assumed-section settings.
    ''' </summary>
    <Fact>
    Public Sub DifferenceRunMovesLevelsAndGridsAndReconcilesTheColumns()
        Dim folder As String = job.NewJob()
        SCNPCheck.QuavoniaFlag = 1
        Dim jobPath As String = folder & EncodedStringTable.DecodeAt1072Len2() & "Sample" & EncodedStringTable.DecodeAt74Len2() & "job"
        Directory.CreateDirectory(jobPath)
        SIRCADdata.JobDataPath = jobPath & EncodedStringTable.DecodeAt1072Len2()
        ' The options: the accept line and line 12 (RC columns).
        File.WriteAllText(Environment.GetEnvironmentVariable("LINK_ANSWERS"), "options=1" & String.Concat(Enumerable.Range(2, 57).Select(Function(n) If(n = 12, ",1", ",0"))))
        ' The user's mapping table: the column type 1C1 of the RC family is one the difference run compares.
        Commons.BasePath = folder & EncodedStringTable.AppDataFolderSeparator() & Commons.YearDataName & EncodedStringTable.DecodeAt1072Len2()
        Directory.CreateDirectory(Commons.BasePath)
        File.WriteAllLines(Commons.BasePath & EncodedStringTable.ParamIniFileName(), {"SIRCADFamily,RevitFamily,RevitType,SIRCADParam,RevitParam", "標準ファミリ_矩形,標準ファミリ_矩形,1C1"}, Encoding.GetEncoding(EncodedStringTable.IniEncodingName()))
        job.yesTexts.Add(EncodedStringTable.ConvertConfirmMessage())
        Dim doc As Document = ConversionTests.NewDocument()

        WriteJob(Nothing, MemberConversionTests.ColumnPolygon(13, 0, 5000, 3500), MemberConversionTests.ColumnPolygon(14, 6000, 5000, 3500))
        Assert.True(DoSIRCAD.Convert_SircadData(jobPath, 0))
        Assert.Empty(job.errors)
        Dim first As List(Of FamilyInstance) = Columns(doc)
        Assert.Equal(2, first.Count)
        Dim gridIds As List(Of ElementId) = New FilteredElementCollector(doc).OfClass(GetType(Grid)).ToElementIds().ToList()
        Dim levelIds As List(Of ElementId) = New FilteredElementCollector(doc).OfClass(GetType(Level)).ToElementIds().ToList()

        ' The user picks the difference run in the Quavonia menu, whose OK needs the settings file
        ' its file button copies to the user folder.
        File.WriteAllText(Commons.BasePath & EncodedStringTable.DecodeAt23972Len36(), "")
        Using menu As New Quavonia_MenuForm()
            AddHandler menu.Shown, Sub()
                                       menu.RadioButton2.Checked = True
                                       menu.Button1.PerformClick()
                                   End Sub
            Assert.Equal(DialogResult.OK, menu.ShowDialog())
        End Using
        Assert.Equal(DoSIRCAD.ConvertModeEnum.Difference, DoSIRCAD.ConvertMode)
        difference = True
        WriteJob({0, 6000, 13000, 0, 5000, 10000, 0, 4000, 7000}, MemberConversionTests.ColumnPolygon(14, 6000, 5000, 4000), MemberConversionTests.ColumnPolygon(15, 13000, 5000, 4000))
        Assert.True(DoSIRCAD.Convert_SircadData(jobPath, 0))

        Assert.Empty(job.errors)
        Assert.Equal(4, job.messages.Count)     ' per run the confirmation (Yes) and the closing log question only
        Assert.Equal(levelIds, New FilteredElementCollector(doc).OfClass(GetType(Level)).ToElementIds())
        Dim levels As List(Of Level) = New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().ToList()
        Assert.Equal(4000.0, Mm(levels.Single(Function(l) l.Name = "2FL").Elevation))
        Assert.Equal(gridIds, New FilteredElementCollector(doc).OfClass(GetType(Grid)).ToElementIds())
        Dim grids As List(Of Grid) = New FilteredElementCollector(doc).OfClass(GetType(Grid)).Cast(Of Grid)().ToList()
        Assert.Equal({0.0, 6000, 13000}, grids.Take(3).Select(Function(g) Mm(g.Curve.GetEndPoint(0).X)))
        ' The X2/Y2 column is matched by its base point and kept, the X3/Y2 one is new. The X1/Y2
        ' one, gone from the job, is left: the closing pass deletes only leftovers of the family of
        ' SIRCADdata.RebarFamilySymbolNew, which nothing sets.
        Dim second As List(Of FamilyInstance) = Columns(doc)
        Assert.Equal({first(0).Id, first(1).Id}, second.Take(2).Select(Function(c) c.Id))
        Assert.Equal({0.0, 6000, 13000}, second.Select(Function(c) Mm(DirectCast(c.Location, LocationPoint).Point.X)))
        Assert.Equal("2FL", DirectCast(doc.GetElement(second(2).Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM).AsElementId()), Level).Name)
        ' The column row of the assumed-section settings (HostEntries(0)) is written to the type with the rebar item.
        Dim type As FamilySymbol = second(1).Symbol
        Assert.Equal({"1C1", "D13", "SD295"}, {type.Name, type.LookupParameter(EncodedStringTable.Decode18084_8()).AsString(), type.LookupParameter(EncodedStringTable.Decode17942_10()).AsString()})
        Assert.Equal(100.0, Mm(type.LookupParameter(EncodedStringTable.Decode18042_12()).AsDouble()))
        ' The Quavonia closing step stamps the project information (the group is in the shipped shared parameter file).
        Assert.NotEmpty(doc.ProjectInformation.LookupParameter(MakeBuzaiForm.RequiredNames(0)).AsString())
    End Sub

End Class
