Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' The conversion on a small job folder made here: ReadDataForm's read steps into SIRCADdata, then
''' ConvertSR.Convert_new on a stand-in document (levels and grids). The add-in's message boxes are
''' answered No (their texts are kept), so no modal dialog waits for a user.
''' </summary>
<Collection("AddinSharedState")>
Public Class ConversionTests
    Implements IDisposable

    Private ReadOnly folders As New List(Of String)
    Friend ReadOnly messages As New List(Of String)
    Friend ReadOnly errors As New List(Of Exception)
    ''' <summary>Message boxes with one of these texts are answered Yes (the others No).</summary>
    Friend ReadOnly yesTexts As New List(Of String)
    ''' <summary>Option lines that ReadJob sets to another value than 1 (line, value).</summary>
    Friend ReadOnly optionValues As New Dictionary(Of Integer, Double)
    Private WithEvents closer As Timer

    Public Sub New()
        AddHandler Application.ThreadException, AddressOf OnThreadException
        closer = New Timer With {.Interval = 200}
        closer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Stop()
        closer.Dispose()
        RemoveHandler Application.ThreadException, AddressOf OnThreadException
        Environment.SetEnvironmentVariable("LINK_ANSWERS", Nothing)
        For Each folder As String In folders
            Directory.Delete(folder, True)
        Next
    End Sub

    Private Sub OnThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        errors.Add(e.Exception)
    End Sub

    ''' <summary>
    ''' Plays the user's part: every message box is answered No (Yes when its message is one of
    ''' yesTexts) and its text kept. The window manager activates the add-in's forms, which work in
    ''' Activated; a form whose work threw would wait for ever, so it is closed as a failed step.
    ''' </summary>
    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name.Contains("MessageBox") Then
                messages.Add(String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                Dim text As Object = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)
                f.DialogResult = If(yesTexts.Contains(CStr(text)), DialogResult.Yes, DialogResult.No)
                f.Close()
            ElseIf errors.Count > 0 AndAlso f.GetType().Assembly Is GetType(TALTANOR).Assembly Then
                f.Tag = ""
                f.Close()
            End If
        Next
    End Sub

