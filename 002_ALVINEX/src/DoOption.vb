' Launches an external process for the chosen option, waits for it to exit, then reads the result
' file it leaves in the temp folder and passes that file's last line to
' DoSIRCAD.Convert_SircadData. The file path and global flags are set, and the temp environment is
' initialised, before the process starts. The function returns True only when conversion succeeds;
' otherwise it may show the menu form.
Imports Autodesk.Revit.Creation
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports System.Windows.Forms
Imports System
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Public Class DoOption
    Public Shared Function Do_Option(ByVal dllpath As String, ByVal opID As Integer) As Boolean
        Dim returnFalg = False
        Dim SircadFilePath As String = ""
        Dim fileSourceDataPath As String = ""

        SircadFilePath = ALVINEX.DoSIRCAD.tempFolder & DoSIRCAD.ProjectTag & App.Resources.EncodedStringTable.ceb()
        GlobalClass.SircadConvFlag = 0
        ALVINEX.GlobalClass.SSCtable = 1
        ' Any opID other than 1 to 6 or 22 leaves fileSourceDataPath empty, so the process
        ' receives only the result path.
        Select Case opID
            Case 1
                fileSourceDataPath = App.Resources.EncodedStringTable.cfb()
            Case 2
                fileSourceDataPath = App.Resources.EncodedStringTable.cfc()
            Case 3
                fileSourceDataPath = App.Resources.EncodedStringTable.cfd()
            Case 4
                fileSourceDataPath = App.Resources.EncodedStringTable.cfe()
            Case 5
                fileSourceDataPath = App.Resources.EncodedStringTable.cff()
            Case 6
                fileSourceDataPath = App.Resources.EncodedStringTable.cfg()
            Case 22
                fileSourceDataPath = App.Resources.EncodedStringTable.cfh()
        End Select

        DoSIRCAD.InitializeTempEnvironment()
        If opID = 5 Then
            ALVINEX.Commons.CopyTemplateFiles()
        End If

        ' The argument is the source string joined directly to the result path. WaitForExit blocks
        ' the caller, so the file is read only after the process ends.
        Dim SircadSTP As Process = Process.Start(ALVINEX.DoSIRCAD.VBLnkpath, fileSourceDataPath & SircadFilePath)
        SircadSTP.WaitForExit()
        SircadSTP.Close()
        SircadSTP.Dispose()

        Dim FileNumInput As Integer = 0
        Dim ReadLine As String = ""
        Try
            ' If the file is missing, FileNumInput stays 0, FileOpen raises an error that is
            ' caught, and ReadLine stays empty.
            If Dir(SircadFilePath) <> "" Then FileNumInput = FreeFile()
            FileOpen(FileNumInput, SircadFilePath, OpenMode.Input)

            If FileNumInput > 0 Then
                ' Only the last line is kept: for a three-line file, ReadLine ends holding the
                ' third line.
                While EOF(FileNumInput) = False
                    ReadLine = LineInput(FileNumInput)
                End While
            End If

        Catch ex As Exception
            returnFalg = False
        Finally
            If FileNumInput > 0 Then FileClose(FileNumInput)
        End Try

        ' An empty ReadLine (missing file, empty file or read error) shows the menu and returns
        ' False.
        If Len(ReadLine) > 0 Then
            If Not DoSIRCAD.Convert_SircadData(ReadLine, opID) Then
                ' On conversion failure, the menu is shown only when the size table is not loaded.
                If Not ALVINEX.Commons.SizeTableLoaded Then
                    DoSIRCAD.ShowMenuForm()
                End If
                returnFalg = False
            Else

                returnFalg = True
            End If

        Else
            DoSIRCAD.ShowMenuForm()
            returnFalg = False
        End If

        Return returnFalg
    End Function

End Class
