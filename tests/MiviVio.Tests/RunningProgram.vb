Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Starts MiviVio in the test process as its own start does (My.Application.Run on a UI thread),
''' for a new user whose Windows folder, registry and phone book lie in a temporary folder, and
''' runs test code on that UI thread.
''' </summary>
Public Class RunningProgram
    Implements IDisposable
    Public Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "mivivio-tests-" & Process.GetCurrentProcess().Id)
    Public Shared ReadOnly SystemRoot As String = Path.Combine(Root, "Windows")
    Public Shared ReadOnly Pictures As String = Path.Combine(Root, "Pictures")
    Public Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs"))
    Private Shared started As frmMain
    ''' <summary>What the first start showed and wrote: status label, communications log, settings.</summary>
    Public Shared FirstStatus, FirstLog As String
    Public Shared FirstSettings As Dictionary(Of String, Object)

    Shared Sub New()
        Directory.CreateDirectory(Path.Combine(SystemRoot, "system32", "ras"))
        File.WriteAllText(Path.Combine(SystemRoot, "system32", "ras", "rasphone.pbk"), "[My ISP]" & vbCrLf & "PhoneNumber=5550100" & vbCrLf)
        Directory.CreateDirectory(Path.Combine(Root, "registry", "LocalMachine", "software"))
        Directory.CreateDirectory(Path.Combine(Root, "home", ".mono", "registry", "CurrentUser", "software", "microsoft", "windows", "currentversion", "run"))
        Environment.SetEnvironmentVariable("SystemRoot", SystemRoot)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Root, "registry"))
        Environment.SetEnvironmentVariable("HOME", Path.Combine(Root, "home"))
        Environment.SetEnvironmentVariable("COMSPEC", Path.Combine(Stubs, "windows", "cmd.sh"))
    End Sub

    ''' <summary>The main window of the running program, started on first use.</summary>
    Public Shared ReadOnly Property Main As frmMain
        Get
            If started Is Nothing Then
                started = Start()
                FirstStatus = UI(started, Function() started.lblStatus.Text)
                FirstLog = CommunicationsLog()
                Using k As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\MiviVio")
                    FirstSettings = k.GetValueNames().ToDictionary(Function(n) n, Function(n) k.GetValue(n))
                End Using
            ElseIf started.IsDisposed Then
                started = Start()
            End If
            Return started
        End Get
    End Property

    Public Shared Function Start() As frmMain
        Dim uiThread As New Thread(Sub() MiviVio.My.MyProject.Application.Run(New String() {}))
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        WaitFor(Function() Application.OpenForms.OfType(Of frmMain).Any(Function(m) m.IsHandleCreated AndAlso m.Visible), 60)
        Dim f As frmMain = Application.OpenForms.OfType(Of frmMain).Last()
        WaitFor(Function() UI(f, Function() f.lstConnectionInfo.Items.Count > 0), 30)
        Return f
    End Function

    ''' <summary>Quits the program at the end of the tests, so that its windows close on their own thread.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If started IsNot Nothing AndAlso Not started.IsDisposed Then Quit()
    End Sub

    ''' <summary>File > Quit, then waits for the program's windows to close.</summary>
    Public Shared Sub Quit()
        Dim f As frmMain = Main
        f.BeginInvoke(New Action(Sub() f.mnuQuit.PerformClick()))
        WaitFor(Function() f.IsDisposed, 30)
    End Sub

    Public Shared Function UI(Of T)(ByVal f As Control, ByVal work As Func(Of T)) As T
        Return CType(f.Invoke(work), T)
    End Function

    Public Shared Sub UI(ByVal work As Action)
        Main.Invoke(work)
    End Sub

    Public Shared Function UI(Of T)(ByVal work As Func(Of T)) As T
        Return UI(Main, work)
    End Function

    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer)
        Dim limit As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > limit Then Throw New TimeoutException("condition not met in " & seconds & " s")
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>The communications log of the main window.</summary>
    Public Shared Function CommunicationsLog() As String
        Return UI(Function() String.Join(vbLf, Main.lstConnectionInfo.Items.Cast(Of String)))
    End Function

    Public Shared Function Setting(ByVal name As String) As Object
        Using k As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\MiviVio")
            Return k.GetValue(name)
        End Using
    End Function

    ''' <summary>Opens Options > General Options..., lets the test fill it in, then presses OK.</summary>
    Public Shared Sub Options(ByVal fill As Action(Of frmOptions), Optional ByVal ok As Boolean = True)
        Main.BeginInvoke(New Action(Sub() Main.mnuFTP.PerformClick()))
        WaitFor(Function() Application.OpenForms.OfType(Of frmOptions).Any(Function(d) d.Visible), 30)
        Dim dlg As frmOptions = Application.OpenForms.OfType(Of frmOptions).First()
        dlg.Invoke(Sub()
                       fill(dlg)
                       If ok Then dlg.cmdOK.PerformClick() Else dlg.cmdCancel.PerformClick()
                   End Sub)
        WaitFor(Function() Not Application.OpenForms.OfType(Of frmOptions).Any(), 30)
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of RunningProgram)
End Class
