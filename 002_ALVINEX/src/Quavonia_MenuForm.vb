' Shows a dialog where the user picks a file, which is copied to a fixed path under
' Commons.BasePath. The OK button is enabled only while that copy exists, checked on load and
' after each pick. OK sets DoSIRCAD.ConvertMode to Difference only when RadioButton2 is checked.
Imports App.Resources

Public Class Quavonia_MenuForm

    Private Sub _btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If RadioButton2.Checked Then
            ' If RadioButton2 is unchecked, ConvertMode keeps whatever value it already had.
            DoSIRCAD.ConvertMode = DoSIRCAD.ConvertModeEnum.Difference
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub _btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub _btnFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Using fileOpenDialog As OpenFileDialog = New OpenFileDialog()
        fileOpenDialog.Filter = EncodedStringTable.DecodeText131()
        fileOpenDialog.FileName = EncodedStringTable.DecodeAt23972Len36()
        Dim res As DialogResult
        res = fileOpenDialog.ShowDialog()

        If res = Windows.Forms.DialogResult.OK Then

            Dim fi As String = Commons.BasePath & EncodedStringTable.DecodeAt23972Len36()
            ' Avoids copying the chosen file onto itself when the user picked the target.
            If fileOpenDialog.FileName <> fi Then
                ' Overwrite is True, so an earlier copy is replaced.
                System.IO.File.Copy(fileOpenDialog.FileName, fi, True)

            End If

            'ボタンは押せる状態へ
            Button1.Enabled = System.IO.File.Exists(fi)
        End If
        End Using
    End Sub


    Private Sub Quavonia_MenuForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fi As String = Commons.BasePath & EncodedStringTable.DecodeAt23972Len36()
        ' OK stays disabled until a file has been copied in.
        Button1.Enabled = System.IO.File.Exists(fi)
    End Sub
End Class
