''' <summary>
''' Two start tests. The first looks inside the program started by the "1 Start" fixture: it checks
''' the window title and status, the default registry settings, the trial-day file, the
''' communications log, the camera list and the camera window's size. The second launches a separate
''' mono process whose registry and Windows folder lie under their own folder. That process has
''' connect-on-startup set, and the test waits until the program has saved a picture on its own.
''' </summary>
<Collection("1 Start")>
Public Class StartTests
    Private ReadOnly program As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        program = p
    End Sub

    <Fact>
    Public Sub StartOpensTheWindowsWritesTheDefaultsAndTheTrialDay()
        program.Run(AddressOf StartBody)
    End Sub

    Private Shared Sub StartBody()
        Dim f As frmMain = RunningProgram.Main
        Assert.Equal(" MiviVio 2.0 Trial version", RunningProgram.UI(Function() f.Text))
        Assert.Equal("Welcome to MiviVio", RunningProgram.UI(Function() f.lblStatus.Text))
        Assert.Equal("MyFtpServer.com", RunningProgram.Setting("FTPServer"))
        Assert.Equal("1", RunningProgram.Setting("SaveLocally"))
        Assert.Equal("0", RunningProgram.Setting("SaveToFTP"))
        Assert.Equal("c:\MiviVioPictures", RunningProgram.Setting("LocalDir"))
        Assert.Equal("Not Set", RunningProgram.Setting("Dialup"))
        ' The trial day is the number of whole days since 1 January 1980, so on 2 January 1980 it
        ' would be 1.
        Dim day As Long = DateDiff(DateInterval.Day, #1/1/1980#, Now.Date)
        ' regme.ini lies under the temporary Windows folder that the fixture sets as SystemRoot.
        Assert.Equal(day.ToString(), File.ReadAllText(Path.Combine(RunningProgram.SystemRoot, "system32", "regme.ini")).Trim())
        Assert.Contains("LAN Default Gateway found: ", RunningProgram.CommunicationsLog())
        Assert.Equal("Stand-in capture driver (no device)", RunningProgram.UI(Function() CStr(f.ComboCamera.Items(0))))
        Assert.Equal(New Size(320, 250), RunningProgram.UI(Function() f.OwnedForms.OfType(Of frmCamera).Single().Size))
    End Sub

    <Fact>
    Public Sub ConnectOnStartupTakesPicturesWithoutAClick()
        ' A separate home keeps this process's registry and pictures apart from those of the
        ' fixture's program.
        Dim home As String = Path.Combine(RunningProgram.Root, "autostart")
        Dim folder As String = Path.Combine(home, "pictures")
        ' The path follows Mono's file registry, with one lower-case folder per key and its values
        ' in values.xml.
        Dim key As String = Path.Combine(home, "registry", "LocalMachine", "software", "zalnorel", "mivivio")
        Directory.CreateDirectory(key)
        Directory.CreateDirectory(Path.Combine(home, "Windows", "system32", "ras"))
        ' AutoStart 1 with local saving only and an interval of 0 should make the program take
        ' pictures as soon as it starts.
        File.WriteAllText(Path.Combine(key, "values.xml"), "<values>" &
            "<value name=""AutoStart"" type=""string"">1</value>" &
            "<value name=""SaveLocally"" type=""string"">1</value>" &
            "<value name=""SaveToFTP"" type=""string"">0</value>" &
            "<value name=""FTPInterval"" type=""string"">0</value>" &
            "<value name=""LocalDir"" type=""string"">" & folder & "</value></values>")
        Dim psi As New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiviVio.exe"))
        psi.UseShellExecute = False
        ' Only these two variables point the child process at the separate home.
        psi.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(home, "registry")
        psi.EnvironmentVariables("SystemRoot") = Path.Combine(home, "Windows")
        Using p As Process = Process.Start(psi)
            Try
                ' A .jpg in the folder within 60 seconds is the proof that pictures were taken
                ' without any click.
                RunningProgram.WaitFor(Function() Directory.Exists(folder) AndAlso Directory.GetFiles(folder, "*.jpg").Length > 0, 60)
            Finally
                ' The process is killed whether the wait succeeded or timed out.
                p.Kill()
            End Try
        End Using
    End Sub
End Class
