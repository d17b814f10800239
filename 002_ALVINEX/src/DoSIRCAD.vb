' Launches helper executables that sit beside the add-in, passes them file paths and flags on the
' command line, waits for each to exit, and reads their plain-text result files from a temp folder
' to decide what to do next. GetExePath must run first, because it fills the shared path fields
' that every other method builds on. Do_TALTANOR checks the licence helper's exit code, refreshes
' the user's INI files, then routes a menu choice to Do_SIRCAD or DoOption.Do_Option. Do_SIRCAD
' runs a link step and hands its job path to Convert_SircadData, which calls Do_ConvSetting to
' load option values into shared settings before its dialogs and ConvertSR.Convert_new.
' ShowMenuForm reruns the menu when a conversion cannot start, and InitializeTempEnvironment
' copies a source folder into a work folder and reloads tables from it.
Imports System.IO
Imports System.Windows.Forms
Imports App.Resources

''' <summary>
''' Every member is Shared, so all calls in the process share one set of paths, flags and modes held
''' in the fields below.
''' </summary>
Public Class DoSIRCAD

    ''' <summary>
    ''' Holds Commons.EncryptId of the random challenge id from the latest Do_TALTANOR run; it is
    ''' the text sent to the licence helper.
    ''' </summary>
    Public Shared ranstr As String
    ''' <summary>
    ''' The path given to GetExePath, kept so that Do_TALTANOR and ShowMenuForm can pass it on to
    ''' Do_SIRCAD and DoOption.Do_Option.
    ''' </summary>
    Public Shared dllFullPath As String
    ''' <summary>
    ''' Helper path built from the folder of dllpath, ProjectTag and LinkExeName; the link,
    ''' option-setting and menu runs all start this executable with different arguments.
    ''' </summary>
    Public Shared VBLnkpath As String
    Public Shared SCNPexepath As String
    ''' <summary>
    ''' Unlike the other helper paths, no ProjectTag is inserted before the file name; Do_TALTANOR
    ''' starts this one for the licence check.
    ''' </summary>
    Public Shared newSCNPexepath As String
    ''' <summary>
    ''' Set by GetExePath from Commons.GetTempDirectory and always given a trailing DecodeAt1072Len2
    ''' text, so file names can be appended to it directly.
    ''' </summary>
    Public Shared tempFolder As String '一時使用フォルダパス
    ''' <summary>
    ''' Built the same way as VBLnkpath, but ending in MenuFormExeName.
    ''' </summary>
    Public Shared MenuFormpath As String
    ''' <summary>
    ''' Masks tested against the helper's exit code in Do_TALTANOR. Each must stay a single distinct bit
    ''' below 65536, because the higher bits carry the echoed id.
    ''' </summary>
    Private Const FlagValid As Integer = 1
    Private Const FlagAdam As Integer = 2
    Private Const FlagBld As Integer = 4
    Private Const FlagBus As Integer = 8
    Private Const FlagCrea As Integer = 16
    Private Const FlagSs3 As Integer = 32
    ''' <summary>
    ''' When this bit is set, SCNPCheck.QuavoniaFlag becomes 1, which switches the menu, dialogs and
    ''' section tables to the Quavonia path everywhere in this class.
    ''' </summary>
    Private Const FlagQuavonia As Integer = 64
    ''' <summary>
    ''' Language value read from program settings in InitializeTempEnvironment, with
    ''' DefaultOptionText as the default, and written into the first line of the language file.
    ''' </summary>
    Public Shared LaFlg As String
    ''' <summary>
    ''' Prefix shared by the helper executable names and by every temp result file name, so the
    ''' add-in and its helpers agree on the same file names.
    ''' </summary>
    Friend Shared ProjectTag As String = EncodedStringTable.SharedFolderPrefix() & (2023).ToString()
    ''' <summary>
    ''' Difference selects the Quavonia exclude form and keeps the existing ConvertFlags; Normal,
    ''' All and Initial all share the value 0 and behave the same.
    ''' </summary>
    Friend Enum ConvertModeEnum As Integer
        Normal = 0
        Difference = 1
        ' Other names of Normal used by the callers.
        All = Normal
        Initial = Normal
    End Enum
    ''' <summary>
    ''' Do_TALTANOR resets this to Normal after each licence check; Convert_SircadData reads it
    ''' after the Quavonia difference form closes.
    ''' </summary>
    Friend Shared ConvertMode As ConvertModeEnum = ConvertModeEnum.Normal


    ''' <summary>
    ''' Each path is the folder part of dllpath plus a file name. InStrRev returns the position of
    ''' the last DecodeAt1072Len2 text, and Mid keeps everything up to and including it, so the
    ''' folder already ends with that text unless none was found; in that case FolderLocate is 0,
    ''' Mid gives an empty string, and the check only adds the text.
    ''' </summary>
    Public Shared Sub GetExePath(ByVal dllpath As String) '実行ファイルへのパス設定

        dllFullPath = dllpath
        ' Zero when dllpath contains no DecodeAt1072Len2 text; the same position is reused for all
        ' four executable paths below.
        Dim FolderLocate As Integer = InStrRev(dllpath, EncodedStringTable.DecodeAt1072Len2())
        Dim FolderPath As String = Mid(dllpath, 1, FolderLocate)

        VBLnkpath = FolderPath
        If Right(VBLnkpath, 1) <> EncodedStringTable.DecodeAt1072Len2() Then
            VBLnkpath &= EncodedStringTable.DecodeAt1072Len2()
        End If
        VBLnkpath = VBLnkpath & ProjectTag & EncodedStringTable.LinkExeName()

        SCNPexepath = Mid(dllpath, 1, FolderLocate)
        If Right(SCNPexepath, 1) <> EncodedStringTable.DecodeAt1072Len2() Then
            SCNPexepath &= EncodedStringTable.DecodeAt1072Len2()
        End If
        SCNPexepath = SCNPexepath & ProjectTag & EncodedStringTable.ScnpExeName()

        newSCNPexepath = Mid(dllpath, 1, FolderLocate)
        If Right(newSCNPexepath, 1) <> EncodedStringTable.DecodeAt1072Len2() Then
            newSCNPexepath &= EncodedStringTable.DecodeAt1072Len2()
        End If
        newSCNPexepath &= EncodedStringTable.NewScnpExeName()

        '一時使用フォルダへのパス
        tempFolder = Commons.GetTempDirectory()
        If Right(tempFolder, 1) <> EncodedStringTable.DecodeAt1072Len2() Then
            tempFolder &= EncodedStringTable.DecodeAt1072Len2()
        End If
        ' Copies the source files into the work folder and loads the part name map and size table,
        ' so those tables are ready before any menu or conversion runs.
        InitializeTempEnvironment()

        MenuFormpath = Mid(dllpath, 1, FolderLocate)
        If Right(MenuFormpath, 1) <> EncodedStringTable.DecodeAt1072Len2() Then
            MenuFormpath &= EncodedStringTable.DecodeAt1072Len2()
        End If
        MenuFormpath = MenuFormpath & ProjectTag & EncodedStringTable.MenuFormExeName()

    End Sub

    ''' <summary>
    ''' Runs the link helper, takes the last line of its result file as the job path, and passes it
    ''' to Convert_SircadData. When that file gives no line, or the option settings are cancelled,
    ''' it shows the menu again through ShowMenuForm and returns False; otherwise it returns True.
    ''' </summary>
    Public Shared Function Do_SIRCAD(ByVal dllpath As String) As Boolean

        Dim bl As Boolean = True

        ' Resets these two GlobalClass values before the helper runs, so a new run does not start
        ' from the previous run's state.
        GlobalClass.SircadConvFlag = 0
        GlobalClass.SSCtable = 1

        Dim SettingFile As String = ""
        SettingFile = tempFolder & ProjectTag & EncodedStringTable.LinkResultFileName()

        Dim wsl As Process
        ' The result file path is appended straight after LinkStartArgument. WaitForExit blocks
        ' until the helper closes, so the file is complete before it is read below.
        wsl = System.Diagnostics.Process.Start(VBLnkpath, EncodedStringTable.LinkStartArgument() & SettingFile)
        wsl.WaitForExit()
        wsl.Close()
        wsl.Dispose()

        Dim fn As Integer = 0
        Dim ret As String = ""

        Try
            ' A missing file leaves fn at 0, so FileOpen fails and the Catch runs; ret then stays
            ' empty and the Else branch below shows the menu again.
            If Dir(SettingFile, FileAttribute.Normal) <> "" Then
                fn = FreeFile()
            End If
            FileOpen(fn, SettingFile, OpenMode.Input)
            If fn > 0 Then
                ' Each LineInput overwrites ret, so only the last line of the file is used as the
                ' job path.
                Do Until EOF(fn)
                    ret = LineInput(fn)
                Loop
            End If

        Catch ex As Exception
            bl = False
        Finally
            ' Closes the file only when a file number was taken, so a missing file does not lead
            ' to a second error here.
            If fn > 0 Then
                FileClose(fn)
            End If
        End Try
        ' An empty result means the helper gave no job path, so the menu is shown again instead of
        ' converting.
        If Len(ret) > 0 Then
            ' Convert_SircadData returns False only when Do_ConvSetting fails; every cancel after
            ' that returns True, so cancelling a later dialog does not bring the menu back.
            If Convert_SircadData(ret, 0) = False Then
                ShowMenuForm()
                bl = False
            Else
                bl = True
            End If

        Else
            ShowMenuForm()
            bl = False
        End If

        Return bl

    End Function
    ''' <summary>
    ''' Loads option settings, then prepares the shared job data and MakeBuzaiForm lists, shows the
    ''' Quavonia dialogs when that edition is active, reads the data through ReadDataForm and runs
    ''' ConvertSR.Convert_new. It returns False only when Do_ConvSetting returns False; cancels, a
    ''' failed mapping-table load and completed conversions all return True.
    ''' </summary>
    Public Shared Function Convert_SircadData(ByVal JobPath As String, ByVal opID As Integer) As Boolean

        If Do_ConvSetting(JobPath) = False Then 'オプション設定実行
            Return False
        End If

        ' Logging begins only after the option settings have been accepted.
        Convertlog.Log.StartFunc()

        ' A failed mapping-table load ends the run with True, so Do_SIRCAD does not show the menu
        ' again.
        If Commons.LoadMappingTable() = False Then
            Return True
        End If

        'JOBフォルダへのファイルパスとフォルダ名をSIRCADdataへ格納する
        Dim FPsplit As Integer = InStrRev(JobPath, EncodedStringTable.DecodeAt1072Len2())
        Dim JobName As String = Mid(JobPath, FPsplit + 1)

        FPsplit = InStrRev(JobName, EncodedStringTable.DecodeAt74Len2())
        Dim JobFolder As String = Mid(JobName, 1, FPsplit - 1)
        SIRCADdata.JobName = JobFolder
        SIRCADdata.JobDataPath = JobPath
        ' The trailing DecodeAt1072Len2 text lets later code append file names straight onto
        ' JobDataPath.
        If Right(SIRCADdata.JobDataPath, 1) <> EncodedStringTable.DecodeAt1072Len2() Then SIRCADdata.JobDataPath &= EncodedStringTable.DecodeAt1072Len2()

        Dim i As Integer
        ' Brace candidates are cleared on every run, so none carry over from a previous job.
        MakeBuzaiForm.BraceCandidates = Nothing
        Dim DR As DialogResult

        ' DifferenceRows is created once, with seven empty inner lists, and then kept for later
        ' runs; this method never clears it.
        If MakeBuzaiForm.DifferenceRows Is Nothing Then
            MakeBuzaiForm.DifferenceRows = New List(Of List(Of String))(7)
            For i = 1 To 7
                MakeBuzaiForm.DifferenceRows.Add(New List(Of String))
            Next
        End If

        ' These three are cleared each run; LinkEntries and AltRecords are refilled below only on
        ' the Quavonia path, so other editions see Nothing.
        MakeBuzaiForm.HostEntries = Nothing
        MakeBuzaiForm.LinkEntries = Nothing
        MakeBuzaiForm.AltRecords = Nothing

        ' The settings form appears when any of RChaiFlag, RPhaiFlag, RGhaiFlag or RBhaiFlag is
        ' True, or when WWhaiFlag is True. Do_ConvSetting has just set these flags from the
        ' helper's file, and closing the form with anything but OK ends the run with True.
        If SCNPCheck.QuavoniaFlag = 1 Then
            '仮定断面情報（柱、大梁、小梁）に要素がない場合は、仮設定フォームを表示しない。
            If Not (ConvertSIRCADSettingData.RChaiFlag = False AndAlso
                ConvertSIRCADSettingData.RPhaiFlag = False AndAlso
                ConvertSIRCADSettingData.RGhaiFlag = False AndAlso
                ConvertSIRCADSettingData.RBhaiFlag = False) OrElse
                ConvertSIRCADSettingData.WWhaiFlag = True Then
                Dim M4 As Quavonia_SettingForm = New Quavonia_SettingForm
                If M4.ShowDialog() <> DialogResult.OK Then
                    Return True
                End If
            End If
            ' Section table for the Quavonia path. Equal-leg sizes come first, ordered by LegA
            ' then Thickness, then unequal-leg sizes ordered by LegA and LegB. It is rebuilt on
            ' every run, and other editions leave it Nothing.
            MakeBuzaiForm.LinkEntries = New List(Of Commons.AngleSection) From {
                     New Commons.AngleSection With {.LegA = 25.0R, .LegB = 25.0R, .Thickness = 3.0R, .RootRadius = 4.0R, .ToeRadius = 2.0R},
                     New Commons.AngleSection With {.LegA = 30.0R, .LegB = 30.0R, .Thickness = 3.0R, .RootRadius = 4.0R, .ToeRadius = 2.0R},
                     New Commons.AngleSection With {.LegA = 40.0R, .LegB = 40.0R, .Thickness = 3.0R, .RootRadius = 4.5R, .ToeRadius = 2.0R},
                     New Commons.AngleSection With {.LegA = 40.0R, .LegB = 40.0R, .Thickness = 5.0R, .RootRadius = 4.5R, .ToeRadius = 3.0R},
                     New Commons.AngleSection With {.LegA = 45.0R, .LegB = 45.0R, .Thickness = 4.0R, .RootRadius = 6.5R, .ToeRadius = 3.0R},
                     New Commons.AngleSection With {.LegA = 45.0R, .LegB = 45.0R, .Thickness = 5.0R, .RootRadius = 6.5R, .ToeRadius = 3.0R},
                     New Commons.AngleSection With {.LegA = 50.0R, .LegB = 50.0R, .Thickness = 4.0R, .RootRadius = 6.5R, .ToeRadius = 3.0R},
                     New Commons.AngleSection With {.LegA = 50.0R, .LegB = 50.0R, .Thickness = 5.0R, .RootRadius = 6.5R, .ToeRadius = 3.0R},
                     New Commons.AngleSection With {.LegA = 50.0R, .LegB = 50.0R, .Thickness = 6.0R, .RootRadius = 6.5R, .ToeRadius = 4.5R},
                     New Commons.AngleSection With {.LegA = 60.0R, .LegB = 60.0R, .Thickness = 4.0R, .RootRadius = 6.5R, .ToeRadius = 3.0R},
                     New Commons.AngleSection With {.LegA = 60.0R, .LegB = 60.0R, .Thickness = 5.0R, .RootRadius = 6.5R, .ToeRadius = 3.0R},
                     New Commons.AngleSection With {.LegA = 65.0R, .LegB = 65.0R, .Thickness = 5.0R, .RootRadius = 8.5R, .ToeRadius = 3.0R},
                     New Commons.AngleSection With {.LegA = 65.0R, .LegB = 65.0R, .Thickness = 6.0R, .RootRadius = 8.5R, .ToeRadius = 4.0R},
                     New Commons.AngleSection With {.LegA = 65.0R, .LegB = 65.0R, .Thickness = 8.0R, .RootRadius = 8.5R, .ToeRadius = 6.0R},
                     New Commons.AngleSection With {.LegA = 70.0R, .LegB = 70.0R, .Thickness = 6.0R, .RootRadius = 8.5R, .ToeRadius = 4.0R},
                     New Commons.AngleSection With {.LegA = 75.0R, .LegB = 75.0R, .Thickness = 6.0R, .RootRadius = 8.5R, .ToeRadius = 4.0R},
                     New Commons.AngleSection With {.LegA = 75.0R, .LegB = 75.0R, .Thickness = 9.0R, .RootRadius = 8.5R, .ToeRadius = 6.0R},
                     New Commons.AngleSection With {.LegA = 75.0R, .LegB = 75.0R, .Thickness = 12.0R, .RootRadius = 8.5R, .ToeRadius = 6.0R},
                     New Commons.AngleSection With {.LegA = 80.0R, .LegB = 80.0R, .Thickness = 6.0R, .RootRadius = 8.5R, .ToeRadius = 4.0R},
                     New Commons.AngleSection With {.LegA = 90.0R, .LegB = 90.0R, .Thickness = 6.0R, .RootRadius = 10.0R, .ToeRadius = 5.0R},
                     New Commons.AngleSection With {.LegA = 90.0R, .LegB = 90.0R, .Thickness = 7.0R, .RootRadius = 10.0R, .ToeRadius = 5.0R},
                     New Commons.AngleSection With {.LegA = 90.0R, .LegB = 90.0R, .Thickness = 10.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 90.0R, .LegB = 90.0R, .Thickness = 13.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 100.0R, .LegB = 100.0R, .Thickness = 7.0R, .RootRadius = 10.0R, .ToeRadius = 5.0R},
                     New Commons.AngleSection With {.LegA = 100.0R, .LegB = 100.0R, .Thickness = 10.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 100.0R, .LegB = 100.0R, .Thickness = 13.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 120.0R, .LegB = 120.0R, .Thickness = 8.0R, .RootRadius = 12.0R, .ToeRadius = 5.0R},
                     New Commons.AngleSection With {.LegA = 130.0R, .LegB = 130.0R, .Thickness = 9.0R, .RootRadius = 12.0R, .ToeRadius = 6.0R},
                     New Commons.AngleSection With {.LegA = 130.0R, .LegB = 130.0R, .Thickness = 12.0R, .RootRadius = 12.0R, .ToeRadius = 8.5R},
                     New Commons.AngleSection With {.LegA = 130.0R, .LegB = 130.0R, .Thickness = 15.0R, .RootRadius = 12.0R, .ToeRadius = 8.5R},
                     New Commons.AngleSection With {.LegA = 150.0R, .LegB = 150.0R, .Thickness = 12.0R, .RootRadius = 14.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 150.0R, .LegB = 150.0R, .Thickness = 15.0R, .RootRadius = 14.0R, .ToeRadius = 10.0R},
                     New Commons.AngleSection With {.LegA = 150.0R, .LegB = 150.0R, .Thickness = 19.0R, .RootRadius = 14.0R, .ToeRadius = 10.0R},
                     New Commons.AngleSection With {.LegA = 175.0R, .LegB = 175.0R, .Thickness = 12.0R, .RootRadius = 15.0R, .ToeRadius = 11.0R},
                     New Commons.AngleSection With {.LegA = 175.0R, .LegB = 175.0R, .Thickness = 15.0R, .RootRadius = 15.0R, .ToeRadius = 11.0R},
                     New Commons.AngleSection With {.LegA = 200.0R, .LegB = 200.0R, .Thickness = 15.0R, .RootRadius = 17.0R, .ToeRadius = 12.0R},
                     New Commons.AngleSection With {.LegA = 200.0R, .LegB = 200.0R, .Thickness = 20.0R, .RootRadius = 17.0R, .ToeRadius = 12.0R},
                     New Commons.AngleSection With {.LegA = 200.0R, .LegB = 200.0R, .Thickness = 25.0R, .RootRadius = 17.0R, .ToeRadius = 12.0R},
                     New Commons.AngleSection With {.LegA = 250.0R, .LegB = 250.0R, .Thickness = 25.0R, .RootRadius = 24.0R, .ToeRadius = 12.0R},
                     New Commons.AngleSection With {.LegA = 250.0R, .LegB = 250.0R, .Thickness = 35.0R, .RootRadius = 24.0R, .ToeRadius = 18.0R},
                     New Commons.AngleSection With {.LegA = 90.0R, .LegB = 75.0R, .Thickness = 9.0R, .RootRadius = 8.5R, .ToeRadius = 6.0R},
                     New Commons.AngleSection With {.LegA = 100.0R, .LegB = 75.0R, .Thickness = 7.0R, .RootRadius = 10.0R, .ToeRadius = 5.0R},
                     New Commons.AngleSection With {.LegA = 100.0R, .LegB = 75.0R, .Thickness = 10.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 125.0R, .LegB = 75.0R, .Thickness = 7.0R, .RootRadius = 10.0R, .ToeRadius = 5.0R},
                     New Commons.AngleSection With {.LegA = 125.0R, .LegB = 75.0R, .Thickness = 10.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 125.0R, .LegB = 75.0R, .Thickness = 13.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 125.0R, .LegB = 90.0R, .Thickness = 10.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 125.0R, .LegB = 90.0R, .Thickness = 13.0R, .RootRadius = 10.0R, .ToeRadius = 7.0R},
                     New Commons.AngleSection With {.LegA = 150.0R, .LegB = 90.0R, .Thickness = 9.0R, .RootRadius = 12.0R, .ToeRadius = 6.0R},
                     New Commons.AngleSection With {.LegA = 150.0R, .LegB = 90.0R, .Thickness = 12.0R, .RootRadius = 12.0R, .ToeRadius = 8.5R},
                     New Commons.AngleSection With {.LegA = 150.0R, .LegB = 100.0R, .Thickness = 9.0R, .RootRadius = 12.0R, .ToeRadius = 6.0R},
                     New Commons.AngleSection With {.LegA = 150.0R, .LegB = 100.0R, .Thickness = 12.0R, .RootRadius = 12.0R, .ToeRadius = 8.5R},
                     New Commons.AngleSection With {.LegA = 150.0R, .LegB = 100.0R, .Thickness = 15.0R, .RootRadius = 12.0R, .ToeRadius = 8.5R}}
            ' Ordered by Height, then by FlangeThickness. Like LinkEntries, it is filled only on
            ' the Quavonia path.
            MakeBuzaiForm.AltRecords = New List(Of Commons.HSection) From {
                     New Commons.HSection With {.Height = 75.0R, .FlangeWidth = 40.0R, .FlangeThickness = 5.0R, .WebThickness = 7.0R, .RootRadius = 8.0R, .ToeRadius = 4.0R},
                     New Commons.HSection With {.Height = 100.0R, .FlangeWidth = 50.0R, .FlangeThickness = 5.0R, .WebThickness = 7.5R, .RootRadius = 8.0R, .ToeRadius = 4.0R},
                     New Commons.HSection With {.Height = 125.0R, .FlangeWidth = 65.0R, .FlangeThickness = 6.0R, .WebThickness = 8.0R, .RootRadius = 8.0R, .ToeRadius = 4.0R},
                     New Commons.HSection With {.Height = 150.0R, .FlangeWidth = 75.0R, .FlangeThickness = 6.5R, .WebThickness = 10.0R, .RootRadius = 10.0R, .ToeRadius = 5.0R},
                     New Commons.HSection With {.Height = 150.0R, .FlangeWidth = 75.0R, .FlangeThickness = 9.0R, .WebThickness = 12.5R, .RootRadius = 15.0R, .ToeRadius = 7.5R},
                     New Commons.HSection With {.Height = 180.0R, .FlangeWidth = 75.0R, .FlangeThickness = 7.0R, .WebThickness = 10.5R, .RootRadius = 11.0R, .ToeRadius = 5.5R},
                     New Commons.HSection With {.Height = 200.0R, .FlangeWidth = 80.0R, .FlangeThickness = 7.5R, .WebThickness = 11.0R, .RootRadius = 12.0R, .ToeRadius = 6.0R},
                     New Commons.HSection With {.Height = 200.0R, .FlangeWidth = 90.0R, .FlangeThickness = 8.0R, .WebThickness = 13.5R, .RootRadius = 14.0R, .ToeRadius = 7.0R},
                     New Commons.HSection With {.Height = 250.0R, .FlangeWidth = 90.0R, .FlangeThickness = 9.0R, .WebThickness = 13.0R, .RootRadius = 14.0R, .ToeRadius = 7.0R},
                     New Commons.HSection With {.Height = 250.0R, .FlangeWidth = 90.0R, .FlangeThickness = 11.0R, .WebThickness = 14.5R, .RootRadius = 17.0R, .ToeRadius = 8.5R},
                     New Commons.HSection With {.Height = 300.0R, .FlangeWidth = 90.0R, .FlangeThickness = 9.0R, .WebThickness = 13.0R, .RootRadius = 14.0R, .ToeRadius = 7.0R},
                     New Commons.HSection With {.Height = 300.0R, .FlangeWidth = 90.0R, .FlangeThickness = 10.0R, .WebThickness = 15.5R, .RootRadius = 19.0R, .ToeRadius = 9.5R},
                     New Commons.HSection With {.Height = 300.0R, .FlangeWidth = 90.0R, .FlangeThickness = 12.0R, .WebThickness = 16.0R, .RootRadius = 19.0R, .ToeRadius = 9.5R},
                     New Commons.HSection With {.Height = 380.0R, .FlangeWidth = 100.0R, .FlangeThickness = 10.5R, .WebThickness = 16.0R, .RootRadius = 18.0R, .ToeRadius = 9.0R},
                     New Commons.HSection With {.Height = 380.0R, .FlangeWidth = 100.0R, .FlangeThickness = 13.0R, .WebThickness = 16.5R, .RootRadius = 18.0R, .ToeRadius = 9.0R},
                     New Commons.HSection With {.Height = 380.0R, .FlangeWidth = 100.0R, .FlangeThickness = 13.0R, .WebThickness = 20.0R, .RootRadius = 24.0R, .ToeRadius = 12.0R}}

        End If

        ' ConvertMode is read only after the difference form has closed with OK, and the exclude
        ' form is shown only in Difference mode.
        If SCNPCheck.QuavoniaFlag = 1 Then
            Dim ss As Quavonia_SabunForm = New Quavonia_SabunForm
            If ss.ShowDialog() <> DialogResult.OK Then Return True

            If ConvertMode = ConvertModeEnum.Difference Then
                Dim s2 As Quavonia_ExcludeForm = New Quavonia_ExcludeForm
                If s2.ShowDialog() <> DialogResult.OK Then Return True
            End If
        Else
            ' Editions other than Quavonia always clear IsLastFlagSet before conversion.
            MakeBuzaiForm.IsLastFlagSet = False
        End If

        ' Outside Quavonia difference mode every check item is converted: one True per CheckIndex
        ' member, so 12 members give indexes 0 to 11. In difference mode ConvertFlags is left as
        ' it stands.
        If SCNPCheck.QuavoniaFlag <> 1 OrElse ConvertMode <> ConvertModeEnum.Difference Then
            MakeBuzaiForm.ConvertFlags = New List(Of Boolean)
            Dim j As Integer = [Enum].GetValues(GetType(MakeBuzaiForm.CheckIndex)).Length - 1
            For i = 0 To j
                MakeBuzaiForm.ConvertFlags.Add(True)
            Next
        End If

        ' Only Quavonia asks for confirmation; answering No ends the run with True before any data
        ' is read.
        If SCNPCheck.QuavoniaFlag = 1 Then
            If MessageBox.Show(EncodedStringTable.ConvertConfirmMessage(),
                             Commons.AddinFolderName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Return True
            End If
        End If

        ' The shared job data is reset only after every dialog has been accepted, right before
        ' ReadDataForm runs.
        SIRCADdata.Init()
        ' A new empty list on each run, so element ids collected during the previous conversion
        ' are not reused.
        RevitUtilsCommand.ChangeTopFCCs = New List(Of Autodesk.Revit.DB.ElementId)

        DR = System.Windows.Forms.DialogResult.Abort
        ' Any result other than OK disposes the form and ends the run with True, without
        ' converting.
        Dim mb As New ReadDataForm
        DR = mb.ShowDialog()
        If DR <> System.Windows.Forms.DialogResult.OK Then
            mb.Dispose()
            Return True
        End If

        mb.Dispose()
        mb = Nothing

        ' A fresh dictionary is created before conversion, so foundation links from an earlier run
        ' are not reused.
        RevitData.FoundationLinkList = New Dictionary(Of String, Autodesk.Revit.DB.Element)
        'Revitの下地を作成する
        Dim retConv As Boolean = ConvertSR.Convert_new()

        ' Temp files are removed after conversion, whatever Convert_new returned.
        Commons.CleanupTempFiles()
        Dim ReadOkFlg As Boolean = True
        Return True
    End Function

    ''' <summary>
    ''' Starts the option-setting helper, reads one number per line from its result file into ret,
    ''' deletes the file and copies the numbers into ConvertSIRCADSettingData and SIRCADdata. It
    ''' returns False when the first value is 0, or when the family check below fails, and True
    ''' after all settings have been applied and saved.
    ''' </summary>
    Public Shared Function Do_ConvSetting(ByVal JobPath As String) As Boolean

        Dim SettingFile As String = tempFolder & ProjectTag & EncodedStringTable.ConvSettingFileName()
        Dim SCNPFile As String

        ' The work folder is copied again and its tables reloaded on every call, so the helper
        ' sees the current source files and language setting.
        InitializeTempEnvironment()

        Dim wsl As Process

        Dim tmpRevitType As String

        tmpRevitType = RevitData.RevitType.ToString

        ' Quavonia passes SettingFileNextFolder as the last argument; other editions pass
        ' DefaultOptionText.
        SCNPFile = If(SCNPCheck.QuavoniaFlag = 1, EncodedStringTable.SettingFileNextFolder(), EncodedStringTable.DefaultOptionText())
        ' Arguments are ConvSettingArgument, the result file path, the job path and the Revit
        ' type, joined by DecodeAt3476Len2 text, then DecodeText178 text and SCNPFile.
        wsl = System.Diagnostics.Process.Start(VBLnkpath, EncodedStringTable.ConvSettingArgument() & SettingFile & EncodedStringTable.DecodeAt3476Len2() & JobPath & EncodedStringTable.DecodeAt3476Len2() & tmpRevitType & EncodedStringTable.DecodeText178() & SCNPFile)
        wsl.WaitForExit()
        wsl.Close()
        wsl.Dispose()

        Dim fn As Integer = 0
        ' Indexes run from 0 to 58. cnt is raised before each store, so the first line goes to
        ' ret(1) and index 0 is never filled; a file of 58 lines fills indexes 1 to 58.
        Dim ret(58) As Double
        Dim cnt As Integer = 0

        Dim fileRead As Boolean = False
        ' Finally sets fileRead on every path, so the body runs once. A line that CDbl cannot
        ' parse stops reading, keeps the values already stored and leaves the rest at 0.
        Do
            Try
                If Dir(SettingFile, FileAttribute.Normal) <> "" Then
                    fn = FreeFile()
                End If
                FileOpen(fn, SettingFile, OpenMode.Input)
                If fn > 0 Then
                    Do Until EOF(fn)
                        cnt += 1
                        ret(cnt) = CDbl(LineInput(fn))
                    Loop
                End If
            Catch ex As Exception
            Finally
                If fn > 0 Then
                    FileClose(fn)
                End If
                fileRead = True
            End Try

        Loop Until fileRead = True
        ' File.Delete raises no error for a missing file; removing the result here means a later
        ' run cannot read old values.
        File.Delete(SettingFile)

        ' A missing or empty result file leaves ret(1) at 0, which is treated like a cancel and
        ' returns False.
        Dim bl_check As Double = ret(1)
        If bl_check = 0.0 Then
            Return False
        End If

        ' Every flag returns to its default before the file's values are applied, so settings from
        ' an earlier run do not persist; ConvAllSkeleton alone defaults to True.
        TALTANORFormatStructure.SettingData.Initialize()
        ConvertSIRCADSettingData.KisoFlag = False
        ConvertSIRCADSettingData.KuiFlag = False
        ConvertSIRCADSettingData.KuiKisoGroupFlag = False
        ConvertSIRCADSettingData.RChaiFlag = False
        ConvertSIRCADSettingData.RPhaiFlag = False
        ConvertSIRCADSettingData.SChaiFlag = False
        ConvertSIRCADSettingData.SPhaiFlag = False
        ConvertSIRCADSettingData.RGhaiFlag = False
        ConvertSIRCADSettingData.RBhaiFlag = False
        ConvertSIRCADSettingData.SGhaiFlag = False
        ConvertSIRCADSettingData.SBhaiFlag = False
        ConvertSIRCADSettingData.SLhaiFlag = False
        ConvertSIRCADSettingData.VBhaiFlag = False
        ConvertSIRCADSettingData.BchaiFlag = False
        ConvertSIRCADSettingData.WWhaiFlag = False
        ConvertSIRCADSettingData.OOhaiFlag = False
        ConvertSIRCADSettingData.PolyParam1 = False
        ConvertSIRCADSettingData.PolyParam2 = False
        ConvertSIRCADSettingData.PolyParam3 = False
        ConvertSIRCADSettingData.PolyParam4 = False
        ConvertSIRCADSettingData.DeleteRevitModelFlag = False
        SIRCADdata.ConvRebar = False
        SIRCADdata.ConvAllRebar = False
        SIRCADdata.ConvAllSkeleton = True

        SIRCADdata.ConvSumupFlag = False

        SIRCADdata.OriSetFlg = False

        SIRCADdata.Chk_RebarCol = False '柱
        SIRCADdata.Chk_RebarObi = False '帯筋
        SIRCADdata.Chk_RebarGir = False '小梁
        SIRCADdata.Chk_RebarAba = False '床優先
        SIRCADdata.Chk_RebarH_G = False '補助小梁
        SIRCADdata.Chk_RebarH_A = False '補助床優先

        SIRCADdata.Chk_RebarKis = False '基礎梁
        SIRCADdata.Chk_RebarKui = False '杭

        SIRCADdata.Detail3DArrayNewNum_Col = 0L
        SIRCADdata.Detail3DArrayNewNum_Gir = 0L
        SIRCADdata.Detail3DArrayNewNum_Kis = 0L
        SIRCADdata.Detail3DArrayNewNum_Kui = 0L

        ' FamilyPath is the parent of the add-in's folder, given a trailing DecodeAt1072Len2 text,
        ' plus FamilyFolderName.
        SIRCADdata.FamilyPath = RevitSupport.AppServices.Application.Info.DirectoryPath
        SIRCADdata.FamilyPath = RevitSupport.AppServices.Computer.FileSystem.GetParentPath(SIRCADdata.FamilyPath)
        If Right(SIRCADdata.FamilyPath, 1) <> EncodedStringTable.DecodeAt1072Len2() Then SIRCADdata.FamilyPath &= EncodedStringTable.DecodeAt1072Len2()
        SIRCADdata.FamilyPath &= EncodedStringTable.FamilyFolderName()

        ' Set back to True only when the family check below fails.
        Commons.SizeTableLoaded = False

        ' ret(33) also turns on ConvRebar further down; when it is 1, CheckRevitFamilies must
        ' pass, or the method returns False before any flag below is set.
        If ret(33) = 1 Then
            If Commons.CheckRevitFamilies() = False Then
                Commons.SizeTableLoaded = True
                Return False
            End If
        End If
        ' Placeholder value; ret(58) replaces it near the end of this method.
        Commons.StatusCode = 1
        ' Each flag turns on only for the exact value 1; any other value, such as 2 or 0.5, leaves
        ' it False.
        If ret(9) = 1 Then
            ConvertSIRCADSettingData.KisoFlag = True
        End If
        If ret(10) = 1 Then
            ConvertSIRCADSettingData.KuiFlag = True
        End If
        If ret(11) = 1 Then
            ConvertSIRCADSettingData.KuiKisoGroupFlag = True
        End If

        If ret(12) = 1 Then
            ConvertSIRCADSettingData.RChaiFlag = True
        End If
        If ret(13) = 1 Then
            ConvertSIRCADSettingData.RPhaiFlag = True
        End If
        If ret(14) = 1 Then
            ConvertSIRCADSettingData.SChaiFlag = True
        End If
        If ret(15) = 1 Then
            ConvertSIRCADSettingData.SPhaiFlag = True
        End If
        If ret(16) = 1 Then
            ConvertSIRCADSettingData.RGhaiFlag = True
        End If
        If ret(17) = 1 Then
            ConvertSIRCADSettingData.RBhaiFlag = True
        End If
        If ret(18) = 1 Then
            ConvertSIRCADSettingData.SGhaiFlag = True
        End If
        If ret(19) = 1 Then
            ConvertSIRCADSettingData.SBhaiFlag = True
        End If
        If ret(20) = 1 Then
            ConvertSIRCADSettingData.SLhaiFlag = True
        End If
        If ret(21) = 1 Then
            ConvertSIRCADSettingData.VBhaiFlag = True
        End If
        If ret(22) = 1 Then
            ConvertSIRCADSettingData.BchaiFlag = True
        End If
        If ret(23) = 1 Then
            ConvertSIRCADSettingData.WWhaiFlag = True
        End If
        If ret(24) = 1 Then
            ConvertSIRCADSettingData.OOhaiFlag = True
        End If
        If ret(25) = 1 Then
            ConvertSIRCADSettingData.PolyParam1 = True
        End If
        If ret(26) = 1 Then
            ConvertSIRCADSettingData.PolyParam2 = True
        End If
        If ret(27) = 1 Then
            ConvertSIRCADSettingData.PolyParam3 = True
        End If
        If ret(28) = 1 Then
            ConvertSIRCADSettingData.PolyParam4 = True
        End If

        ' CShort rounds to the nearest whole number, with halves going to the even one, so 2.5
        ' becomes 2; a value outside the Short range throws.
        SIRCADdata.PinAkiSunpo = CShort(ret(29))
        If ret(30) = 1 Then
            ConvertSIRCADSettingData.DeleteRevitModelFlag = True
        End If

        If ret(33) = 1 Then
            SIRCADdata.ConvRebar = True
        End If

        If ret(36) = 1 Then
            SIRCADdata.ConvAllRebar = True
        End If
        ' CInt rounds the same way, so 3.5 becomes 4 and 2.5 becomes 2; these six values are saved
        ' to program settings at the end.
        SIRCADdata.ConvTekinXs = CInt(ret(37))
        SIRCADdata.ConvTekinYs = CInt(ret(38))
        SIRCADdata.ConvTekinZs = CInt(ret(39))
        SIRCADdata.ConvTekinXe = CInt(ret(40))
        SIRCADdata.ConvTekinYe = CInt(ret(41))
        SIRCADdata.ConvTekinZe = CInt(ret(42))

        ' Inverted flag: the value 1 turns ConvAllSkeleton off.
        If ret(43) = 1 Then
            SIRCADdata.ConvAllSkeleton = False
        End If

        If ret(44) = 1 Then
            SIRCADdata.Chk_RebarCol = True '柱
        End If
        If ret(45) = 1 Then
            SIRCADdata.Chk_RebarObi = True '帯筋
        End If
        If ret(46) = 1 Then
            SIRCADdata.Chk_RebarGir = True '小梁
        End If
        If ret(47) = 1 Then
            SIRCADdata.Chk_RebarAba = True '床優先
        End If
        If ret(48) = 1 Then
            SIRCADdata.Chk_RebarH_G = True '補助小梁
        End If
        If ret(49) = 1 Then
            SIRCADdata.Chk_RebarH_A = True '補助床優先
        End If
        If ret(50) = 1 Then
            SIRCADdata.ConvSumupFlag = True
        End If

        ' CByte accepts 0 to 255 after rounding; anything outside that range throws.
        SIRCADdata.GShukinGRP = CByte(ret(51))
        SIRCADdata.AddFloorNum = CByte(ret(52))

        If ret(53) = 1 Then
            SIRCADdata.OriSetFlg = True
        End If
        SIRCADdata.SetOriX = ret(54)
        SIRCADdata.SetOriY = ret(55)

        If ret(56) = 1 Then
            SIRCADdata.Chk_RebarKis = True '基礎梁
        End If

        If ret(57) = 1 Then
            SIRCADdata.Chk_RebarKui = True '杭
        End If
        ' Clamped to the range 0 to 90: for example 120 becomes 90 and -3 becomes 0.
        Commons.StatusCode = CInt(ret(58))
        If Commons.StatusCode < 0 Then
            Commons.StatusCode = 0
        ElseIf Commons.StatusCode > 90 Then
            Commons.StatusCode = 90
        End If

        ' Quavonia always uses 0, whatever the helper returned.
        If SCNPCheck.QuavoniaFlag = 1 Then
            SIRCADdata.PinAkiSunpo = 0
        End If

        ' SaveSetting stores each value under the YearFolderName application and the
        ' DecodeAt13312Len22 section of the user's program settings, so the values are kept
        ' between sessions.
        SaveSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.ConvTekinXsKey(), CStr(SIRCADdata.ConvTekinXs))
        SaveSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.ConvTekinXeKey(), CStr(SIRCADdata.ConvTekinXe))
        SaveSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.ConvTekinYsKey(), CStr(SIRCADdata.ConvTekinYs))
        SaveSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.ConvTekinYeKey(), CStr(SIRCADdata.ConvTekinYe))
        SaveSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.ConvTekinZsKey(), CStr(SIRCADdata.ConvTekinZs))
        SaveSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.ConvTekinZeKey(), CStr(SIRCADdata.ConvTekinZe))

        Return True
    End Function

    ''' <summary>
    ''' Checks the licence helper's exit code, sets the SCNPCheck edition flags, empties the shared
    ''' year folder, refreshes the user's INI files, then gets a menu choice and routes it. It
    ''' returns False only when the id check or the valid bit fails; every cancel, read error or
    ''' finished choice returns True.
    ''' </summary>
    Public Shared Function Do_TALTANOR() As Boolean

        Dim bl As Boolean = True

        Dim SCNPFile As String = ""
        Dim SettingFile As String = ""
        Dim SettingFile1 As String = ""
        Dim test2 As Integer

        Dim rb As New Random()
        ' Random.Next with an upper bound of 32767 gives 1 to 32766, which fits in 16 bits. The
        ' largest id shifted left 16 places, plus every flag bit, still fits in a positive
        ' Integer, so shifting right recovers the id.
        Dim coid As Integer = rb.Next(1, 32767)

        ranstr = Commons.EncryptId(coid)

        Dim ldd As ProcessStartInfo = New ProcessStartInfo()
        ldd.FileName = newSCNPexepath
        ' Arguments are ScnpCheckArgument, the encrypted id, ArgumentSeparator and this assembly's
        ' version.
        ldd.Arguments = EncodedStringTable.ScnpCheckArgument() & ranstr & EncodedStringTable.ArgumentSeparator() & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()

        Dim pro = System.Diagnostics.Process.Start(ldd)
        pro.WaitForExit()
        Dim kam = pro.ExitCode
        pro.Close()
        pro.Dispose()
        ' The helper echoes the challenge id in the upper 16 bits of its exit code and sets the
        ' licence bits in the lower ones. Example: id 1234 with FlagValid and FlagQuavonia gives
        ' 1234 * 65536 + 65 = 80871489, and shifting right by 16 gives 1234 back.
        Dim returnedId As Integer = kam >> 16

        If returnedId <> coid Then
            Return False
        End If
        If (kam And FlagValid) <> 1 Then
            Return False
        End If


        ' The value 2 means a module is not licensed; each flag becomes 1 only when its bit is
        ' set. The menu helper receives BLD, BUS, CREA and SS3 as this text.
        SCNPCheck.ADAMFlag = 2
        SCNPCheck.BLDFlag = 2
        SCNPCheck.BUSFlag = 2
        SCNPCheck.CREAFlag = 2
        SCNPCheck.SS3Flag = 2
        SCNPCheck.QuavoniaFlag = 2

        If (kam And FlagAdam) <> 0 Then
            SCNPCheck.ADAMFlag = 1
        End If
        If (kam And FlagBld) <> 0 Then
            SCNPCheck.BLDFlag = 1
        End If
        If (kam And FlagBus) <> 0 Then
            SCNPCheck.BUSFlag = 1
        End If
        If (kam And FlagCrea) <> 0 Then
            SCNPCheck.CREAFlag = 1
        End If

        If (kam And FlagSs3) <> 0 Then
            SCNPCheck.SS3Flag = 1
        End If
        If (kam And FlagQuavonia) <> 0 Then
            SCNPCheck.QuavoniaFlag = 1
        End If
        ' Every licence check starts conversion in Normal mode.
        ConvertMode = ConvertModeEnum.Normal

        SCNPFile = tempFolder & ProjectTag & EncodedStringTable.ReadSettingFileName()

        SettingFile = tempFolder & ProjectTag & EncodedStringTable.NextMenuFileName()
        SettingFile1 = tempFolder & ProjectTag & EncodedStringTable.MenuSettingFileName()

        Try
            Dim setdirectry As String = ""
            ' The year folder inside tempFolder is emptied when it exists, keeping the folder
            ' itself, or created when it does not; any error here is ignored.
            setdirectry = tempFolder & EncodedStringTable.DecodeAt1072Len2() & Commons.YearFolderName & EncodedStringTable.DecodeAt1072Len2()

            If IO.Directory.Exists(setdirectry) = True Then

                DeleteAllDirectory(setdirectry)

            Else

                'フォルダが存在しない場合は、フォルダを作成する
                IO.Directory.CreateDirectory(setdirectry)

            End If

        Catch

        End Try

        'INIファイルがあるか
        Dim ini_P As Boolean = False
        Dim ini_M As Boolean = False

        ' BasePath is the user's application data folder plus AppDataFolderSeparator, YearDataName
        ' and a trailing DecodeAt1072Len2 text.
        Commons.BasePath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Commons.BasePath = Commons.BasePath & EncodedStringTable.AppDataFolderSeparator() & Commons.YearDataName & EncodedStringTable.DecodeAt1072Len2()
        ' ExtraPath is the folder holding this assembly; its parent holds the default INI files
        ' copied below.
        Commons.ExtraPath = System.Reflection.Assembly.GetExecutingAssembly().Location
        Commons.ExtraPath = Commons.ExtraPath.Substring(0, Commons.ExtraPath.LastIndexOf(EncodedStringTable.DecodeAt1072Len2()))
        ' ini_P means the INI files must be copied in, and ini_M means the old ones must first be
        ' moved to backups. When either file is missing, only the missing files are copied and
        ' nothing is backed up.
        If IO.File.Exists(Commons.BasePath & EncodedStringTable.BaseIniFileName()) = False OrElse
           IO.File.Exists(Commons.BasePath & EncodedStringTable.ParamIniFileName()) = False Then
            ini_P = True
        Else

            ' Skips the first line, then looks for a line whose first comma field contains
            ' VersionKeyPrefix and reads its second field. For example, a second field of 5 gives
            ' prefx 5, which is below 6 and so triggers backup and reset. No matching line, or an
            ' unparsable field, leaves prefx at 6; a matching line without a comma throws, and the
            ' Catch keeps prefx as it was.
            Dim fs As New FileStream(Commons.BasePath & EncodedStringTable.BaseIniFileName(), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim sr As TextReader = New StreamReader(fs, System.Text.Encoding.GetEncoding(EncodedStringTable.IniEncodingName()))
            Dim resetini As Boolean = True
            Dim prefx As Integer = 6
            Dim readLine As String
            Try
                sr.ReadLine()
                While sr.Peek() >= 0

                    readLine = sr.ReadLine().Trim()
                    Dim itemstr As String() = readLine.Split(","c)

                    If itemstr(0).Contains(EncodedStringTable.VersionKeyPrefix()) Then
                        Dim prefix As Integer = 1

                        If Integer.TryParse(itemstr(1), prefix) Then
                            prefx = prefix
                            Exit While
                        End If

                    End If
                End While
            Catch ex As Exception
            Finally
                fs.Close()
                sr.Close()
            End Try

            ' Only a version number below 6 resets the files; 6 or more keeps the user's files as
            ' they are.
            If prefx < 6 Then
                ini_P = True
                ini_M = True
            End If

        End If

        If ini_P = True Then
            Try
                If Not IO.Directory.Exists(Commons.BasePath) Then IO.Directory.CreateDirectory(Commons.BasePath)
                ' Default INI files are taken from paths under the parent of the assembly's
                ' folder.
                Dim sourceBaseIni As String = IO.Directory.GetParent(Commons.ExtraPath).ToString() & EncodedStringTable.DefaultBaseIniPath()
                Dim sourceParamIni As String = IO.Directory.GetParent(Commons.ExtraPath).ToString() & EncodedStringTable.DefaultParamIniPath()
                Dim paramIni As String = Commons.BasePath & EncodedStringTable.ParamIniFileName()
                If ini_M Then
                    ' Backup names contain today's date in BackupDateFormat. File.Move throws when
                    ' a backup of that name already exists, and the Catch then skips the copies
                    ' below as well.
                    Dim backupBaseIni As String = Commons.BasePath & EncodedStringTable.BackupPrefix() & DateTime.Today.ToString(EncodedStringTable.BackupDateFormat()) & EncodedStringTable.BaseBackupSuffix()
                    Dim backupParamIni As String = Commons.BasePath & EncodedStringTable.BackupPrefix() & DateTime.Today.ToString(EncodedStringTable.BackupDateFormat()) & EncodedStringTable.ParamBackupSuffix()
                    IO.File.Move(Commons.BasePath & EncodedStringTable.BaseIniFileName(), backupBaseIni)
                    IO.File.Move(Commons.BasePath & EncodedStringTable.ParamIniFileName(), backupParamIni)
                    ' Tells the user that the files were reset, naming version 6 and the new
                    ' parameter INI path.
                    Dim resetMessage As String = EncodedStringTable.ResetMessageStart() & (6).ToString() & EncodedStringTable.ResetMessageMiddle() & paramIni & EncodedStringTable.ResetMessageEnd()
                    MessageBox.Show(resetMessage, Commons.YearFolderName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
                ' Copies only when the target is absent, which after the moves above is always
                ' true for both files.
                If Not IO.File.Exists(Commons.BasePath & EncodedStringTable.BaseIniFileName()) Then IO.File.Copy(sourceBaseIni, Commons.BasePath & EncodedStringTable.BaseIniFileName())
                If Not IO.File.Exists(Commons.BasePath & EncodedStringTable.ParamIniFileName()) Then IO.File.Copy(sourceParamIni, Commons.BasePath & EncodedStringTable.ParamIniFileName())
            Catch ex As Exception
            End Try
        End If

        ' Quavonia uses its own menu form and always continues with conversion (test2 = 0). Other
        ' editions run the helper menu and read the choice from SettingFile.
        If SCNPCheck.QuavoniaFlag = 1 Then
            ' Closing the Quavonia menu with anything but OK returns True without converting.
            Dim m3 As Quavonia_MenuForm = New Quavonia_MenuForm
            If m3.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
                Return bl
            End If
            test2 = 0

        Else

            Dim WSLOpen4 As System.Diagnostics.Process
            ' Menu arguments are MenuArgument, the SCNPFile path and the BLD, BUS, CREA and SS3
            ' flags, each as 1 or 2 and separated by DecodeAt3476Len2 text.
            WSLOpen4 = System.Diagnostics.Process.Start(VBLnkpath, EncodedStringTable.MenuArgument() & SCNPFile & EncodedStringTable.DecodeAt3476Len2() & CStr(SCNPCheck.BLDFlag) & EncodedStringTable.DecodeAt3476Len2() & CStr(SCNPCheck.BUSFlag) & EncodedStringTable.DecodeAt3476Len2() & CStr(SCNPCheck.CREAFlag) & EncodedStringTable.DecodeAt3476Len2() & CStr(SCNPCheck.SS3Flag))
            WSLOpen4.WaitForExit()
            WSLOpen4.Close()
            WSLOpen4.Dispose()

            Dim fn As Integer = 0
            Dim ret(50) As Double
            Dim cnt As Integer = 0

            Dim fileRead As Boolean = False
            ' The last line of SettingFile becomes the menu choice; any read or parse error
            ' returns True without routing anything.
            Do
                Try

                    If Dir(SettingFile, FileAttribute.Normal) <> "" Then
                        fn = FreeFile()
                    End If
                    FileOpen(fn, SettingFile, OpenMode.Input)
                    If fn > 0 Then
                        Do Until EOF(fn)
                            test2 = CInt(LineInput(fn))
                        Loop
                    End If
                Catch ex As Exception
                    Return bl
                Finally
                    If fn > 0 Then
                        FileClose(fn)
                    End If
                    fileRead = True
                End Try

            Loop Until fileRead = True
        End If

        ' 0 starts a conversion, 1 to 6 and 22 go to DoOption.Do_Option with that code, and any
        ' other value does nothing. The called method's result does not change this method's
        ' return value.
        Select Case test2

            Case 0

                If Do_SIRCAD(dllFullPath) = True Then
                Else

                End If

            Case 1 To 6, 22
                If DoOption.Do_Option(dllFullPath, test2) = True Then
                Else
                End If

        End Select

        Return bl

    End Function

    ''' <summary>
    ''' Shows the helper menu again after a conversion could not start. Quavonia has no helper menu,
    ''' so it returns False at once. Also returns False when the menu's result file cannot be read,
    ''' otherwise True.
    ''' </summary>
    Public Shared Function ShowMenuForm() As Boolean

        ' Do_SIRCAD calls this method when a conversion cannot start, and this method calls
        ' Do_SIRCAD again for choice 0, so the two repeat until a run starts or the user picks
        ' something else.
        If SCNPCheck.QuavoniaFlag = 1 Then
            Return False
        End If

        Dim SCNPFile As String = ""
        Dim SettingFile As String = ""
        Dim SettingFile1 As String = ""

        SCNPFile = tempFolder & ProjectTag & EncodedStringTable.ReadSettingFileName()
        SettingFile = tempFolder & ProjectTag & EncodedStringTable.NextMenuFileName()
        SettingFile1 = tempFolder & ProjectTag & EncodedStringTable.MenuSettingFileName()

        ' Empties or creates the year folder the same way Do_TALTANOR does before its menu run.
        Try
            Dim setdirectry As String = ""
            setdirectry = tempFolder & EncodedStringTable.DecodeAt1072Len2() & Commons.YearFolderName & EncodedStringTable.DecodeAt1072Len2()

            If IO.Directory.Exists(setdirectry) = True Then

                DeleteAllDirectory(setdirectry)

            Else

                'フォルダが存在しない場合は、フォルダを作成する
                IO.Directory.CreateDirectory(setdirectry)

            End If

        Catch

        End Try

        Dim WSLOpen4 As System.Diagnostics.Process
        WSLOpen4 = System.Diagnostics.Process.Start(VBLnkpath, EncodedStringTable.MenuArgument() & SCNPFile & EncodedStringTable.DecodeAt3476Len2() & CStr(SCNPCheck.BLDFlag) & EncodedStringTable.DecodeAt3476Len2() & CStr(SCNPCheck.BUSFlag) & EncodedStringTable.DecodeAt3476Len2() & CStr(SCNPCheck.CREAFlag) & EncodedStringTable.DecodeAt3476Len2() & CStr(SCNPCheck.SS3Flag))
        WSLOpen4.WaitForExit()
        WSLOpen4.Close()
        WSLOpen4.Dispose()

        Dim fn As Integer = 0
        Dim ret(50) As Double
        Dim cnt As Integer = 0
        Dim test2 As Integer

        ' A missing result file leaves fn at 0, so FileOpen fails and the method returns False
        ' without routing anything.
        Try
            If Dir(SettingFile, FileAttribute.Normal) <> "" Then
                fn = FreeFile()
            End If
            FileOpen(fn, SettingFile, OpenMode.Input)
            If fn > 0 Then
                Do Until EOF(fn)
                    test2 = CInt(LineInput(fn))
                Loop
            End If
        Catch ex As Exception
            Return False
        Finally
            If fn > 0 Then
                FileClose(fn)
            End If
        End Try

        ' Routing matches Do_TALTANOR: 0 converts, 1 to 6 and 22 go to Do_Option, and other values
        ' do nothing.
        Select Case test2

            Case 0

                If Do_SIRCAD(dllFullPath) = True Then
                Else
                End If

            Case 1 To 6, 22

                If DoOption.Do_Option(dllFullPath, test2) = True Then
                Else
                End If

        End Select

        Return True

    End Function

    ''' <summary>
    ''' Deletes nine temp files by name so that later helper runs cannot be confused with old
    ''' results; File.Delete raises no error for a file that is already gone.
    ''' </summary>
    Public Shared Sub FileDelete()

        Dim SCNPFile As String = ""
        Dim SettingFile As String = ""
        Dim SettingFile1 As String = ""
        Dim SettingFile2 As String = ""
        Dim SettingFile3 As String = ""
        Dim LineFile1 As String = ""
        Dim LineFile2 As String = ""
        Dim LineFile3 As String = ""
        Dim wkFile As String = ""

        SCNPFile = tempFolder & ProjectTag & EncodedStringTable.ReadSettingFileName()
        SettingFile = tempFolder & ProjectTag & EncodedStringTable.NextMenuFileName()
        SettingFile1 = tempFolder & ProjectTag & EncodedStringTable.LinkResultFileName()
        SettingFile2 = tempFolder & ProjectTag & EncodedStringTable.ConvSettingFileName()
        SettingFile3 = tempFolder & ProjectTag & EncodedStringTable.LineListFileName()
        LineFile1 = tempFolder & ProjectTag & EncodedStringTable.LineInfoFileName()
        LineFile2 = tempFolder & EncodedStringTable.LineFolderPrefix() & ProjectTag & EncodedStringTable.LineListFileName()
        LineFile3 = tempFolder & EncodedStringTable.LineFolderPrefix() & ProjectTag & EncodedStringTable.NextMenuFileName()
        wkFile = tempFolder & ProjectTag & EncodedStringTable.LineWorkFileName()

        File.Delete(SCNPFile)
        File.Delete(SettingFile)
        File.Delete(SettingFile1)
        File.Delete(SettingFile2)
        File.Delete(SettingFile3)
        File.Delete(LineFile1)
        File.Delete(LineFile2)
        File.Delete(LineFile3)
        File.Delete(wkFile)

    End Sub

    ''' <summary>
    ''' Recursive: clears read-only on the folder, its files and every subfolder. Setting Attributes
    ''' to Normal replaces every attribute, so other flags such as Hidden are cleared at the same
    ''' time.
    ''' </summary>
    Public Shared Sub RemoveReadonlyAttribute(ByVal dirInfo As DirectoryInfo)
        '基のディレクトリが読み取り専用なら、読み取り専用を解除

        If (dirInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
            dirInfo.Attributes = FileAttributes.Normal
        End If

        '基のフォルダ内のファイルをすべて取得

        Dim fileInfo As FileInfo
        For Each fileInfo In dirInfo.GetFiles()
            '読み取り専用が付いていたら、読み取り専用を解除
            If (fileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                fileInfo.Attributes = FileAttributes.Normal
            End If
        Next fileInfo

        '基のフォルダ内のディレクトリをすべて取得
        Dim subDirInfo As DirectoryInfo
        For Each subDirInfo In dirInfo.GetDirectories()
            RemoveReadonlyAttribute(subDirInfo)
        Next subDirInfo
    End Sub

    ''' <summary>
    ''' ディレクトリと中に格納されているすべてのファイルを削除する 
    ''' </summary>
    ''' <param name="Folder">ディレクトリ名</param>
    ''' <remarks></remarks>
    Private Shared Sub DeleteAllDirectory(ByVal Folder As String)

        ' The trailing DecodeAt1072Len2 text is removed so that Dir with the Directory attribute
        ' finds the folder itself.
        Dim ff As String = Folder
        If Right(ff, 1) = EncodedStringTable.DecodeAt1072Len2() Then
            ff = Left(ff, Len(ff) - 1)
        End If

        '存在しない場合は終了する 
        If Dir(ff, FileAttribute.Directory) = "" Then Exit Sub

        ' Breadth-first walk: ListDir grows while s moves through it, and the loop ends once s
        ' reaches an entry that added nothing new. For example, a root folder holding A, which
        ' holds B, gives root, root plus A, then that path plus B.
        Dim ListDir As String() = New String(0) {}
        ListDir(0) = ff
        Dim s As Integer = -1
        Do Until s = UBound(ListDir)
            s += 1
            Dim sub_dir As String
            ' Dir with the Directory attribute also returns files, so GetAttr decides which
            ' entries are folders. On Error Resume Next leaves atr at 0 when GetAttr fails, so
            ' that entry is skipped. Entries equal to DecodeAt74Len2 or ExcludedFolderName are
            ' never added.
            sub_dir = Dir(ListDir(s) & EncodedStringTable.AllFilesPattern(), FileAttribute.Directory)
            Do While sub_dir <> ""
                Dim atr As Integer = 0
                On Error Resume Next
                atr = CInt(GetAttr(ListDir(s) & EncodedStringTable.DecodeAt1072Len2() & sub_dir))
                On Error GoTo 0
                If (atr And FileAttribute.Directory) <> 0 _
                    And (sub_dir <> EncodedStringTable.DecodeAt74Len2() _
                    And sub_dir <> EncodedStringTable.ExcludedFolderName()) Then
                    ReDim Preserve ListDir(UBound(ListDir) + 1)
                    ListDir(UBound(ListDir)) = ListDir(s) & EncodedStringTable.DecodeAt1072Len2() & sub_dir
                End If
                sub_dir = Dir()
            Loop
        Loop

        ' ListFile(0) stays empty as a placeholder, so file names start at index 1 and the delete
        ' loop below stops at 1.
        Dim ListFile As String() = New String(0) {}
        Dim buf As String
        For s = 0 To UBound(ListDir)
            buf = Dir(ListDir(s) & EncodedStringTable.AllFilesPattern(), FileAttribute.Normal)
            Do While buf <> ""
                ReDim Preserve ListFile(UBound(ListFile) + 1)
                ListFile(UBound(ListFile)) = ListDir(s) & EncodedStringTable.DecodeAt1072Len2() & buf
                buf = Dir()
            Loop
        Next s
        Dim i As Integer
        For i = UBound(ListFile) To 1 Step -1
            ' The existence check lets a file that disappeared after it was listed be skipped
            ' instead of making Kill fail.
            If Dir(ListFile(i), FileAttribute.Normal) <> "" Then
                Kill(ListFile(i))
            End If
        Next i

        'サブディレクトリから削除していく 
        On Error Resume Next
        ' Children always come after their parents in ListDir, so walking backwards removes the
        ' deepest folders first. The loop stops at 1, so the root folder itself is kept; errors
        ' such as a folder that still holds files are ignored.
        For s = UBound(ListDir) To 1 Step -1
            RmDir(ListDir(s))
        Next s
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Takes the source folder from program settings; if that folder does not exist, it uses the
    ''' parent of the add-in folder plus DecodeText164 and saves that path. It then copies the
    ''' source files into the work folder, saves the work path, writes the language flag into the
    ''' language file and loads the part name map and size table from the work copy.
    ''' </summary>
    Friend Shared Sub InitializeTempEnvironment()
        Dim sourceFolder As String = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.SourceFolderKey(), "")
        If Not Directory.Exists(sourceFolder) Then
            sourceFolder = RevitSupport.AppServices.Application.Info.DirectoryPath
            sourceFolder = RevitSupport.AppServices.Computer.FileSystem.GetParentPath(sourceFolder)
            If Right(sourceFolder, 1) <> EncodedStringTable.DecodeAt1072Len2() Then sourceFolder &= EncodedStringTable.DecodeAt1072Len2()
            sourceFolder &= EncodedStringTable.DecodeText164()
            SaveSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.SourceFolderKey(), sourceFolder)
        End If

        ' Depends on tempFolder, which GetExePath sets, so this method must not run before it.
        Dim workFolder As String = tempFolder & Commons.YearFolderName & EncodedStringTable.WorkFolderSuffix()
        CopyDirectory(sourceFolder, workFolder)
        SaveSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.WorkFolderKey(), workFolder & EncodedStringTable.DecodeAt1072Len2())

        Dim languageFlag As String = GetSetting(Commons.YearFolderName, EncodedStringTable.DecodeAt13312Len22(), EncodedStringTable.LanguageKey(), EncodedStringTable.DefaultOptionText())
        LaFlg = languageFlag

        Dim languageFile As String = workFolder & EncodedStringTable.LanguageFileName()
        Dim partNameFile As String
        Dim sizeTableFile As String
        Try
            If File.Exists(languageFile) Then
                ' The first line is replaced by the language flag wrapped in LanguageQuote text,
                ' and each line is rewritten followed by DecodeText213 text. An empty file makes
                ' lines(0) throw, and the Catch leaves the file unchanged.
                Dim lines As String() = File.ReadAllLines(languageFile, System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()))
                Dim sb As New System.Text.StringBuilder(256)
                lines(0) = EncodedStringTable.LanguageQuote() & languageFlag & EncodedStringTable.LanguageQuote()
                Dim lastIndex As Integer = lines.Length - 1
                For x As Integer = 0 To lastIndex
                    sb.Append(lines(x) & EncodedStringTable.DecodeText213())
                Next
                File.WriteAllText(languageFile, sb.ToString(), System.Text.Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()))
            End If
        Catch ex As Exception
        End Try

        ' Both tables are loaded even when the language file rewrite failed.
        partNameFile = workFolder & EncodedStringTable.PartNameFileName()
        Commons.LoadPartNameMap(partNameFile)
        sizeTableFile = workFolder & EncodedStringTable.SizeTableFileName()
        Commons.LoadSizeTable(sizeTableFile)
    End Sub

    ''' <summary>
    ''' Empties the destination folder, keeping it, or creates it, then copies only the top-level
    ''' files of the source and overwrites any of the same name; subfolders are not copied. A
    ''' missing source folder makes GetFiles throw, and this method does not catch it.
    ''' </summary>
    Public Shared Sub CopyDirectory(ByVal sourceDirName As String, ByVal destDirName As String)
        If Directory.Exists(destDirName) Then
            DeleteAllDirectory(destDirName)
        Else
            Directory.CreateDirectory(destDirName)
        End If
        destDirName &= EncodedStringTable.DecodeAt1072Len2()

        Dim files As String() = Directory.GetFiles(sourceDirName)
        For Each sourceFile As String In files
            File.Copy(sourceFile, destDirName & Path.GetFileName(sourceFile), True)
        Next
    End Sub
End Class
