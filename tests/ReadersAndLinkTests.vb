Imports System.IO
Imports System.Text
Imports System.Threading.Tasks
Imports ALVINEX
Imports App.Resources

''' <summary>
''' The job readers (grids and levels, column rebar details) on small job files written here, and the
''' link helper's answers as the add-in reads them: the conversion options and the menu's action.
''' These tests share the add-in's Shared state (SIRCADdata, DoSIRCAD, SCNPCheck), so they run in one
''' collection, one after another.
''' </summary>
<Collection("AddinSharedState")>
Public Class ReadersAndLinkTests
    Implements IDisposable

    Private ReadOnly folders As New List(Of String)

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("LINK_ANSWERS", Nothing)
        For Each folder As String In folders
            Directory.Delete(folder, True)
        Next
    End Sub

#Region "Job folder and link helper"
    ''' <summary>A fresh folder set as the job's data folder, as Convert_SircadData sets it.</summary>
    Private Function NewJob() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ReadersAndLinkTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        folders.Add(folder)
        SIRCADdata.JobName = "Sample"
        SIRCADdata.JobDataPath = folder & EncodedStringTable.DecodeAt1072Len2()
        Return folder
    End Function

    ''' <summary>
    ''' Points the add-in at the link helper beside it, with its exchange files in a folder of this
    ''' test (Path.GetTempPath() is shared with every other run on the machine), and sets the
    ''' user's answers the helper gives.
    ''' </summary>
    Private Function StartLink(ByVal answers As String) As String
        DoSIRCAD.GetExePath(GetType(TALTANOR).Assembly.Location)
        DoSIRCAD.tempFolder = NewJob() & EncodedStringTable.DecodeAt1072Len2()
        Dim answerFile As String = DoSIRCAD.tempFolder & "answers.txt"
        If answers IsNot Nothing Then File.WriteAllText(answerFile, answers)
        Environment.SetEnvironmentVariable("LINK_ANSWERS", answerFile)
        SCNPCheck.QuavoniaFlag = 2
        Return answerFile
    End Function

    Private Shared Function MenuResultFile() As String
        Return DoSIRCAD.tempFolder & DoSIRCAD.ProjectTag & EncodedStringTable.NextMenuFileName()
    End Function

    Private Shared Function Options(ByVal ParamArray lines As Double()) As String
        Dim values(57) As Double
        Array.Copy(lines, values, lines.Length)
        Return "options=" & String.Join(",", values)
    End Function
#End Region

