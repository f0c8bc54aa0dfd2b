Imports System.Text.RegularExpressions

''' <summary>
''' Tests in this collection run one at a time, so the FTP options set here are not overwritten
''' mid-test by another class.
''' </summary>
<Collection("2 Program")>
Public Class FtpTests
    Implements IDisposable
    Private ReadOnly program As ProgramFixture
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test. Each test therefore starts both
    ''' servers on fresh free ports, and Dispose stops them.
    ''' </summary>
    Private ReadOnly server As New LocalFtpServer("ftp-user", "cam", "secret")
    Private ReadOnly anonymous As New LocalFtpServer("ftp-anonymous")

    Public Sub New(ByVal p As ProgramFixture)
        program = p
    End Sub

    ''' <summary>Options for this machine's server: port, anonymous, password, FTP folder, local folder, passive transfers.</summary>
    Private Shared Sub Settings(ByVal port As Integer, ByVal isAnonymous As Boolean, ByVal password As String, ByVal folder As String, Optional ByVal localFolder As String = Nothing, Optional ByVal passive As Boolean = False)
        RunningProgram.Options(Sub(d)
                                   d.txtServer.Text = "127.0.0.1"
                                   d.txtFTPPort.Text = CStr(port)
                                   d.txtUsername.Text = "cam"
                                   d.txtPassword.Text = password
                                   d.txtFTPDir.Text = folder
                                   d.optNormal.Checked = Not isAnonymous
                                   d.optAnonymous.Checked = isAnonymous
                                   ' Passing Nothing picks the "ftp" folder under
                                   ' RunningProgram.Pictures.
                                   d.txtLocalDir.Text = If(localFolder, Path.Combine(RunningProgram.Pictures, "ftp"))
                                   d.ChkSaveToFTP.Checked = True
                                   d.chkSaveLocally.Checked = False
                                   d.cboFTPInterval.Text = "0 sec"
                                   ' Option2 is the passive-transfer choice and Option1 the active
                                   ' one.
                                   If passive Then d.Option2.Checked = True Else d.Option1.Checked = True
                               End Sub)
    End Sub

    Private Shared Function Disconnections() As Integer
        ' Only lines ending in a tab and "Disconnected" are counted, one per session the program
        ' closed.
        Return RunningProgram.UI(Function() RunningProgram.Main.lstConnectionInfo.Items.Cast(Of String).Count(Function(l) l.EndsWith(vbTab & "Disconnected")))
    End Function

    Private Shared Sub StopAndCheckDisconnected()
        ' The count is taken before Stop so that a disconnection from an earlier test cannot
        ' satisfy the wait.
        Dim before As Integer = Disconnections()
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStop.PerformClick())
        RunningProgram.WaitFor(Function() Disconnections() > before, 30)
        Thread.Sleep(1000)
        ' After the disconnect the status label must be back to its idle welcome text.
        Assert.Equal("Welcome to MiviVio", RunningProgram.UI(Function() RunningProgram.Main.lblStatus.Text))
    End Sub

    <Fact>
    Public Sub StartSendsPicturesToTheServerAndStopDisconnects()
        ' The body is Shared and reads the port and folder back through RunningProgram.Arg, by
        ' position.
        program.Run(AddressOf SendBody, New Object() {server.Port, server.Folder})
    End Sub

    Private Shared Sub SendBody()
        Dim port As Integer = RunningProgram.Arg(0)
        Dim folder As String = RunningProgram.Arg(1)
        ' The local folder is the default that a new user has.
        Settings(port, False, "secret", "", "c:\MiviVioPictures")
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStart.PerformClick())
        ' PicturesIn counts only files that open as 320-wide pictures, so a partly uploaded file
        ' does not end the wait early.
        RunningProgram.WaitFor(Function() LocalFtpServer.PicturesIn(folder).Length >= 2, 60)
        StopAndCheckDisconnected()
        Assert.Matches(New Regex("^pic\d{4}-\d{2}-\d{2}_\d{2}h\d{2}m\d{2}s\.jpg$"), Path.GetFileName(LocalFtpServer.PicturesIn(folder)(0)))
        Assert.Contains("Login successful.", RunningProgram.CommunicationsLog())
        ' Sent pictures are removed; Stop may abort the pass that took the newest one.
        Assert.InRange(Directory.GetFiles(modVariables.LocalDir, "*.jpg").Length, 0, 1)
        Dim bar As ProgressBar = RunningProgram.Main.ProgressSend
        ' A full progress bar with a non-zero Maximum shows that the last transfer reported all of
        ' its bytes.
        Assert.True(RunningProgram.UI(Function() bar.Maximum > 0 AndAlso bar.Value = bar.Maximum))
    End Sub

    <Fact>
    Public Sub AnonymousLoginSendsIntoTheFtpFolderInPassiveMode()
        ' The folder has to exist on the server before Start, because the body waits for pictures
        ' inside it.
        Directory.CreateDirectory(Path.Combine(anonymous.Folder, "pics", "cam"))
        program.Run(AddressOf AnonymousBody, New Object() {anonymous.Port, Path.Combine(anonymous.Folder, "pics", "cam")})
    End Sub

    Private Shared Sub AnonymousBody()
        Dim folder As String = RunningProgram.Arg(1)
        Settings(RunningProgram.Arg(0), True, "", "pics\cam", passive:=True)
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStart.PerformClick())
        RunningProgram.WaitFor(Function() LocalFtpServer.PicturesIn(folder).Length >= 1, 60)
        StopAndCheckDisconnected()
        ' Passive mode is confirmed by the server's reply text in the communications log.
        Assert.Contains("passive mode", RunningProgram.CommunicationsLog())
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedAndNothingIsSent()
        Dim before As Integer = Directory.GetFiles(server.Folder, "*.jpg").Length
        program.Run(AddressOf WrongPasswordBody, New Object() {server.Port})
        ' The server folder's picture count is taken before and after the run; a refused login
        ' must leave it unchanged.
        Assert.Equal(before, Directory.GetFiles(server.Folder, "*.jpg").Length)
    End Sub

    Private Shared Sub WrongPasswordBody()
        Settings(RunningProgram.Arg(0), False, "wrong", "")
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStart.PerformClick())
        RunningProgram.WaitFor(Function() RunningProgram.CommunicationsLog().Contains("Authentication failed"), 30)
        ' The extra three seconds give the program time to send anything a later attempt might
        ' push, before Stop is clicked.
        Thread.Sleep(3000)
        StopAndCheckDisconnected()
    End Sub

    ''' <summary>
    ''' Both servers are stopped after each test, including the one that test did not use.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.Dispose()
        anonymous.Dispose()
    End Sub
End Class
