Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.UI

''' <summary>
''' The commands behind the ribbon buttons, run as the host runs them: Execute with the stand-in's
''' ExternalCommandData. Message boxes are closed from a timer of their own message loop and their
''' caption and texts kept; the launcher, a process of its own, is ended by its id.
''' </summary>
<Collection("AddinSharedState")>
Public Class CommandTests

    Private Shared Function NewCommandData() As ExternalCommandData
        Dim app As New Autodesk.Revit.ApplicationServices.Application()
        Dim uiapp As New UIApplication(app) With {.ActiveUIDocument = New UIDocument(app.NewProjectDocument(Nothing))}
        Return New ExternalCommandData(uiapp)
    End Function

    ''' <summary>
    ''' Executes the command, closing each message box it shows; gives "caption: text" of each (the
    ''' text from Mono's MessageBoxForm, which draws it), and what the command threw.
    ''' </summary>
    Private Shared Function Run(ByVal command As IExternalCommand, ByRef result As Result, ByRef thrown As Exception) As List(Of String)
        Dim messages As New List(Of String)
        Using timer As New Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso x.GetType().Name.Contains("MessageBox")).ToList()
                                           messages.Add(f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                           f.Close()
                                       Next
                                   End Sub
            timer.Start()
            Try
                result = command.Execute(NewCommandData(), "", Nothing)
            Catch ex As Exception
                thrown = ex
            End Try
        End Using
        Return messages
    End Function

    ''' <summary>
    ''' With the file there the command hands it to Process.Start and shows nothing. Opening a
    ''' document is the desktop's part: under Mono without an opener Process.Start throws.
    ''' </summary>
    Private Shared Sub AssertOpensWithoutMessage(ByVal command As IExternalCommand)
        Dim result As Result = Result.Cancelled
        Dim thrown As Exception = Nothing
        Assert.Empty(Run(command, result, thrown))
        If thrown IsNot Nothing Then Assert.IsType(Of System.ComponentModel.Win32Exception)(thrown)
    End Sub

    ''' <summary>The command's one message box, "caption: text"; the command returns Succeeded (it sets no result).</summary>
    Private Shared Function MessageOf(ByVal command As IExternalCommand) As String
        Dim result As Result = Result.Cancelled
        Dim thrown As Exception = Nothing
        Dim messages As List(Of String) = Run(command, result, thrown)
        Assert.Null(thrown)
        Assert.Equal(Result.Succeeded, result)
        Return Assert.Single(messages)
    End Function

    ''' <summary>
    ''' The guide path is the add-in folder cut at its last backslash plus the guide's name: with no
    ''' backslash (a Linux path) it is relative to the current directory, here a new folder.
    ''' </summary>
    <Fact>
    Public Sub GuideShowsItsMessageWhenTheGuideFileIsMissingAndOpensItOtherwise()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "CommandTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim saved As String = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = folder
            Assert.Equal(Commons.YearFolderName & ": " & EncodedStringTable.DecodeAt10908Len44(), MessageOf(New Guide()))

            Dim guideFile As String = Path.Combine(folder, (EncodedStringTable.DecodeAt11252Len10() & EncodedStringTable.DecodeAt10910Len24()).Replace("\"c, "/"c))
            Directory.CreateDirectory(Path.GetDirectoryName(guideFile))
            File.WriteAllText(guideFile, "")
            AssertOpensWithoutMessage(New Guide())
        Finally
            Environment.CurrentDirectory = saved
            Directory.Delete(folder, True)
        End Try
    End Sub

    ''' <summary>
    ''' The table is looked for in My.Application.Info.DirectoryPath, here the add-in's folder, where
    ''' the build puts the shipped table: one line a family file that ships in Family (its kind, the
    ''' folder, and its name). For the missing case it is moved aside and put back.
    ''' </summary>
    <Fact>
    Public Sub TableInfoOpensTheTableAndShowsItsMessageWhenItIsMissing()
        Dim entry As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), GetType(TableInfo).Assembly)
        Dim tableFile As String = Path.GetDirectoryName(entry.Location) & EncodedStringTable.DecodeAt10598Len32()
        Assert.True(File.Exists(tableFile), tableFile)
        Dim families As String = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(entry.Location)), "Family")
        Assert.Equal(Directory.GetFiles(families, "*.rfa", SearchOption.AllDirectories).Select(Function(f) Path.GetFileName(Path.GetDirectoryName(f)) & "," & Path.GetFileNameWithoutExtension(f)).OrderBy(Function(x) x),
                     File.ReadAllLines(tableFile).Skip(1).OrderBy(Function(x) x))
        AssertOpensWithoutMessage(New TableInfo())

        File.Move(tableFile, tableFile & ".aside")
        Try
            Assert.Equal(Commons.YearFolderName & ": " & EncodedStringTable.DecodeAt10326Len52(), MessageOf(New TableInfo()))
        Finally
            File.Move(tableFile & ".aside", tableFile)
        End Try
    End Sub

    ''' <summary>The running process whose command line holds text (Linux /proc), or Nothing.</summary>
    Private Shared Function FindProcess(ByVal text As String) As Process
        For Each p As Process In Process.GetProcesses()
            Try
                If File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(text) Then Return p
            Catch ex As IOException
            Catch ex As UnauthorizedAccessException
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The main command starts the launcher with its check argument (holding the id it sends) and
    ''' waits. The launcher refuses here and waits on its dialog (the licence tool is not installed);
    ''' it is ended by its id, which gives an exit code without the id, as the refusal's 0 does. The
    ''' command then converts nothing, sets no licence flag, deletes its temp files and returns
    ''' Succeeded, as its code says.
    ''' </summary>
    <Fact>
    Public Sub TaltanorIsRefusedByTheLauncherAndEndsHavingDoneNothing()
        ' The temp folder a previous run leaves (other tests point it at folders since deleted).
        DoSIRCAD.GetExePath(GetType(TALTANOR).Assembly.Location)
        Dim leftover As String = DoSIRCAD.tempFolder & DoSIRCAD.ProjectTag & EncodedStringTable.ReadSettingFileName()
        File.WriteAllText(leftover, "")
        DoSIRCAD.ranstr = Nothing
        SCNPCheck.ADAMFlag = 0
        SCNPCheck.QuavoniaFlag = 0

        Dim result As Result = Result.Cancelled
        Dim failure As Exception = Nothing
        Dim worker As New Thread(Sub()
                                     Try
                                         result = New TALTANOR().Execute(NewCommandData(), "", Nothing)
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                 End Sub)
        worker.Start()

        Dim launcher As Process = Nothing
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do While launcher Is Nothing AndAlso worker.IsAlive AndAlso watch.Elapsed.TotalSeconds < 60
            Thread.Sleep(100)
            If DoSIRCAD.ranstr IsNot Nothing Then launcher = FindProcess(DoSIRCAD.ranstr)
        Loop
        Assert.NotNull(launcher)
        Dim commandLine As String = File.ReadAllText("/proc/" & launcher.Id & "/cmdline")
        Assert.Contains(Path.GetFileName(DoSIRCAD.newSCNPexepath), commandLine)
        Assert.Contains(EncodedStringTable.ScnpCheckArgument() & DoSIRCAD.ranstr, commandLine)
        Thread.Sleep(3000)
        Assert.True(Directory.Exists("/proc/" & launcher.Id), "the launcher ended without its dialog")
        Assert.True(worker.IsAlive, "the command did not wait for the launcher")
        launcher.Kill()

        Assert.True(worker.Join(30000), "the command did not end after the launcher")
        Assert.Null(failure)
        Assert.Equal(Result.Succeeded, result)
        Assert.Equal({0, 0}, {SCNPCheck.ADAMFlag, SCNPCheck.QuavoniaFlag})
        Assert.False(File.Exists(leftover), leftover)
    End Sub

End Class
