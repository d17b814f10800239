Imports Licensing

''' <summary>The licence program: its start, the gate that joins its checks, and its dialog.</summary>
Public Class LicensingTests

    ''' <summary>
    ''' Runs the launcher under mono as its own process and returns its exit code; the 60-second
    ''' wait fails the test instead of hanging it if the process never ends.
    ''' </summary>
    Private Shared Function RunLauncher(ByVal argument As String) As Integer
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lgate.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & argument) With {.UseShellExecute = False}
        Using p As Process = Process.Start(info)
            Assert.True(p.WaitForExit(60000), "launcher did not end")
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub LauncherRefusesOnThisMachine()
        ' A granted check would exit with the mode key Or 1 (odd); refused exits 0.
        Assert.Equal(0, RunLauncher("1,true,token,1.0.0.0"))
    End Sub

    <Fact>
    Public Sub OptionThatIsNotLicensedIsRefused()
        Assert.True(LicenseChecker.InitializeSession(22101, "app", 1, 0, 0, False, IO.Path.GetTempPath()))
        ' The session must be set up and option 2 registered before CheckOption is asked, so that
        ' the refusal comes from the licence check itself.
        Assert.True(LicenseGate.RegisterFeature(2, "option", 0))
        Assert.False(LicenseGate.CheckOption(2, False))
    End Sub

    <Fact>
    Public Sub AboutDialogCentresItsButtons()
        Using dialog As New AboutDialog()
            Dim centre As Integer = dialog.ClientSize.Width \ 2
            Assert.Equal(dialog.btOpen.Right + 5, dialog.btEnd.Left)
            ' The button pair counts as centred when btOpen's left margin to the centre matches
            ' btEnd's right margin within one pixel. Integer halving allows that pixel: width 301
            ' gives centre 150.
            Assert.InRange(centre - dialog.btOpen.Left - (dialog.btEnd.Right - centre), -1, 1)
        End Using
    End Sub

End Class
