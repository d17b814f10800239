Public Class Quavonia_ExcludeForm

    ''' <summary>
    ''' Working copy of MakeBuzaiForm.DifferenceRows: one list per DiffIndex, in the order of
    ''' ComboBox1's items. It is written back only on OK.
    ''' </summary>
    Private Rows As List(Of List(Of String))
    ''' <summary>
    ''' Index of the list TextBox1 shows, -1 when it shows none.
    ''' </summary>
    Private ShownIndex As Integer = -1

    Private Sub Quavonia_ExcludeForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CopyRows()
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub _btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        KeepRow()
        MakeBuzaiForm.DifferenceRows = Rows
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub _btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub _btnFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fileOpenDialog As OpenFileDialog = New OpenFileDialog()
        If fileOpenDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return

        ' LoadSettingsFile replaces DifferenceRows (and the other conversion settings) only when
        ' the whole file was read; on failure it has shown its message and the edits here stay.
        Dim before As List(Of List(Of String)) = MakeBuzaiForm.DifferenceRows
        MakeBuzaiForm.LoadSettingsFile(fileOpenDialog.FileName)
        If MakeBuzaiForm.DifferenceRows IsNot before Then
            CopyRows()
            ShownIndex = -1
            ShowRow()
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        KeepRow()
        ShowRow()
    End Sub

    Private Sub CopyRows()
        Rows = New List(Of List(Of String))
        For i As Integer = 0 To ComboBox1.Items.Count - 1
            If MakeBuzaiForm.DifferenceRows IsNot Nothing AndAlso i < MakeBuzaiForm.DifferenceRows.Count AndAlso MakeBuzaiForm.DifferenceRows(i) IsNot Nothing Then
                Rows.Add(New List(Of String)(MakeBuzaiForm.DifferenceRows(i)))
            Else
                Rows.Add(New List(Of String))
            End If
        Next
    End Sub

    Private Sub ShowRow()
        If ComboBox1.SelectedIndex < 0 Then Return
        ShownIndex = ComboBox1.SelectedIndex
        TextBox1.Lines = Rows(ShownIndex).ToArray()
    End Sub

    Private Sub KeepRow()
        ' IsInFilterList compares with upper-cased names, so the names are kept upper-cased,
        ' one per line, without blanks or repeats.
        If ShownIndex < 0 Then Return
        Rows(ShownIndex) = TextBox1.Lines.Select(Function(s) s.Trim().ToUpper()).Where(Function(s) s <> "").Distinct().ToList()
    End Sub

End Class