#Region "Binary job files"

    Friend Shared Sub WritePoint(ByVal w As BinaryWriter, ByVal x As Double, ByVal y As Double, ByVal z As Double)
        w.Write(x) : w.Write(y) : w.Write(z)
    End Sub

    ''' <summary>A solid of two points: PointNum, PointFlag, PointNot, the points.</summary>
    Private Shared Sub WriteSolid(ByVal w As BinaryWriter, ByVal z1 As Double, ByVal z2 As Double)
        w.Write(2S) : w.Write(0.0R) : w.Write(0S)
        WritePoint(w, 50, 50, z1)
        WritePoint(w, 50, 50, z2)
    End Sub

    ''' <summary>3 x 2 spans, one storey and a penthouse (three levels), the ground 150 below the first.</summary>
    Private Shared Sub WriteGridFile(ByVal fileName As String)
        ConversionTests.WriteGridFile(fileName, {0, 6000, 12000, 18000, 0, 7000, 14000, 0, 4000, 7000}, {1S, 3S, 2S, 1S, 0S, 1S, 1S},
                                      {"X1", "X2", "X3", "X4", "Y1", "Y2", "Y3", "1FL", "RFL", "PHRFL"})
    End Sub

    ''' <summary>
    ''' The head of a column detail file (layout in SIRCADReadHAI.DetailRead) with one detail: 32
    ''' bytes, the count, the mark C1, grid point X1/Y1 from level 1 to 2, the start point (0, 0, 0).
    ''' </summary>
    Friend Shared Sub WriteColumnDetailHead(ByVal w As BinaryWriter)
        w.Write(New Byte(31) {})
        w.Write(1)
        ConversionTests.WriteText(w, "C1")
        For Each v As Short In {1S, 1S, 1S, 0S, 1S, 1S, 2S}  ' StX StY StZ StO EnX EnY EnZ
            w.Write(v)
        Next
        WritePoint(w, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' One column C1 from level 1 to 2: a 600 x 700 section, a hoop block of D10 at 100, one main bar
    ''' D22, one side bar, no panel bars. Cut short after its start point when whole is False.
    ''' </summary>
    Private Shared Sub WriteColumnDetailFile(ByVal fileName As String, Optional ByVal whole As Boolean = True)
        Using w As New BinaryWriter(File.Create(fileName))
            WriteColumnDetailHead(w)
            If Not whole Then Return
            WritePoint(w, 0, 0, 3500)
            WritePoint(w, 1, 0, 0)
            WritePoint(w, 0, 1, 0)
            ConversionTests.WriteText(w, "RCSTA") : ConversionTests.WriteText(w, "") : ConversionTests.WriteText(w, "")
            w.Write(0S)                                 ' Maru
            w.Write(1S) : w.Write(600.0R) : w.Write(700.0R)
            For Each v As Short In {40S, 40S, 40S, 40S}  ' covers
                w.Write(v)
            Next
            w.Write(1S)                                 ' hoop blocks
            w.Write(0S)                                 ' no OrgData
            ConversionTests.WriteText(w, "D") : ConversionTests.WriteText(w, "10") : ConversionTests.WriteText(w, "SD295")
            For Each v As Short In {0S, 1S, 100S, 1S}    ' SpFlag Typ Pit HoopNum
                w.Write(v)
            Next
            WriteSolid(w, 100, 100)
            w.Write(1S)                                 ' main bars
            ConversionTests.WriteText(w, "D") : ConversionTests.WriteText(w, "22") : ConversionTests.WriteText(w, "SD345")
            WriteSolid(w, 0, 3500)
            WritePoint(w, 0, 0, 1)
            WritePoint(w, 0, 0, 0)
            For Each v As Short In {0S, 0S, 0S, 0S}      ' TeiBlockNum1 TeiBlockNum2 PlateFlg1 PlateFlg2
                w.Write(v)
            Next
            w.Write(1S)                                 ' side bars, set 1
            WritePoint(w, 0, 0, 0) : WritePoint(w, 0, 0, 3500) : WritePoint(w, 0, 13, 0)
            w.Write(0S)                                 ' set 2
            w.Write(0S)                                 ' panel blocks
        End Using
    End Sub
#End Region

#Region "Grid and level file (SIRCADReadKEI.ReadSpan)"
    <Fact>
    Public Sub ReadSpanReadsSpansGridsAndLevelsOfTheJob()
        NewJob()
        WriteGridFile(DataIO.ReadIn(EncodedStringTable.KeiSpanKey()))

        Assert.True(SIRCADReadKEI.ReadSpan())

        Assert.Equal({3, 2, 2}, {SIRCADdata.Nspx, SIRCADdata.Nspy, SIRCADdata.Nspz})
        Assert.Equal({"X1", "X2", "X3", "X4"}, SIRCADdata.Tnam.X.Skip(1))
        Assert.Equal({"Y1", "Y2", "Y3"}, SIRCADdata.Tnam.Y.Skip(1))
        Assert.Equal({"1FL", "RFL", "PHRFL"}, SIRCADdata.Tnam.Z.Skip(1))
        Assert.Equal(SIRCADdata.Tnam.Z, SIRCADdata.Tnam.ZOrigin)
        Assert.Equal({0.0, 6000, 12000, 18000}, SIRCADdata.BasicGrid.Xpos.Skip(1))
        Assert.Equal({0.0, 7000, 14000}, SIRCADdata.BasicGrid.Ypos.Skip(1))
        Assert.Equal({0.0, 4000, 7000}, SIRCADdata.BasicGrid.Zpos.Skip(1))
        Assert.Equal({18000.0, 14000.0}, {SIRCADdata.BasicAreaX, SIRCADdata.BasicAreaY})
        ' MakeLevelForm puts the ground at Zpos(1) - Z0level: the file's GL.
        Assert.Equal(-150.0, SIRCADdata.BasicGrid.Zpos(1) - SIRCADdata.Z0level)
        Assert.Equal(CSng(7000), SIRCADdata.Tjiku(4, 3, 3).Z)
    End Sub

    <Fact>
    Public Sub ReadSpanFailsOnAMissingOrCutShortFile()
        NewJob()
        Assert.False(SIRCADReadKEI.ReadSpan())

        Dim fileName As String = DataIO.ReadIn(EncodedStringTable.KeiSpanKey())
        WriteGridFile(fileName)
        Dim bytes As Byte() = File.ReadAllBytes(fileName)
        File.WriteAllBytes(fileName, bytes.Take(bytes.Length - 20).ToArray())
        Assert.False(SIRCADReadKEI.ReadSpan())
    End Sub
#End Region

#Region "Rebar detail files (SIRCADReadHAI.ReadDetailArrayNew)"
    <Fact>
    Public Sub ReadDetailArrayNewReadsTheColumnDetails()
        NewJob()
        WriteColumnDetailFile(DataIO.ReadIn(ScadDataPath.DetailCol))
        File.WriteAllLines(DataIO.ReadIn(ScadDataPath.Deatil3DTiku), {"16", "29", "3", "4", "5", "80"})

        Assert.True(SIRCADReadHAI.ReadDetailArrayNew())

        Assert.Equal(1L, SIRCADdata.Detail3DArrayNewNum_Col)
        With SIRCADdata.Detail3DArrayNew_Col(1)
            Assert.Equal("C1", .Fgo)
            Assert.Equal({1, 1, 2}, {.EnX, .EnY, .EnZ})
            Assert.Equal(3500.0, .EdPos.Z)
            Assert.Equal("RCSTA", .STA1)
            Assert.Equal(700.0, .Danmen(1).DD)
            Assert.Equal({"D", "10", "SD295"}, {.ObiAbara(1).HoopMark, .ObiAbara(1).Hoop, .ObiAbara(1).Mate})
            Assert.Equal(100, .ObiAbara(1).Pit)
            Assert.Empty(.ObiAbara(1).OrgData)
            Assert.Equal(100.0, .ObiAbara(1).HoopData(1).XYZ(2).Z)
            Assert.Equal("22", .Shukin(1).Tkei)
            Assert.Equal(3500.0, .Shukin(1).Main.XYZ(2).Z)
            Assert.Equal(1.0, .Shukin(1).Main.Vec.Z)
            Assert.Equal(13.0, .Fuku(1).Info_XYZ1(1).Y)
            Assert.Equal(0, .Fuku(1).Num2)
            Assert.Equal(0, .PanelBlockN)
        End With
    End Sub

    <Fact>
    Public Sub ReadDetailArrayNewNeedsAWholeDetailFileAndTheTikuSettings()
        NewJob()
        WriteColumnDetailFile(DataIO.ReadIn(ScadDataPath.DetailCol))
        Assert.False(SIRCADReadHAI.ReadDetailArrayNew())

        File.WriteAllLines(DataIO.ReadIn(ScadDataPath.Deatil3DTiku), {"16", "29", "3", "4", "5", "80"})
        WriteColumnDetailFile(DataIO.ReadIn(ScadDataPath.DetailCol), whole:=False)
        Assert.False(SIRCADReadHAI.ReadDetailArrayNew())
    End Sub
#End Region

#Region "Conversion options (DoSIRCAD.Do_ConvSetting)"
    <Fact>
    Public Sub DoConvSettingAppliesTheOptionLinesTheHelperWrote()
        ' Line 1 accepts, line 9 converts foundations, line 10 (0) leaves piles out, line 58 is the status.
        Dim lines(57) As Double
        lines(0) = 1 : lines(8) = 1 : lines(9) = 0 : lines(57) = 120
        StartLink(Options(lines))
        ConvertSIRCADSettingData.KisoFlag = False
        ConvertSIRCADSettingData.KuiFlag = True

        Assert.True(DoSIRCAD.Do_ConvSetting(SIRCADdata.JobDataPath))

        Assert.True(ConvertSIRCADSettingData.KisoFlag)
        Assert.False(ConvertSIRCADSettingData.KuiFlag)
        Assert.Equal(90, Commons.StatusCode)
    End Sub

    ''' <summary>
    ''' Options whose first line is 0 are rejected before any flag is applied, and Do_SIRCAD shows
    ''' the menu again (answered here with an unknown action, which ends the chain).
    ''' </summary>
    <Fact>
    Public Sub RejectedOptionsShowTheMenuAgain()
        Dim answerFile As String = StartLink(Nothing)
        File.WriteAllText(answerFile, "job=" & SIRCADdata.JobDataPath & vbLf & Options(0, 0, 0, 0, 0, 0, 0, 0, 1) & vbLf & "menu=99")
        ConvertSIRCADSettingData.KisoFlag = False

        Assert.False(DoSIRCAD.Do_SIRCAD(DoSIRCAD.dllFullPath))

        Assert.False(ConvertSIRCADSettingData.KisoFlag)
        Assert.Equal("99", File.ReadAllLines(MenuResultFile()).Last())
    End Sub
#End Region

#Region "Menu action dispatch (DoSIRCAD.ShowMenuForm)"
    <Fact>
    Public Sub ShowMenuFormDoesNothingForAnUnknownAction()
        StartLink("menu=99")
        GlobalClass.SSCtable = 5

        Assert.True(DoSIRCAD.ShowMenuForm())

        Assert.Equal("99", File.ReadAllLines(MenuResultFile()).Last())
        Assert.Equal(5, GlobalClass.SSCtable)
    End Sub

    <Fact>
    Public Sub ShowMenuFormGivesFalseWithoutAMenuToRead()
        StartLink(Nothing)
        Assert.False(DoSIRCAD.ShowMenuForm())

        ' The Quavonia edition has no helper menu: it is not started.
        StartLink("menu=99")
        SCNPCheck.QuavoniaFlag = 1
        Assert.False(DoSIRCAD.ShowMenuForm())
        Assert.False(File.Exists(MenuResultFile()))
    End Sub

    ''' <summary>
    ''' Convert (0) starts the job picker; with no job chosen the menu comes again, and the chain ends
    ''' when the user then picks another action (here an unknown one, once the first menu answer is out).
    ''' </summary>
    <Fact>
    Public Sub ShowMenuFormConvertWithoutAJobShowsTheMenuAgain()
        Dim answerFile As String = StartLink("menu=0")
        Dim menuFile As String = MenuResultFile()
        GlobalClass.SSCtable = 5
        Dim secondAnswer As Task = Task.Run(
            Sub()
                Dim waited As Integer = 0
                Do Until File.Exists(menuFile) OrElse waited > 60000
                    Threading.Thread.Sleep(10)
                    waited += 10
                Loop
                File.WriteAllText(answerFile, "menu=99")
            End Sub)

        Assert.True(DoSIRCAD.ShowMenuForm())
        secondAnswer.Wait()

        Assert.Equal(1, GlobalClass.SSCtable)  ' set by Do_SIRCAD before it starts the job picker
        Assert.Equal("99", File.ReadAllLines(menuFile).Last())
    End Sub
#End Region

End Class
