Imports Microsoft.Win32

<Collection("Program")>
Public Class StartTests
    <Fact>
    Public Sub StartOpensTheWindowsWritesTheDefaultsAndTheTrialDay()
        Dim f As frmMain = RunningProgram.Main
        Assert.Equal(" MiviVio 2.0 Trial version", RunningProgram.UI(Function() f.Text))
        ' In the test process the runner is the entry program, whose product name Application.ProductName
        ' gives; started on its own, MiviVio.exe names itself.
        Assert.Equal("Welcome to " & Application.ProductName, RunningProgram.FirstStatus)
        Assert.Equal("MiviVio", FileVersionInfo.GetVersionInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiviVio.exe")).ProductName)
        Assert.Equal("MyFtpServer.com", RunningProgram.FirstSettings("FTPServer"))
        Assert.Equal("1", RunningProgram.FirstSettings("SaveLocally"))
        Assert.Equal("0", RunningProgram.FirstSettings("SaveToFTP"))
        Assert.Equal("c:\MiviVioPictures", RunningProgram.FirstSettings("LocalDir"))
        Assert.Equal("Not Set", RunningProgram.FirstSettings("Dialup"))
        Dim day As Long = DateDiff(DateInterval.Day, #1/1/1980#, Now.Date)
        Assert.Equal(day.ToString(), File.ReadAllText(Path.Combine(RunningProgram.SystemRoot, "system32", "regme.ini")).Trim())
        Assert.Contains("LAN Default Gateway found: ", RunningProgram.FirstLog)
        Assert.Equal("Stand-in capture driver (no device)", RunningProgram.UI(Function() CStr(f.ComboCamera.Items(0))))
        Assert.Equal(New Size(320, 250), RunningProgram.UI(Function() frmCameraOf(f).Size))
    End Sub

    Private Shared Function frmCameraOf(ByVal f As frmMain) As Form
        Return f.OwnedForms.OfType(Of frmCamera).Single()
    End Function
End Class
