Imports System.Text.RegularExpressions

<Collection("Program")>
Public Class FtpTests
    Implements IDisposable
    Private ReadOnly server As New LocalFtpServer("ftp-user", "cam", "secret")
    Private ReadOnly anonymous As New LocalFtpServer("ftp-anonymous")
    Private ReadOnly local As String = Path.Combine(RunningProgram.Pictures, "ftp")

    Private Sub Settings(ByVal port As Integer, ByVal isAnonymous As Boolean, ByVal password As String, ByVal folder As String)
        RunningProgram.Options(Sub(d)
                                   d.txtServer.Text = "127.0.0.1"
                                   d.txtFTPPort.Text = CStr(port)
                                   d.txtUsername.Text = "cam"
                                   d.txtPassword.Text = password
                                   d.txtFTPDir.Text = folder
                                   d.optNormal.Checked = Not isAnonymous
                                   d.optAnonymous.Checked = isAnonymous
                                   d.txtLocalDir.Text = local
                                   d.ChkSaveToFTP.Checked = True
                                   d.chkSaveLocally.Checked = False
                                   d.cboFTPInterval.Text = "0 sec"
                               End Sub)
    End Sub

    Private Shared Sub StopAndCheckDisconnected()
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStop.PerformClick())
        RunningProgram.WaitFor(Function() RunningProgram.CommunicationsLog().Contains("Disconnected"), 30)
        Assert.Equal("Welcome to " & Application.ProductName, RunningProgram.UI(Function() RunningProgram.Main.lblStatus.Text))
    End Sub

    <Fact>
    Public Sub StartSendsPicturesToTheServerAndStopDisconnects()
        Settings(server.Port, False, "secret", "")
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStart.PerformClick())
        RunningProgram.WaitFor(Function() server.Pictures("").Length >= 2, 60)
        StopAndCheckDisconnected()
        Assert.Matches(New Regex("^pic\d{4}-\d{2}-\d{2}_\d{2}h\d{2}m\d{2}s\.jpg$"), Path.GetFileName(server.Pictures("")(0)))
        Assert.Contains("Login successful.", RunningProgram.CommunicationsLog())
        Assert.Empty(Directory.GetFiles(local, "*.jpg"))
        Dim bar As ProgressBar = RunningProgram.Main.ProgressSend
        Assert.True(RunningProgram.UI(Function() bar.Maximum > 0 AndAlso bar.Value = bar.Maximum))
    End Sub

    <Fact>
    Public Sub AnonymousLoginSendsIntoTheFtpFolder()
        Directory.CreateDirectory(Path.Combine(anonymous.Folder, "pics", "cam"))
        Settings(anonymous.Port, True, "", "pics\cam")
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStart.PerformClick())
        RunningProgram.WaitFor(Function() anonymous.Pictures(Path.Combine("pics", "cam")).Length >= 1, 60)
        StopAndCheckDisconnected()
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedAndNothingIsSent()
        Settings(server.Port, False, "wrong", "")
        Dim before As Integer = Directory.GetFiles(server.Folder, "*.jpg").Length
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStart.PerformClick())
        RunningProgram.WaitFor(Function() RunningProgram.CommunicationsLog().Contains("Authentication failed"), 30)
        Thread.Sleep(3000)
        StopAndCheckDisconnected()
        Assert.Equal(before, Directory.GetFiles(server.Folder, "*.jpg").Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Dispose()
        anonymous.Dispose()
    End Sub
End Class
