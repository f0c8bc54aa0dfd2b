Imports Microsoft.Win32

''' <summary>
''' Tests in one collection run one at a time, so the options saved here are not overwritten by
''' another class mid-test.
''' </summary>
<Collection("2 Program")>
Public Class OptionsTests
    Private ReadOnly program As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        program = p
    End Sub
    ''' <summary>
    ''' GetValue returns Nothing when the "MiviVio" value is absent from the Run key, which is how a
    ''' disabled start at logon is detected.
    ''' </summary>
    Private Shared Function RunValue() As Object
        Using k As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
            Return k.GetValue("MiviVio")
        End Using
    End Function

    <Fact>
    Public Sub OkSavesEverySettingAndTheNextOpeningShowsIt()
        program.Run(AddressOf OkBody)
    End Sub

    Private Shared Sub OkBody()
        RunningProgram.Options(Sub(d)
                                   ' The dial-up list holds "Not Set" first, then the phone book's
                                   ' entries; here there is one, "My ISP".
                                   Assert.Equal(New Object() {"Not Set", "My ISP"}, d.cboDialup.Items.Cast(Of Object).ToArray())
                                   d.txtServer.Text = "ftp.example.test"
                                   d.txtFTPPort.Text = "2100"
                                   d.optNormal.Checked = True
                                   d.txtUsername.Text = "camuser"
                                   d.txtPassword.Text = "pa55"
                                   d.txtFTPDir.Text = "up"
                                   d.cboFTPInterval.Text = "10 sec"
                                   d.Option2.Checked = True
                                   d.cboDialup.Text = "My ISP"
                                   d.Chk_StartAtLogon.Checked = True
                               End Sub)
        ' The saved password must equal Encrypt of the typed text and must not be the plain text
        ' itself.
        Assert.Equal(Encrypt("pa55"), RunningProgram.Setting("FTPPassword"))
        Assert.NotEqual("pa55", RunningProgram.Setting("FTPPassword"))
        ' Start at logon writes the executable's path in double quotes as the Run value.
        Assert.Equal("""" & Application.ExecutablePath & """", RunValue())
        RunningProgram.Options(Sub(d)
                                   Assert.Equal("ftp.example.test", d.txtServer.Text)
                                   Assert.Equal("2100", d.txtFTPPort.Text)
                                   Assert.Equal("camuser", d.txtUsername.Text)
                                   ' Reopening shows the plain password, so the saved setting is
                                   ' decrypted again on load.
                                   Assert.Equal("pa55", d.txtPassword.Text)
                                   Assert.Equal("up", d.txtFTPDir.Text)
                                   Assert.Equal("10 sec", d.cboFTPInterval.Text)
                                   Assert.True(d.Option2.Checked)
                                   Assert.Equal("My ISP", d.cboDialup.Text)
                                   Assert.True(d.Chk_StartAtLogon.Checked)
                                   Assert.True(d.txtUsername.Enabled AndAlso d.txtPassword.Enabled)
                                   d.optAnonymous.Checked = True
                                   ' Choosing anonymous disables both credential boxes at once,
                                   ' before OK is clicked.
                                   Assert.False(d.txtUsername.Enabled OrElse d.txtPassword.Enabled)
                                   d.Chk_StartAtLogon.Checked = False
                                   d.cboDialup.Text = "Not Set"
                               End Sub)
        ' Unchecking Start at logon removes the Run value rather than leaving it empty.
        Assert.Null(RunValue())
        Assert.Equal("anonymous", FTPUsername)
        ' An anonymous login uses the fixed pair "anonymous" and "guest", not the typed
        ' credentials.
        Assert.Equal("guest", FTPPassword)
        RunningProgram.Options(Sub(d)
                                   Assert.True(d.optAnonymous.Checked)
                                   ' The anonymous choice and the disabled boxes survive a save
                                   ' and a reopen.
                                   Assert.False(d.txtUsername.Enabled OrElse d.txtPassword.Enabled)
                               End Sub)
    End Sub

    <Fact>
    Public Sub OneOfTheTwoSaveBoxesAlwaysStaysChecked()
        program.Run(AddressOf SaveBoxesBody)
    End Sub

    Private Shared Sub SaveBoxesBody()
        RunningProgram.Options(Sub(d)
                                   d.chkSaveLocally.Checked = True
                                   d.ChkSaveToFTP.Checked = False
                                   ' Unchecking the only checked save box puts its check back, so
                                   ' at least one of local saving and FTP saving stays on.
                                   d.chkSaveLocally.Checked = False
                                   Assert.True(d.chkSaveLocally.Checked)
                                   d.ChkSaveToFTP.Checked = True
                                   d.chkSaveLocally.Checked = False
                                   d.ChkSaveToFTP.Checked = False
                                   ' ok:=False closes the dialog without saving, so these toggles
                                   ' leave the stored options as they were.
                                   Assert.True(d.ChkSaveToFTP.Checked)
                               End Sub, ok:=False)
    End Sub

    <Fact>
    Public Sub CancelSavesNothingAndTheCaptureKeepsTheSavedInterval()
        program.Run(AddressOf CancelBody)
    End Sub

    Private Shared Sub CancelBody()
        Dim folder As String = Path.Combine(RunningProgram.Pictures, "interval")
        RunningProgram.Options(Sub(d)
                                   d.txtServer.Text = "saved.example.test"
                                   d.txtLocalDir.Text = folder
                                   d.cboFTPInterval.Text = "5 sec"
                                   d.chkSaveLocally.Checked = True
                                   d.ChkSaveToFTP.Checked = False
                               End Sub)
        RunningProgram.Options(Sub(d)
                                   d.txtServer.Text = "cancelled.example.test"
                                   d.cboFTPInterval.Text = "2 min"
                               End Sub, ok:=False)
        Assert.Equal("saved.example.test", RunningProgram.Setting("FTPServer"))
        ' "5 sec" is stored as the bare number "5".
        Assert.Equal("5", RunningProgram.Setting("FTPInterval"))
        Dim f As frmMain = RunningProgram.Main
        RunningProgram.UI(Sub() f.cmdStart.PerformClick())
        Try
            ' The wait lasts until the timer leaves its starting interval of 1, which shows that
            ' Start has set it.
            RunningProgram.WaitFor(Function() RunningProgram.UI(Function() f.TimerSend.Interval) <> 1, 10)
            ' The saved 5 seconds give 5 * 1000 + 10 + 1 = 5011 ms. The cancelled "2 min" would
            ' have given 120 * 1000 + 11 = 120011.
            Assert.Equal(5 * 1000 + 10 + 1, RunningProgram.UI(Function() f.TimerSend.Interval))
        Finally
            ' The capture is stopped in the Finally so that a failed assertion does not leave the
            ' timer running into the next test.
            RunningProgram.UI(Sub() f.cmdStop.PerformClick())
        End Try
    End Sub
End Class
