Public Class SysInfoForm

    Private Sub SysInfoForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The add-in's own assembly is read, not the entry assembly: under a host program
        ' My.Application.Info can describe the host instead of the add-in.
        Dim info As New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(GetType(SysInfoForm).Assembly)
        Label1.Text = Commons.YearFolderName
        Label2.Text = info.AssemblyName & " " & info.Version.ToString()
    End Sub

    Private Sub _btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub _btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
