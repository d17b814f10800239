Public Class Quavonia_SettingForm

    ''' <summary>
    ''' One row per MakeBuzaiForm.HostEntries index: 0 column, 1 girder, 2 beam, 3 wall.
    ''' </summary>
    Private Checks As CheckBox()
    Private Diameters As TextBox()
    Private Pitches As NumericUpDown()
    Private Materials As TextBox()

    Private Sub Quavonia_SettingForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Checks = {CheckBox1, CheckBox2, CheckBox3, CheckBox4}
        Diameters = {TextBox1, TextBox2, TextBox3, TextBox4}
        Pitches = {NumericUpDown1, NumericUpDown2, NumericUpDown3, NumericUpDown4}
        Materials = {TextBox5, TextBox6, TextBox7, TextBox8}
        TextEnabled()
    End Sub

    Private Sub _btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The readers index the list at 0 to 3 whenever it is not Nothing, so every row is added,
        ' checked or not; an unchecked row is skipped by its Check flag.
        Dim entries As New List(Of Commons.ThreadSpec)
        For i As Integer = 0 To Checks.Length - 1
            entries.Add(New Commons.ThreadSpec With {.Check = Checks(i).Checked,
                                                     .Diameter = Diameters(i).Text.Trim(),
                                                     .Pitch = CDbl(Pitches(i).Value),
                                                     .Material = Materials(i).Text.Trim()})
        Next
        MakeBuzaiForm.HostEntries = entries
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub _btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' HostEntries is left as it stands; the caller ends the run on Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged, CheckBox2.CheckedChanged, CheckBox3.CheckedChanged, CheckBox4.CheckedChanged
        TextEnabled()
    End Sub

    Private Sub TextEnabled()
        ' CheckedChanged can fire before Load has filled the arrays.
        If Checks Is Nothing Then Return
        For i As Integer = 0 To Checks.Length - 1
            Diameters(i).Enabled = Checks(i).Checked
            Pitches(i).Enabled = Checks(i).Checked
            Materials(i).Enabled = Checks(i).Checked
        Next
    End Sub

End Class
