Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports ALVINEX
Imports App.Resources
Imports Autodesk.Revit.UI

''' <summary>
''' The add-in's Commons rules (mapping table, part-name map, the id sent to the launcher, the
''' temp-folder cleanup) and the results of its small dialogs on OK and on Cancel.
''' </summary>
Public Class CommonsAndFormsTests

    ''' <summary>Runs act on the first shown form of type T, from a timer of the dialog's own message loop.</summary>
    Private Shared Function WhenShown(Of T As Form)(ByVal act As Action(Of T)) As Timer
        ' A Windows Forms timer ticks on the message loop of the thread that starts it, so its
        ' ticks run while ShowDialog pumps that loop on the same thread.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' Until the dialog is visible this finds nothing and the tick
                                   ' returns, so the timer keeps polling every 100 ms.
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   ' Stopping before act makes act run once, even if the form
                                   ' stays open after it.
                                   timer.Stop()
                                   act(f)
                               End Sub
        timer.Start()
        ' The caller disposes the timer with Using, which also ends the polling when the form
        ' never appears.
        Return timer
    End Function

    <Fact>
    Public Sub MappingTableMapsListedNamesAndLeavesOthers()
        ' BasePath is shared state, so it is restored in Finally for the other tests.
        Dim saved As String = Commons.BasePath
        ' The trailing separator is needed because the file name is appended by plain
        ' concatenation.
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        Try
            ' The asserts show the table's rules: a row with more than five fields keeps the extra
            ' fields in its Revit parameter ("B1,B2"), and a row with an empty Revit parameter
            ' marks that parameter blank.
            File.WriteAllLines(folder & EncodedStringTable.ParamIniFileName(),
                               {"SIRCADFamily,RevitFamily,RevitType,SIRCADParam,RevitParam",
                                "柱H,RevitH,typeA,幅,B1,B2",
                                "柱H,,,厚さ,"}, Encoding.GetEncoding("shift_jis"))
            Commons.BasePath = folder
            Assert.True(Commons.LoadMappingTable())
            Assert.Equal("RevitH", Commons.MapFamilyName("柱H"))
            ' Names missing from the table come back unchanged, both for families and for
            ' parameters of unlisted families.
            Assert.Equal("梁", Commons.MapFamilyName("梁"))
            Assert.Equal("B1,B2", Commons.MapParamName("柱H", "幅"))
            Assert.Equal("高さ", Commons.MapParamName("柱H", "高さ"))
            Assert.Equal("幅", Commons.MapParamName("梁", "幅"))
            Assert.True(Commons.IsParamBlank("柱H", "厚さ"))
            Assert.False(Commons.IsParamBlank("柱H", "幅"))
            Assert.False(Commons.IsParamBlank("柱H", "高さ"))
        Finally
            Commons.BasePath = saved
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub PartNameMapIsReplacedByItsFileAndKeptWhenTheJobHasNone()
        Dim file1 As String = Path.GetTempFileName()
        Dim saved As Dictionary(Of String, String) = Commons.PartNameMap
        Try
            ' The line without a comma is dropped and the third line's key and value are trimmed,
            ' so the map holds 2 entries.
            File.WriteAllLines(file1, {"SS400,一般構造用", "no comma line", " SN490B , 建築構造用 "},
                               Encoding.GetEncoding(EncodedStringTable.DecodeAt25326Len18()))
            Commons.LoadPartNameMap(file1)
            Assert.Equal("一般構造用", Commons.PartNameMap("SS400"))
            Assert.Equal("建築構造用", Commons.PartNameMap("SN490B"))
            Assert.Equal(2, Commons.PartNameMap.Count)
            ' Reload keeps the current map when the file is missing, while Load with a missing
            ' file clears it.
            Commons.ReloadPartNameMap(file1 & ".missing")
            Assert.True(Commons.PartNameMap.ContainsKey("SS400"))
            Commons.LoadPartNameMap(file1 & ".missing")
            Assert.Empty(Commons.PartNameMap)
        Finally
            Commons.PartNameMap = saved
            File.Delete(file1)
        End Try
    End Sub

    <Fact>
    Public Sub EncryptedIdIsWhatTheLauncherDecodes()
        ' BuildModeKey is private, so it is reached by reflection on the Launcher type in the
        ' licensing assembly.
        Dim buildModeKey As MethodInfo = GetType(Licensing.LicenseChecker).Assembly.GetType("Licensing.Launcher") _
            .GetMethod("BuildModeKey", BindingFlags.NonPublic Or BindingFlags.Static)
        ' With the other five arguments 0, the decoded id comes back in the upper 16 bits, so
        ' &H5A3C is shifted down by 16 to compare.
        Dim key As Integer = CInt(buildModeKey.Invoke(Nothing, New Object() {Commons.EncryptId(&H5A3C), 0, 0, 0, 0, 0}))
        Assert.Equal(&H5A3C, key >> 16)
    End Sub

    <Fact>
    Public Sub CleanupRemovesTheWorkFolder()
        ' GetExePath sets DoSIRCAD.tempFolder, which the work folder path is built from; the
        ' folder must already exist for the test to mean anything.
        DoSIRCAD.GetExePath(GetType(TALTANOR).Assembly.Location)
        Dim workFolder As String = DoSIRCAD.tempFolder & Commons.YearFolderName & EncodedStringTable.WorkFolderSuffix()
        Assert.True(Directory.Exists(workFolder), workFolder)
        Commons.CleanupTempFiles()
        Assert.False(Directory.Exists(workFolder), workFolder)
    End Sub

    <Fact>
    Public Sub VersionInfoSucceedsOnOkAndIsCancelledOnCancel()
        ' VersionInfo is expected only to show its dialog, so a UIApplication over Nothing is
        ' enough.
        Dim data As New ExternalCommandData(New UIApplication(Nothing))
        For Each pair In {Tuple.Create(True, Result.Succeeded), Tuple.Create(False, Result.Cancelled)}
            Dim ok As Boolean = pair.Item1
            ' Button1 is OK and Button2 Cancel; each pass's Using disposes its own timer.
            Using WhenShown(Of SysInfoForm)(Sub(f) Call If(ok, f.Button1, f.Button2).PerformClick())
                Assert.Equal(pair.Item2, New VersionInfo().Execute(data, "", Nothing))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SettingFormSetsHostEntriesOnOkOnly()
        ' HostEntries starts as Nothing, so a Cancel that writes nothing leaves it Nothing.
        MakeBuzaiForm.HostEntries = Nothing
        Try
            Using WhenShown(Of Quavonia_SettingForm)(Sub(f)
                                                         f.TextBox1.Text = "D13"
                                                         f.Button2.PerformClick()
                                                     End Sub)
                Assert.Equal(DialogResult.Cancel, New Quavonia_SettingForm().ShowDialog())
            End Using
            Assert.Null(MakeBuzaiForm.HostEntries)

            Using WhenShown(Of Quavonia_SettingForm)(Sub(f)
                                                         f.CheckBox1.Checked = True
                                                         ' The padded diameter comes back trimmed as "D13";
                                                         ' the form gives four entries and only the first is
                                                         ' checked.
                                                         f.TextBox1.Text = " D13 "
                                                         f.NumericUpDown1.Value = 200
                                                         f.TextBox5.Text = "SD295"
                                                         f.Button1.PerformClick()
                                                     End Sub)
                Assert.Equal(DialogResult.OK, New Quavonia_SettingForm().ShowDialog())
            End Using
            Dim entries As List(Of Commons.ThreadSpec) = MakeBuzaiForm.HostEntries
            Assert.Equal(4, entries.Count)
            Assert.True(entries(0).Check)
            Assert.Equal("D13", entries(0).Diameter)
            Assert.Equal(200.0, entries(0).Pitch)
            Assert.Equal("SD295", entries(0).Material)
            Assert.False(entries(1).Check)
        Finally
            MakeBuzaiForm.HostEntries = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub ExcludeFormReplacesDifferenceRowsOnOkOnly()
        Dim saved As List(Of List(Of String)) = MakeBuzaiForm.DifferenceRows
        ' Seven one-item rows let the test tell a kept row from a replaced one and confirm that
        ' Cancel leaves the same list object untouched.
        Dim before As List(Of List(Of String)) = Enumerable.Range(0, 7).Select(Function(i) New List(Of String) From {"K" & i}).ToList()
        MakeBuzaiForm.DifferenceRows = before
        Try
            Dim edit As Action(Of Quavonia_ExcludeForm, Button) =
                Sub(f, button)
                    ' The lines " c1 ", "C1", "" and "c2" become {"C1","C2"}: trimmed,
                    ' upper-cased, blanks and duplicates dropped. Switching the combo to Brace
                    ' stores them in row 0 before the Brace text is cleared.
                    f.TextBox1.Lines = {" c1 ", "C1", "", "c2"}
                    f.ComboBox1.SelectedIndex = MakeBuzaiForm.DiffIndex.Brace
                    f.TextBox1.Text = ""
                    button.PerformClick()
                End Sub
            Using WhenShown(Of Quavonia_ExcludeForm)(Sub(f) edit(f, f.Button2))
                Assert.Equal(DialogResult.Cancel, New Quavonia_ExcludeForm().ShowDialog())
            End Using
            ' Cancel leaves the same list object with row 0 unchanged, so the form edits a copy.
            Assert.Same(before, MakeBuzaiForm.DifferenceRows)
            Assert.Equal({"K0"}, before(0))

            Using WhenShown(Of Quavonia_ExcludeForm)(Sub(f) edit(f, f.Button1))
                Assert.Equal(DialogResult.OK, New Quavonia_ExcludeForm().ShowDialog())
            End Using
            Dim rows As List(Of List(Of String)) = MakeBuzaiForm.DifferenceRows
            Assert.Equal(7, rows.Count)
            Assert.Equal({"C1", "C2"}, rows(0))
            ' The cleared text empties the Brace row, while rows the form did not touch, such as
            ' row 1, keep their values.
            Assert.Empty(rows(MakeBuzaiForm.DiffIndex.Brace))
            Assert.Equal({"K1"}, rows(1))
        Finally
            MakeBuzaiForm.DifferenceRows = saved
        End Try
    End Sub

End Class
