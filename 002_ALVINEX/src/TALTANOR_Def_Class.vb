' Registers the add-in's ribbon entry in Revit and implements the commands it launches. At startup
' TALTANOR_Revit finds or creates a named ribbon panel and adds a split button with four push
' buttons. Each button points, by namespace-qualified class name, at a command class in this
' assembly. TALTANOR is the main command: it classifies the running Revit, sets RevitData and
' GlobalClass flags from that, and for a supported case runs the DoSIRCAD conversion and then a
' follow-up executable. VersionInfo, Guide and TableInfo show a dialog or open a file located near
' the assembly.
Imports System.Collections.Generic
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes

Imports System.Windows.Forms
Imports System.Windows.Media.Imaging
Imports System.Reflection

Imports App.Resources

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class TALTANOR_Revit
    Implements IExternalApplication

    Public Function OnStartup(ByVal application As UIControlledApplication) As Result Implements IExternalApplication.OnStartup

        ' Each PushButtonData uses the assembly path and namespace to find its command class when
        ' clicked, so a class that is renamed or moved to another namespace needs a matching entry
        ' in bClasses.
        Dim thisAssemblyPath As String = [GetType]().Assembly.Location
        Dim sNamespace As String = [GetType]().Namespace

        Dim Panel As RibbonPanel = Nothing
        ' The panel is looked up by name first so that, when one with that name already exists,
        ' the buttons go into it behind a separator instead of into a second panel with the same
        ' name.
        Dim Panels As List(Of RibbonPanel) = application.GetRibbonPanels()
        For i As Integer = 0 To Panels.Count - 1
            If (Panels.Item(i).Name = EncodedStringTable.DecodeAt15226Len14()) Then
                Panel = Panels.Item(i)
                Exit For
            End If
        Next

        If (Panel Is Nothing) Then
            Panel = application.CreateRibbonPanel(EncodedStringTable.DecodeAt15226Len14())
        Else

            Panel.AddSeparator()

        End If


        Dim pcb As SplitButton = TryCast(Panel.AddItem(New SplitButtonData(Commons.AddinFolderName, Commons.AddinFolderName)), SplitButton)
        ' With IsSynchronizedWithCurrentItem set to False, the split button keeps its first item
        ' on top rather than switching to the last one clicked.
        pcb.IsSynchronizedWithCurrentItem = False

        ' The five arrays are indexed together by ix, so each must keep four entries in matching
        ' order: name, command class, tooltip, long description and whether a separator follows.
        Dim bNames As String() = {Commons.AddinFolderName, EncodedStringTable.DecodeAt15096Len16(), EncodedStringTable.DecodeAt17760Len14(), EncodedStringTable.DecodeAt10910Len10()}
        Dim bClasses As String() = {EncodedStringTable.DecodeAt128Len16(), EncodedStringTable.DecodeAt14806Len18(), EncodedStringTable.DecodeAt14568Len22(), EncodedStringTable.DecodeAt14482Len10()}
        Dim bDescription As String() = {Commons.YearFolderName, "", "", ""}
        Dim bLongDescription As String() = {"", "", "", ""}
        Dim bSeparator As Boolean() = {True, True, False, False}

        For ix As Integer = 0 To bNames.Length - 1

            Dim pb As PushButton = pcb.AddPushButton(New PushButtonData(bNames(ix), bNames(ix), thisAssemblyPath, sNamespace & "." & bClasses(ix)))
            pb.ToolTip = bDescription(ix)
            pb.LongDescription = bLongDescription(ix)


            ' The icon path is built from the folder above the assembly's folder. For example, an
            ' assembly at X\Bin\a.dll gives X plus the appended relative path. A missing file only
            ' leaves the button without a large image.
            Dim CurrentPath As String = IO.Directory.GetParent(thisAssemblyPath).ToString
            CurrentPath = IO.Directory.GetParent(CurrentPath).ToString & EncodedStringTable.DecodeAt14348Len18() '大きいほうアイコンは「RibbonButton.LargeImage」で設定
            Dim myUri As Uri
            Dim myBitmapImage As BitmapImage
            If IO.File.Exists(CurrentPath) Then
                myUri = New Uri(CurrentPath)
                myBitmapImage = New BitmapImage(myUri)
                pb.LargeImage = myBitmapImage
            End If
            If (bSeparator(ix) = True) Then
                pcb.AddSeparator()
            End If
        Next

        Return Result.Succeeded

    End Function

    Public Function OnShutdown(ByVal application As UIControlledApplication) As Result Implements IExternalApplication.OnShutdown

    End Function

