Imports System.Text.RegularExpressions

''' <summary>
''' Tests in one xUnit collection never run in parallel with each other, so these bodies do not
''' change the shared program's options while another class marked "2 Program" is driving it.
''' </summary>
<Collection("2 Program")>
Public Class CaptureTests
    Private ReadOnly program As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        program = p
    End Sub
    ''' <summary>
    ''' A whole name is "pic", a four-digit group and two two-digit groups joined by dashes, an
    ''' underscore, then two-digit groups followed by h, m and s, and ".jpg". The anchors reject any
    ''' other file in the folder.
    ''' </summary>
    Private Shared ReadOnly PictureName As New Regex("^pic\d{4}-\d{2}-\d{2}_\d{2}h\d{2}m\d{2}s\.jpg$")

    <Fact>
    Public Sub StartSavesJpegPicturesLocallyUntilStop()
        program.Run(AddressOf SaveLocallyBody)
    End Sub

    Private Shared Sub SaveLocallyBody()
        Dim folder As String = Path.Combine(RunningProgram.Pictures, "local")
        RunningProgram.Options(Sub(d)
                                   d.txtLocalDir.Text = folder
                                   d.chkSaveLocally.Checked = True
                                   d.ChkSaveToFTP.Checked = False
                                   ' "0 sec" sets no pause between captures, so two pictures
                                   ' arrive well within the wait below.
                                   d.cboFTPInterval.Text = "0 sec"
                               End Sub)
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStart.PerformClick())
        ' The folder is checked first because Directory.GetFiles throws on a folder that does not
        ' exist yet.
        RunningProgram.WaitFor(Function() Directory.Exists(folder) AndAlso Directory.GetFiles(folder, "*.jpg").Length >= 2, 30)
        RunningProgram.UI(Sub() RunningProgram.Main.cmdStop.PerformClick())
        ' The pause lets the pass that was running when Stop was clicked end before the folder is
        ' listed.
        Thread.Sleep(1500)
        Dim pictures As String() = Directory.GetFiles(folder, "*.jpg")
        Assert.All(pictures, Sub(p) Assert.Matches(PictureName, Path.GetFileName(p)))
        Using img As Image = Image.FromFile(pictures(0))
            ' Every picture checked is expected to be 320 by 240.
            Assert.Equal(New Size(320, 240), img.Size)
        End Using
        ' Stop may abort the pass that is converting the newest picture; no older one keeps its .bmp.
        Array.Sort(pictures)
        ' The fixed-width fields in the names make a name sort the same as a time sort, so after
        ' Array.Sort the last element is the newest picture and Take(Length - 1) leaves it out.
        Assert.All(pictures.Take(pictures.Length - 1), Sub(p) Assert.False(File.Exists(Path.ChangeExtension(p, ".bmp"))))
        Assert.Contains("Local saving stopped", RunningProgram.CommunicationsLog())
        Thread.Sleep(1500)
        ' A second count after a further pause proves that no picture is written once Stop has
        ' run.
        Assert.Equal(pictures.Length, Directory.GetFiles(folder, "*.jpg").Length)
    End Sub

    <Fact>
    Public Sub DriverDialogsFollowTheCapsAndFormatReconnectsAndResizesTheCameraWindow()
        program.Run(AddressOf DialogsBody)
    End Sub

    Private Shared Sub DialogsBody()
        Dim f As frmMain = RunningProgram.Main
        Assert.True(RunningProgram.UI(Function() f.mnuSourceDLG.Enabled AndAlso f.mnuFormatDLG.Enabled AndAlso f.mnuDisplayDLG.Enabled))
        Dim camera As Form = RunningProgram.UI(Function() f.OwnedForms.OfType(Of frmCamera).Single())
        ' The window is shrunk first so that the size asserted below can only come from the Format
        ' dialog's resize.
        RunningProgram.UI(Sub() camera.Size = New Size(200, 150))
        RunningProgram.UI(Sub() f.mnuFormatDLG.PerformClick())
        Assert.Equal(New Size(320, 250), RunningProgram.UI(Function() camera.Size))
        ' After the reconnect the camera list still holds a single entry, not a second copy.
        Assert.Equal(1, RunningProgram.UI(Function() f.ComboCamera.Items.Count))
    End Sub

    <Fact>
    Public Sub GetRouteTakesTheDefaultRouteWithTheLowestMetric()
        ' The script writes the route table to the path given as its fifth argument, with every
        ' backslash turned into a slash by ${5//\\//}.
        Dim script As String = Path.Combine(RunningProgram.Root, "routeprint.sh")
        ' Written aside and renamed, as the cmd.exe stand-in does: GetRoute reads the file once it exists.
        File.WriteAllText(script, "#!/bin/bash" & vbLf & "f=${5//\\//}" & vbLf & "printf '%s\r\n' 'Active Routes:' " &
            "'          0.0.0.0          0.0.0.0         10.1.1.1        10.1.1.5     30' " &
            "'         10.2.2.0    255.255.255.0          0.0.0.0        10.2.2.5      1' " &
            "'          0.0.0.0          0.0.0.0         10.2.2.1        10.2.2.5     20' " &
            "'          0.0.0.0          0.0.0.0         10.3.3.1        10.3.3.5     25' > ""$f.part"" && mv ""$f.part"" ""$f""" & vbLf)
        ' Without the execute bit, starting the script through COMSPEC fails.
        Process.Start("chmod", "+x " & script).WaitForExit()
        Dim comspec As String = Environment.GetEnvironmentVariable("COMSPEC")
        ' COMSPEC is pointed at the script so that GetRoute runs it. The old value is restored in
        ' the Finally so later tests see the real shell.
        Environment.SetEnvironmentVariable("COMSPEC", script)
        Try
            Dim r As clsRoutePrint.Route = New clsRoutePrint().GetRoute()
            Assert.Equal("10.2.2.1", r.IPGateway)
            Assert.Equal("10.2.2.5", r.IPInterface)
            Assert.Equal(20, r.Metric)
        Finally
            Environment.SetEnvironmentVariable("COMSPEC", comspec)
        End Try
    End Sub
End Class