#Region "Job folder"
    ''' <summary>
    ''' A job folder, with the link helper beside the add-in answering the options (line 1 accepts;
    ''' every member kind, rebar and the clearing of the model left off).
    ''' </summary>
    Friend Function NewJob() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ConversionTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        folders.Add(folder)
        DoSIRCAD.GetExePath(GetType(TALTANOR).Assembly.Location)
        DoSIRCAD.tempFolder = folder & EncodedStringTable.DecodeAt1072Len2()
        Dim answerFile As String = DoSIRCAD.tempFolder & "answers.txt"
        Dim values(57) As Double
        values(0) = 1
        File.WriteAllText(answerFile, "options=" & String.Join(",", values))
        Environment.SetEnvironmentVariable("LINK_ANSWERS", answerFile)
        SCNPCheck.QuavoniaFlag = 2
        DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Normal
        SIRCADdata.JobName = "Sample"
        SIRCADdata.JobDataPath = folder & EncodedStringTable.DecodeAt1072Len2()
        Return folder
    End Function

    ''' <summary>A text as the readers take it: Int32 character count, then the characters.</summary>
    Friend Shared Sub WriteText(ByVal w As BinaryWriter, ByVal text As String)
        w.Write(text.Length)
        w.Write(Encoding.ASCII.GetBytes(text))
    End Sub

    ''' <summary>Bytes of a fixed-length text field of the job files, padded with spaces.</summary>
    Friend Shared Function Field(ByVal text As String, ByVal length As Integer) As Byte()
        Return Encoding.ASCII.GetBytes(text.PadRight(length))
    End Function

    ''' <summary>
    ''' The grid and level file (layout in SIRCADReadKEI), the ground 150 below the first level: by
    ''' default 2 x 2 spans, two storeys (three levels 1FL, 2FL, RFL); else the given counts (Type,
    ''' Xspan, Yspan, Zkai1 above ground, Zkai2 basement, Zkai3 penthouse, KKAI), positions and names.
    ''' </summary>
    Friend Shared Sub WriteGridFile(ByVal fileName As String, Optional ByVal positions As Double() = Nothing, Optional ByVal counts As Short() = Nothing, Optional ByVal names As String() = Nothing)
        names = If(names, {"X1", "X2", "X3", "Y1", "Y2", "Y3", "1FL", "2FL", "RFL"})
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(Encoding.ASCII.GetBytes("SAMPLE    "))
            For Each v As Short In If(counts, {1S, 2S, 2S, 2S, 0S, 0S, 1S})
                w.Write(v)
            Next
            w.Write(-150L)  ' GL
            w.Write(0S)     ' NearL
            For i As Short = 1 To CShort(names.Length)
                w.Write(i)  ' span name codes
            Next
            For Each v As Double In If(positions, {0, 6000, 12000, 0, 5000, 10000, 0, 3500, 7000})
                w.Write(v)
            Next
            For Each name As String In names
                WriteText(w, name)
            Next
        End Using
    End Sub

    ''' <summary>Ends of a curve in mm, rounded.</summary>
    Friend Shared Function Ends(ByVal c As Curve) As Double()
        Return {c.GetEndPoint(0), c.GetEndPoint(1)}.SelectMany(Function(p) {p.X, p.Y, p.Z}).Select(Function(v) Math.Round(v * 304.8, 6)).ToArray()
    End Function

    ''' <summary>
    ''' A point file (text, read with the section files): the count of marks (1), the mark, then
    ''' its section record numbers (one per storey or level).
    ''' </summary>
    Friend Shared Sub WritePointFile(ByVal fileName As String, ByVal mark As String, ByVal records As String)
        File.WriteAllText(fileName, "1" & vbCrLf & """" & mark & """" & vbCrLf & records & vbCrLf)
    End Sub

    ''' <summary>
    ''' The polygon file (layout in SIRCADReadHAI.ReadPolygonArrayNew): 32 header bytes, the count,
    ''' then the records written by the given writers.
    ''' </summary>
    Friend Shared Sub WritePolygonFile(ByVal fileName As String, ByVal ParamArray polygons As Action(Of BinaryWriter)())
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write(New Byte(31) {})
            w.Write(polygons.Length)
            For Each polygon As Action(Of BinaryWriter) In polygons
                polygon(w)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' One polygon record: the member kind (LineID), the member file code and record number, the
    ''' section file code and record number, the mark, the centre line (from, to) and solid 1 as
    ''' eight corners (four at the start, four at the end; solid 0 empty), then the five covers.
    ''' </summary>
    Friend Shared Function Polygon(ByVal lineId As Short, ByVal haiFile As String, ByVal haiRec As Integer, ByVal staFile As String, ByVal staRec As Integer,
                                    ByVal mark As String, ByVal from As Double(), ByVal [to] As Double(), ByVal corners As List(Of Double())) As Action(Of BinaryWriter)
        Return Sub(w As BinaryWriter)
                   w.Write(lineId)
                   w.Write(1S)                      ' SolidNum
                   w.Write(0)                       ' SakuzuFlag
                   w.Write(Field(haiFile, 10))
                   w.Write(haiRec)
                   w.Write(0)                       ' Det3DRec
                   w.Write(Field(staFile, 10))
                   w.Write(staRec)
                   w.Write(0.0)                     ' Buzai1
                   w.Write(0S)                      ' FgoID
                   w.Write(Field(mark, 20))         ' FgoName
                   w.Write(0.0)                     ' Buzai2
                   For Each v As Double In from.Concat([to])
                       w.Write(v)                   ' SinS, SinE
                   Next
                   w.Write(0S) : w.Write(0.0) : w.Write(0S)     ' solid 0: no points
                   w.Write(8S) : w.Write(0.0) : w.Write(0S)     ' solid 1: points 0 to 8
                   w.Write(New Byte(23) {})                     ' point 0 (not used)
                   For Each c As Double() In corners
                       w.Write(c(0)) : w.Write(c(1)) : w.Write(c(2))
                   Next
                   For k As Integer = 1 To 5
                       w.Write(40)                  ' kabU, kabD, kabL, kabR, kabM
                   Next
               End Sub
    End Function

    ''' <summary>
    ''' The job as DoSIRCAD.Convert_SircadData reads it: the options (the accept line, the given
    ''' lines set to 1, then optionValues) through the link helper, the grid file, the polygons, the
    ''' member and section files written by <paramref name="writeFiles"/>, then ReadDataForm.
    ''' </summary>
    Friend Sub ReadJob(ByVal optionLines As Integer(), ByVal writeFiles As Action, ByVal ParamArray polygons As Action(Of BinaryWriter)())
        NewJob()
        Dim values(57) As Double
        values(0) = 1
        For Each line As Integer In optionLines
            values(line - 1) = 1
        Next
        For Each v As KeyValuePair(Of Integer, Double) In optionValues
            values(v.Key - 1) = v.Value
        Next
        File.WriteAllText(DoSIRCAD.tempFolder & "answers.txt", "options=" & String.Join(",", values))
        Assert.True(DoSIRCAD.Do_ConvSetting(SIRCADdata.JobDataPath))
        WriteGridFile(DataIO.ReadIn(EncodedStringTable.KeiSpanKey()))
        WritePolygonFile(DataIO.ReadIn(ConstantEntity.COLLECTION_POLY), polygons)
        writeFiles()
        SIRCADdata.Init()
        Using form As New ReadDataForm()
            Assert.Equal(DialogResult.OK, form.ShowDialog())
        End Using
        Assert.Equal(polygons.Length, SIRCADdata.Polygon3DArrayNewNum)
    End Sub

    ''' <summary>
    ''' The job's files, the options and the read as DoSIRCAD.Convert_SircadData runs them: the
    ''' options through the link helper, SIRCADdata.Init, then ReadDataForm.
    ''' </summary>
    Private Function ReadJob(Optional ByVal withPolygons As Boolean = True) As DialogResult
        NewJob()
        Assert.True(DoSIRCAD.Do_ConvSetting(SIRCADdata.JobDataPath))
        WriteGridFile(DataIO.ReadIn(EncodedStringTable.KeiSpanKey()))
        If withPolygons Then WritePolygonFile(DataIO.ReadIn(ConstantEntity.COLLECTION_POLY))
        SIRCADdata.Init()
        Using form As New ReadDataForm()
            Return form.ShowDialog()
        End Using
    End Function
