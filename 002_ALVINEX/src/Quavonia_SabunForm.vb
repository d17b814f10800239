''' <summary>
''' A dialog for choosing which conversion flags to apply and which contiguous range of Z labels to
''' act on, with an optional strip-text setting. On load it reads span data, fills both combo boxes
''' with the same reversed Z label list, and restores the previous choices from the shared
''' MakeBuzaiForm fields. OK writes the choices back to those fields, and Cancel leaves them
''' unchanged. TextEnabled keeps dependent controls in step whenever the related check boxes change.
''' </summary>
Public Class Quavonia_SabunForm

    Private Sub SABUNForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' In Normal mode GroupBox2 and CheckBox10 are hidden, and every control below them moves
        ' up by the gap they leave. The form also shrinks by that gap, so no empty band is left.
        If (DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.[Normal]) Then
            GroupBox2.Visible = False
            CheckBox10.Visible = False
            Dim Geta As Integer = GroupBox3.Top - GroupBox2.Top
            GroupBox3.Top -= Geta
            CheckBox8.Top -= Geta
            CheckBox11_Remove.Top -= Geta
            TextBox11_Remove.Top -= Geta
            Label11_Remove.Top -= Geta
            Button3.Top -= Geta
            Button4.Top -= Geta
            Height -= Geta
            Text = "削除部材指定（パス２）"
        End If

        ' 1) まず読み込み
        SIRCADReadKEI.ReadSpan()

        Dim allZ = SIRCADdata.Tnam.ZOrigin
        Dim zFiltered As String()
        ' With fewer than two Nothing entries ZOrigin is used, otherwise Z. In both cases the
        ' first entry is dropped and the rest are reversed. OKButton3_Click repeats this rule so
        ' its indices match the combo items.
        If allZ.Count(Function(a) a Is Nothing) < 2 Then
            zFiltered = SIRCADdata.Tnam.ZOrigin.Skip(1).Reverse.ToArray
        Else
            zFiltered = SIRCADdata.Tnam.Z.Skip(1).Reverse.ToArray
        End If
        ComboBox1.Items.AddRange(zFiltered)
        ComboBox2.Items.AddRange(zFiltered)

        ComboBox1.SelectedIndex = zFiltered.Length - 1
        ComboBox2.SelectedIndex = 0

        CheckBox8.Checked = MakeBuzaiForm.FilterEnabled
        CheckBox9.Checked = MakeBuzaiForm.IncludeNeighbour
        If MakeBuzaiForm.Labels.Any Then
            ' The saved range is restored only when both of its ends still exist in the current
            ' list, so stale labels never reach the combo text.
            If zFiltered.Contains(MakeBuzaiForm.Labels.First) AndAlso
               zFiltered.Contains(MakeBuzaiForm.Labels.Last) Then
                ComboBox2.Text = MakeBuzaiForm.Labels.First
                ComboBox1.Text = MakeBuzaiForm.Labels.Last
            End If
        End If
        GroupBox3.Enabled = CheckBox8.Checked
        CheckBox11_Remove.Checked = MakeBuzaiForm.IsLastFlagSet
        TextBox11_Remove.Text = MakeBuzaiForm.StripText
        TextEnabled()
    End Sub

    Private Sub OKButton3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        MakeBuzaiForm.ConvertFlags = New List(Of Boolean) _
             From {CheckBox1_Kaidaka.Checked, CheckBox2_Span.Checked,
                   CheckBox3_Sect.Checked, CheckBox4_Rein.Checked, CheckBox5_Level.Checked,
                   CheckBox6_Yori.Checked, CheckBox7_Mate.Checked, CheckBox_Buzai.Checked,
                   CheckBox10.Checked, CheckBox1_Conc.Checked}
        ' The flag order is fixed by the list above, so index 8 is CheckBox10. When CheckBox10 is
        ' off, flags 0, 1, 4, 5, 7 and 9 are cleared.
        If Not MakeBuzaiForm.ConvertFlags(8) Then
            MakeBuzaiForm.ConvertFlags(7) = False
            MakeBuzaiForm.ConvertFlags(1) = False
            MakeBuzaiForm.ConvertFlags(5) = False
            MakeBuzaiForm.ConvertFlags(0) = False
            MakeBuzaiForm.ConvertFlags(4) = False
            MakeBuzaiForm.ConvertFlags(9) = False
        End If
        MakeBuzaiForm.FilterEnabled = CheckBox8.Checked
        MakeBuzaiForm.IncludeNeighbour = CheckBox9.Checked
        Dim revZ As List(Of String)
        If SIRCADdata.Tnam.ZOrigin.Count(Function(a) a Is Nothing) < 2 Then
            revZ = SIRCADdata.Tnam.ZOrigin.Skip(1).Reverse().ToList()
        Else
            revZ = SIRCADdata.Tnam.Z.Skip(1).Reverse().ToList()
        End If
        Dim idx1 As Integer = revZ.FindIndex(Function(j) j = ComboBox1.Text)
        Dim idx2 As Integer = revZ.FindIndex(Function(n) n = ComboBox2.Text)

        ' Taking the min and max lets either combo hold the upper end. For example, idx1 = 4 and
        ' idx2 = 1 saves revZ items 1 to 4, which is four labels.
        Dim i1 = Math.Min(idx1, idx2)
        Dim i2 = Math.Max(idx1, idx2)

        MakeBuzaiForm.Labels = revZ.Skip(i1).Take(i2 - i1 + 1).ToList()
        MakeBuzaiForm.IsLastFlagSet = CheckBox11_Remove.Checked
        MakeBuzaiForm.StripText = TextBox11_Remove.Text

        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub CancelButton4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub


    Private Sub CheckBox_Buzai_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Buzai.CheckedChanged, CheckBox10.CheckedChanged, CheckBox8.CheckedChanged
        TextEnabled()
    End Sub
    Private Sub TextEnabled()
        GroupBox4.Enabled = CheckBox10.Checked
        ' A checked Buzai option forces Yori and Span on and locks them, so neither can be cleared
        ' while it stays checked.
        If CheckBox_Buzai.Checked Then
            CheckBox6_Yori.Checked = True
            CheckBox2_Span.Checked = True
            CheckBox6_Yori.Enabled = False
            CheckBox2_Span.Enabled = False
        Else
            CheckBox6_Yori.Enabled = True
            CheckBox2_Span.Enabled = True
        End If
        GroupBox3.Enabled = CheckBox8.Checked
    End Sub
    Private Sub CheckBox_11_Remove(sender As Object, e As EventArgs) Handles CheckBox11_Remove.CheckedChanged
        TextBox11_Remove.Enabled = CheckBox11_Remove.Checked
    End Sub

End Class