End Class

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class TALTANOR
    Implements IExternalCommand

    Public Function [Execute](ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        ' commandData is stored in the shared RevitData; the edition checks below read the running
        ' application through it.
        RevitData.RevitCommandData = commandData

        ' RevitType starts at 0 and is raised to 1 or 2 by a version-name match or, for product
        ' type 3, by whether structure features are enabled; a value of 0 leads to the message
        ' branch below.
        RevitData.RevitType = 0
        RevitData.IsRevitOneBox = False
        ' The version-name tests run in order, so a name that contains both texts gives type 2.
        If InStr(UCase(RevitData.RevitCommandData.Application.Application.VersionName), EncodedStringTable.DecodeAt14206Len18()) <> 0 Then
            RevitData.RevitType = 2
        ElseIf InStr(UCase(RevitData.RevitCommandData.Application.Application.VersionName), EncodedStringTable.DecodeAt14098Len24()) <> 0 Then
            RevitData.RevitType = 1
        Else
            If RevitData.RevitCommandData.Application.Application.Product = CType(3, ProductType) Then
                RevitData.IsRevitOneBox = True
                If RevitData.RevitCommandData.Application.Application.IsStructureEnabled = False Then
                    RevitData.RevitType = 1
                Else
                    RevitData.RevitType = 2
                End If
            End If
        End If
        '
        If RevitData.RevitType = 2 Then
            ' SystemType 3 goes with RevitType 2 and SystemType 1 with every other value,
            ' including 0, which is still set before the cancel branch returns.
            GlobalClass.SystemType = 3
        Else
            GlobalClass.SystemType = 1
        End If

        If RevitData.RevitType = 2 OrElse RevitData.RevitType = 1 Then
            '
            Dim myAsmPath As String = [GetType]().Assembly.Location
            ' Deleted before the run so leftovers are never read, and deleted again afterwards
            ' even when Do_TALTANOR fails.
            Call DoSIRCAD.FileDelete()

            Call DoSIRCAD.GetExePath(myAsmPath)

            ' The result of Do_TALTANOR only gates the cleanup and the follow-up executable; the
            ' command still reports Succeeded when it returns False.
            Dim ret As Boolean = DoSIRCAD.Do_TALTANOR()
            If ret Then
                Call Commons.CleanupTempFiles()
                Dim pi As ProcessStartInfo = New ProcessStartInfo
                pi.FileName = DoSIRCAD.newSCNPexepath
                Dim Verion As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
                pi.Arguments = EncodedStringTable.DecodeAt13832Len28() & DoSIRCAD.ranstr & EncodedStringTable.DecodeVersionSeparator() & Verion
                Dim p As Process = Process.Start(pi)
                p.WaitForExit()
                p.Close()
                p.Dispose()
            End If
            Call DoSIRCAD.FileDelete()

            '
        Else
            ' There are two messages: one for product type 3, and one built from the year folder
            ' name with the number 2023 inserted twice.
            If RevitData.RevitCommandData.Application.Application.Product = CType(3, ProductType) Then
                MsgBox(EncodedStringTable.DecodeAt13602Len126(), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EncodedStringTable.DecodeAt12446Len26())
            Else
                MsgBox(EncodedStringTable.DecodeAt12308Len2() & Commons.YearFolderName & EncodedStringTable.DecodeAt12226Len62() & 2023.ToString & EncodedStringTable.DecodeAt22530Len44() & 2023.ToString & EncodedStringTable.DecodeAt11406Len22(), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, EncodedStringTable.DecodeAt12446Len26())
            End If
            Return Result.Cancelled
        End If
        Return Result.Succeeded
    End Function

End Class
<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class LicenceInfo
    Implements IExternalCommand

    Public Function [Execute](ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute


    End Function

End Class


<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class VersionInfo
    Implements IExternalCommand

    Public Function [Execute](ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        ' dr is captured before Dispose; only OK from SysInfoForm maps to Succeeded, and any other
        ' way of closing gives Cancelled.
        Dim f As New SysInfoForm
        Dim dr As DialogResult
        dr = f.ShowDialog()
        f.Dispose()
        If dr = Windows.Forms.DialogResult.OK Then
            Return Result.Succeeded
        Else
            Return Result.Cancelled
        End If
    End Function

End Class

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class Guide
    Implements IExternalCommand

    Public Function [Execute](ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute

        Dim AppPath As String
        AppPath = My.Application.Info.DirectoryPath
        Dim RTDir As String
        ' RTDir is the application directory cut after its last backslash, which is its parent
        ' with a trailing backslash; for example, X\Bin gives X\, and the folder and guide file
        ' names are appended to it.
        RTDir = Mid(My.Application.Info.DirectoryPath, 1, InStrRev(My.Application.Info.DirectoryPath, "\", , CompareMethod.Binary))

        Dim ApNameDir As String = RTDir & EncodedStringTable.DecodeAt11252Len10()
        Dim GuideFile As String = ApNameDir & EncodedStringTable.DecodeAt10910Len24()

        If System.IO.File.Exists(GuideFile) Then
            ' Process.Start passes the file to the shell, which opens it with the associated
            ' program, and the command does not wait for that program.
            System.Diagnostics.Process.Start(GuideFile)
        Else
            MessageBox.Show(EncodedStringTable.DecodeAt10908Len44(), Commons.YearFolderName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Function


End Class

<Transaction(TransactionMode.Manual)> _
<Regeneration(RegenerationOption.Manual)> _
<Journaling(JournalingMode.UsingCommandData)> _
Public Class TableInfo
    Implements IExternalCommand

    Public Function [Execute](ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As ElementSet) As Result Implements IExternalCommand.Execute
        Dim AppPath As String = My.Application.Info.DirectoryPath

        ' Unlike Guide, the table file is looked for under the application directory itself, with
        ' the file path appended directly to it.
        Dim TableFile As String = AppPath & EncodedStringTable.DecodeAt10598Len32()

        If System.IO.File.Exists(TableFile) Then
            ' Process.Start returns Nothing when the shell hands the file to an already running
            ' program, hence the check; otherwise the command blocks until the opened table is
            ' closed.
            Dim p As Process = System.Diagnostics.Process.Start(TableFile)
            If p IsNot Nothing Then
                p.WaitForExit()
                p.Close()
                p.Dispose()
            End If
        Else
            MessageBox.Show(EncodedStringTable.DecodeAt10326Len52(), Commons.YearFolderName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Function
End Class