#End Region

    ''' <summary>
    ''' Of the read steps only the grid and level file (ReadSpan) and the polygon file (ReadPoly,
    ''' after the link helper) must be there: every STA reader gives -1 (no data) for missing files,
    ''' which ReadSTA lets pass, the HAI readers are not checked, and the rebar step runs only with
    ''' the rebar option (line 33).
    ''' </summary>
    <Fact>
    Public Sub ReadDataFormReadsAHandMadeJobIntoSIRCADdata()
        Assert.Equal(DialogResult.OK, ReadJob())

        Assert.Empty(messages)
        Assert.Empty(errors)
        Assert.False(SIRCADdata.ConvRebar)
        Assert.False(ConvertSIRCADSettingData.RChaiFlag)
        Assert.Equal({2, 2, 2}, {SIRCADdata.Nspx, SIRCADdata.Nspy, SIRCADdata.Nspz})
        Assert.Equal({"X1", "X2", "X3"}, SIRCADdata.Tnam.X.Skip(1))
        Assert.Equal({"Y1", "Y2", "Y3"}, SIRCADdata.Tnam.Y.Skip(1))
        Assert.Equal({"1FL", "2FL", "RFL"}, SIRCADdata.Tnam.Z.Skip(1))
        Assert.Equal({0.0, 6000, 12000}, SIRCADdata.BasicGrid.Xpos.Skip(1))
        Assert.Equal({0.0, 3500, 7000}, SIRCADdata.BasicGrid.Zpos.Skip(1))
        Assert.Equal(150.0, SIRCADdata.Z0level)
        Assert.Equal(0, SIRCADdata.Polygon3DArrayNewNum)
        Assert.Equal(0, UBound(SIRCADdata.RCsta))
    End Sub

    ''' <summary>Without the polygon file ReadPoly fails: the read ends with its message and Abort.</summary>
    <Fact>
    Public Sub ReadDataFormFailsWithoutThePolygonFile()
        Assert.Equal(DialogResult.Abort, ReadJob(withPolygons:=False))

        Assert.Single(messages)
        Assert.Equal(2, SIRCADdata.Nspx)
    End Sub

    ''' <summary>
    ''' A new stand-in project (its template level is renamed 1FL), set up as TALTANOR.Execute
    ''' sets RevitData for a structural Revit, and the lists Convert_SircadData clears before
    ''' Convert_new.
    ''' </summary>
    Friend Shared Function NewDocument() As Document
        Dim app As New Autodesk.Revit.ApplicationServices.Application()
        Dim doc As Document = app.NewProjectDocument(Nothing)
        Dim uiapp As New UIApplication(app) With {.ActiveUIDocument = New UIDocument(doc)}
        RevitData.RevitCommandData = New ExternalCommandData(uiapp)
        Commons.ExtraPath = Path.GetDirectoryName(GetType(TALTANOR).Assembly.Location)  ' as Do_TALTANOR sets it
        RevitData.RevitType = 2
        RevitData.IsRevitOneBox = True
        GlobalClass.SystemType = 3
        MakeBuzaiForm.ConvertFlags = Enumerable.Repeat(True, [Enum].GetValues(GetType(MakeBuzaiForm.CheckIndex)).Length).ToList()
        RevitUtilsCommand.ChangeTopFCCs = New List(Of ElementId)
        RevitData.FoundationLinkList = New Dictionary(Of String, Element)
        Return doc
    End Function

    ''' <summary>
    ''' With every member kind, rebar and the clearing of the model off, Convert_new makes the job's
    ''' levels (with the ground level below 1FL and the drawing level at 0) and its grids, centred
    ''' on the origin and 2 m longer at each end, and nothing else; the closing log question is the
    ''' only message.
    ''' </summary>
    <Fact>
    Public Sub ConvertNewCreatesTheLevelsAndGridsOfTheJob()
        Assert.Equal(DialogResult.OK, ReadJob())
        Dim doc As Document = NewDocument()

        Assert.True(ConvertSR.Convert_new())

        Assert.Empty(errors)
        Assert.Single(messages)
        Dim levels As List(Of Level) = New FilteredElementCollector(doc).OfClass(GetType(Level)).Cast(Of Level)().OrderBy(Function(l) l.Elevation).ThenBy(Function(l) l.Name).ToList()
        Assert.Equal({RL.Zero, "1FL", RL.USYO, "2FL", "RFL"}, levels.Select(Function(l) l.Name))
        Assert.Equal({-150.0, 0, 0, 3500, 7000}, levels.Select(Function(l) Math.Round(l.Elevation * 304.8, 6)))

        Dim grids As List(Of Grid) = New FilteredElementCollector(doc).OfClass(GetType(Grid)).Cast(Of Grid)().ToList()
        Assert.Equal({"X1", "X2", "X3", "Y1", "Y2", "Y3"}, grids.Select(Function(g) g.Name))
        Dim ends As Func(Of Grid, Double()) = Function(g) {g.Curve.GetEndPoint(0).X, g.Curve.GetEndPoint(0).Y, g.Curve.GetEndPoint(1).X, g.Curve.GetEndPoint(1).Y}.Select(Function(v) Math.Round(v * 304.8, 6)).ToArray()
        Assert.Equal({-6000.0, -7000, -6000, 7000}, ends(grids(0)))
        Assert.Equal({6000.0, -7000, 6000, 7000}, ends(grids(2)))
        Assert.Equal({-8000.0, -5000, 8000, -5000}, ends(grids(3)))
        Assert.Equal({-8000.0, 5000, 8000, 5000}, ends(grids(5)))
        Assert.Empty(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).ToElements())
    End Sub

End Class
