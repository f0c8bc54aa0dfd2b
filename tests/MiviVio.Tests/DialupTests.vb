''' <summary>
''' Drives the running program through its Options dialog and its Start and Stop buttons to check
''' dial-up behaviour. A reachable server turns the host light on. An unreachable server, or one
''' that never answers the ping, makes the program dial the chosen entry. A server that answers
''' again after dialling gets the connection hung up, and "Not Set" dials nothing. Progress is read
''' from two files under the system root, a "connected" file holding the dialled entry's name and
''' routes.added, and from the colour at the centre of the toolbar light images. Every capture a
''' body starts is stopped in a Finally, so a failed wait does not leave the next test capturing.
''' </summary>
<Collection("2 Program")>
Public Class DialupTests
    Private ReadOnly program As ProgramFixture
    ''' <summary>
    ''' The file exists while an entry is dialled, and its text is the entry's name (see DialBody).
    ''' </summary>
    Private Shared ReadOnly Connected As String = Path.Combine(RunningProgram.SystemRoot, "system32", "ras", "connected")

    Public Sub New(ByVal p As ProgramFixture)
        program = p
    End Sub

    ''' <summary>The colour of a light: "on" (green), "off" (grey), "toggle" (yellow) or "none".</summary>
    Private Shared Function Light(ByVal label As ToolStripLabel) As String
        ' Only the pixel at the centre of the image is read, and the checks are made in order.
        ' Pure green (0,255,0) gives "on". Yellow (255,255,0) gives "toggle". Mid grey
        ' (128,128,128) gives "off".
        Return RunningProgram.UI(Function()
                                     Dim img As Bitmap = TryCast(label.Image, Bitmap)
                                     If img Is Nothing Then Return "none"
                                     Dim c As Color = img.GetPixel(img.Width \ 2, img.Height \ 2)
                                     If c.G > 200 AndAlso c.R < 100 Then Return "on"
                                     If c.G > 200 AndAlso c.R > 200 AndAlso c.B < 100 Then Return "toggle"
                                     ' The alpha check keeps a transparent centre from being read
                                     ' as grey "off"; such a pixel falls through to "none".
                                     If c.A > 0 AndAlso Math.Abs(CInt(c.R) - c.G) < 20 AndAlso c.R < 150 Then Return "off"
                                     Return "none"
                                 End Function)
    End Function

    ''' <summary>FTP server and dial-up entry through Options, then Start with FTP on.</summary>
    Private Shared Sub StartWith(ByVal server As String, ByVal dialup As String)
        RunningProgram.Options(Sub(d)
                                   d.txtServer.Text = server
                                   d.cboDialup.Text = dialup
                                   ' The test runs with FTP only; the local folder is set so
                                   ' pictures still have a place to be written first.
                                   d.txtLocalDir.Text = Path.Combine(RunningProgram.Pictures, "dialup")
                                   d.ChkSaveToFTP.Checked = True
                                   d.chkSaveLocally.Checked = False
                               End Sub)
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStart.PerformClick())
    End Sub

    Private Shared Sub StopCapture()
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStop.PerformClick())
    End Sub

    <Fact>
    Public Sub AReachableServerTurnsTheHostLightOn()
        program.Run(AddressOf ReachableBody)
    End Sub

    Private Shared Sub ReachableBody()
        ' With "Not Set" no dial can happen, so a green light here comes from reaching the server
        ' itself.
        StartWith("127.0.0.1", "Not Set")
        Try
            RunningProgram.WaitFor(Function() Light(RunningProgram.Main.lblReachable) = "on", 30)
        Finally
            StopCapture()
        End Try
    End Sub

    <Fact>
    Public Sub AnUnreachableServerDialsTheEntryAndTheAnsweringServerHangsItUp()
        program.Run(AddressOf DialBody)
    End Sub

    Private Shared Sub DialBody()
        Dim f As frmMain = RunningProgram.Main
        Dim routes As String = Path.Combine(RunningProgram.SystemRoot, "system32", "routes.added")
        ' Deleting the file first means the waits below see only the route changes made in this
        ' run.
        File.Delete(routes)
        ' The server was last resolved to 127.0.0.1; its new name does not resolve.
        RunningProgram.Options(Sub(d) d.txtServer.Text = "127.0.0.1")
        StartWith("unreachable.invalid", "My ISP")
        Try
            RunningProgram.WaitFor(Function() File.Exists(Connected) AndAlso Light(f.lblDialup) = "on", 30)
            Assert.Equal("My ISP", File.ReadAllText(Connected))
            ' The light is asserted at once, with no wait, so the click must turn it off before
            ' PerformClick returns.
            RunningProgram.UI(Sub() f.ToolStripButton1.PerformClick())
            Assert.Equal("off", Light(f.lblDialup))
            ' Dialled, the host route is added and removed again, although the ping by name throws.
            RunningProgram.WaitFor(Function() File.Exists(routes), 15)
            RunningProgram.WaitFor(Function() Not File.ReadAllText(routes).Contains("127.0.0.1 "), 10)
        Finally
            StopCapture()
        End Try
        ' Dialled, the server answers again over a host route through the LAN gateway.
        StartWith("127.0.0.1", "My ISP")
        Try
            ' In this run the server answers after dialling, so the connection is hung up and the
            ' file disappears.
            RunningProgram.WaitFor(Function() Not File.Exists(Connected), 30)
            RunningProgram.WaitFor(Function() Light(f.lblDialup) = "off", 10)
            RunningProgram.WaitFor(Function() Not File.ReadAllText(routes).Contains("127.0.0.1 "), 10)
        Finally
            StopCapture()
        End Try
    End Sub

    <Fact>
    Public Sub AServerThatDoesNotAnswerThePingDialsTheEntry()
        program.Run(AddressOf SilentBody)
    End Sub

    Private Shared Sub SilentBody()
        ' Deleting the file first means the wait can only succeed on a dial made in this run.
        File.Delete(Connected)
        ' A documentation address that nothing answers: the ping times out instead of throwing.
        StartWith("198.51.100.1", "My ISP")
        Try
            RunningProgram.WaitFor(Function() File.Exists(Connected), 30)
        Finally
            StopCapture()
            ' The dial is undone so that the next test starts with no entry connected.
            File.Delete(Connected)
        End Try
    End Sub

    <Fact>
    Public Sub AnEmptyPhoneBookHasNoEntries()
        Dim book As String = Path.Combine(RunningProgram.SystemRoot, "system32", "ras", "rasphone.pbk")
        Dim entries As String = File.ReadAllText(book)
        ' The phone book is emptied for this body only; the Finally writes the saved entries back
        ' even if the body fails.
        File.WriteAllText(book, "")
        Try
            program.Run(AddressOf EmptyPhoneBookBody)
        Finally
            File.WriteAllText(book, entries)
        End Try
    End Sub

    Private Shared Sub EmptyPhoneBookBody()
        Assert.Empty(ModRasEntry.GetRasEntries())
    End Sub

    <Fact>
    Public Sub NotSetDialsNothing()
        program.Run(AddressOf NotSetBody)
    End Sub

    Private Shared Sub NotSetBody()
        StartWith("unreachable.invalid", "Not Set")
        Try
            ' The twelve seconds give the program time to dial. With "Not Set" no connected file
            ' may appear, even though the server does not resolve.
            Thread.Sleep(12000)
            Assert.False(File.Exists(Connected))
        Finally
            StopCapture()
        End Try
    End Sub
End Class
