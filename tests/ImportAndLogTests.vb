Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB

''' <summary>
''' The import path (DoOption.Do_Option through the link helper's importer answer, then the same
''' conversion), the optional clearing of the model first (DelRevitForm) and the log (LogForm and its
''' save). Forms and message boxes are driven as in ConversionTests, whose helpers are used here.
''' </summary>
<Collection("AddinSharedState")>
Public Class ImportAndLogTests
    Implements IDisposable

    Private ReadOnly conversion As New ConversionTests()
    ' The tables a run loads stay in the add-in's Shared state: put back for the other tests.
    Private ReadOnly savedBasePath As String = Commons.BasePath
    Private ReadOnly savedMapping As Dictionary(Of String, Commons.MappingTableStruct) = Commons.MappingTable
    Private ReadOnly savedMappingReady As Boolean = Commons.MappingReady
    Private ReadOnly savedPartNames As Dictionary(Of String, String) = Commons.PartNameMap
    Private ReadOnly savedSizes As List(Of Commons.SizeRecord) = Commons.SizeRecords
    Private ReadOnly savedLastFlag As Boolean = MakeBuzaiForm.IsLastFlagSet

    Public Sub Dispose() Implements IDisposable.Dispose
        Commons.BasePath = savedBasePath
        Commons.MappingTable = savedMapping
        Commons.MappingReady = savedMappingReady
        Commons.PartNameMap = savedPartNames
        Commons.SizeRecords = savedSizes
        MakeBuzaiForm.IsLastFlagSet = savedLastFlag
        conversion.Dispose()
    End Sub

    ''' <summary>
    ''' A job folder named as the job picker gives it (the job name, the marker, a suffix), holding
    ''' the grid and polygon files, with the options accepted (line 30 asks for the clearing of the
    ''' model) and the mapping table copied to a user folder of this test, as Do_TALTANOR copies it.
    ''' Returns the job path as the link helper writes it.
    ''' </summary>
    Private Function NewImportJob(ByVal answers As String, Optional ByVal clearModel As Boolean = False) As String
        Dim folder As String = conversion.NewJob()
        Dim jobPath As String = folder & EncodedStringTable.DecodeAt1072Len2() & "Sample" & EncodedStringTable.DecodeAt74Len2() & "job"
        Directory.CreateDirectory(jobPath)
        SIRCADdata.JobDataPath = jobPath & EncodedStringTable.DecodeAt1072Len2()
        ConversionTests.WriteGridFile(DataIO.ReadIn(EncodedStringTable.KeiSpanKey()))
        ConversionTests.WritePolygonFile(DataIO.ReadIn(ConstantEntity.COLLECTION_POLY))

        Dim values(57) As Double
        values(0) = 1
        If clearModel Then values(29) = 1
        File.WriteAllText(Environment.GetEnvironmentVariable("LINK_ANSWERS"), "options=" & String.Join(",", values) & vbLf & answers.Replace("{job}", jobPath))

        ConversionTests.NewDocument()
        Commons.BasePath = folder & EncodedStringTable.AppDataFolderSeparator() & Commons.YearDataName & EncodedStringTable.DecodeAt1072Len2()
        Directory.CreateDirectory(Commons.BasePath)
        File.Copy(Directory.GetParent(Commons.ExtraPath).ToString() & EncodedStringTable.DefaultParamIniPath(), Commons.BasePath & EncodedStringTable.ParamIniFileName())
        Return jobPath
    End Function

    Private Shared Function Document() As Document
        Return RevitData.RevitCommandData.Application.ActiveUIDocument.Document
    End Function

    Private Shared Function GridNames(ByVal doc As Document) As IEnumerable(Of String)
        Return New FilteredElementCollector(doc).OfClass(GetType(Grid)).Cast(Of Grid)().Select(Function(g) g.Name).ToList()
    End Function

    ''' <summary>
    ''' Menu import actions (DoSIRCAD.ShowMenuForm hands 1 to 6 and 22 to DoOption.Do_Option, which
    ''' differ only in the importer's prefix, and action 5 first copies the settings templates into
    ''' the fresh work folder): the importer answers the converted job folder, and the same
    ''' conversion makes the job's levels and grids; the closing log question is the only message.
    ''' </summary>
    <Theory>
    <InlineData(1)>
    <InlineData(5)>
    Public Sub MenuImportActionImportsTheJobAndConvertsIt(ByVal action As Integer)
        Dim jobPath As String = NewImportJob("menu=" & action & vbLf & "import={job}")

        Assert.True(DoSIRCAD.ShowMenuForm())

        Assert.Empty(conversion.errors)
        Assert.Single(conversion.messages)
        Assert.Equal(jobPath & EncodedStringTable.DecodeAt1072Len2(), SIRCADdata.JobDataPath)
        Dim levels As IEnumerable(Of String) = New FilteredElementCollector(Document()).OfClass(GetType(Level)).Cast(Of Level)().Select(Function(l) l.Name).ToList()
        Assert.Contains("2FL", levels)
        Assert.Contains("RFL", levels)
        Assert.Equal({"X1", "X2", "X3", "Y1", "Y2", "Y3"}, GridNames(Document()))
    End Sub

    ''' <summary>
    ''' With the clearing option (line 30) a grid already in the document is deleted by DelRevitForm
    ''' before the job's grids are made.
    ''' </summary>
    <Fact>
    Public Sub ClearingTheModelFirstRemovesTheOldGrid()
        Dim jobPath As String = NewImportJob("", clearModel:=True)
        Dim doc As Document = Document()
        Dim t As New Transaction(doc, "old")
        t.Start()
        Grid.Create(doc, Line.CreateBound(New XYZ(0, 0, 0), New XYZ(10, 0, 0))).Name = "OLD"
        t.Commit()
        Assert.Equal({"OLD"}, GridNames(doc))

        Assert.True(DoSIRCAD.Convert_SircadData(jobPath, 0))

        Assert.True(ConvertSIRCADSettingData.DeleteRevitModelFlag)
        Assert.Empty(conversion.errors)
        Assert.Equal({"X1", "X2", "X3", "Y1", "Y2", "Y3"}, GridNames(doc))
    End Sub

    ''' <summary>
    ''' After a run LogForm shows Convertlog.Log.LogItem in the box above its three labelled buttons,
    ''' which keep their places when the user widens the form, and its save button writes the box's
    ''' lines to the file chosen in the save dialog.
    ''' </summary>
    <Fact>
    Public Sub LogFormShowsTheRunsLogAndSavesIt()
        Dim jobPath As String = NewImportJob("")
        Assert.True(DoSIRCAD.Convert_SircadData(jobPath, 0))
        Dim items As List(Of String) = Convertlog.Log.LogItem
        Assert.NotEmpty(items)
        Dim saveFile As String = Path.GetDirectoryName(jobPath) & EncodedStringTable.DecodeAt1072Len2() & "log.txt"

        Using f As New LogForm()
            f.Show()
            Application.DoEvents()
            Assert.Equal(String.Join(EncodedStringTable.DecodeText213(), items), f.Tbox.Text)
            Dim buttons As Button() = {f.Button1, f.Button2, f.Button3}
            Assert.All(buttons, Sub(b) Assert.True(b.Top >= f.Tbox.Bottom AndAlso b.Text <> "", b.Name))
            Assert.Equal(3, buttons.Select(Function(b) b.Text).Distinct().Count())
            Assert.True(f.Button1.Right < f.Button2.Left AndAlso f.Button2.Right < f.Button3.Left)
            Dim boxWidth As Integer = f.Tbox.Width
            Dim closeGap As Integer = f.ClientSize.Width - f.Button3.Right
            f.Width += 100
            Assert.Equal({boxWidth + 100, closeGap}, {f.Tbox.Width, f.ClientSize.Width - f.Button3.Right})

            ' The user's part in Mono's save dialog: the file name typed, then its save button.
            Dim answer As New Timer With {.Interval = 100}
            AddHandler answer.Tick, Sub()
                                        If Not Application.OpenForms.Cast(Of Form)().Any(Function(d) d IsNot f AndAlso d.Visible AndAlso d.Modal) Then Return
                                        answer.Stop()
                                        Dim field = Function(name As String) GetType(FileDialog).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f.SaveDlg)
                                        DirectCast(field("fileNameComboBox"), ComboBox).Text = saveFile
                                        DirectCast(field("openSaveButton"), Button).PerformClick()
                                    End Sub
            answer.Start()
            f.Button1.PerformClick()
            answer.Dispose()
            ' The save writes the box's lines: the whole log as the box holds it (ApplyLog joins the
            ' items with the table's DecodeText213 text).
            Assert.Equal(f.Tbox.Lines, File.ReadAllLines(saveFile))
            f.Close()
        End Using
    End Sub

End Class
