Imports System.Threading
Imports Microsoft.Win32

<Assembly: TestCollectionOrderer("MiviVio.Tests.CollectionsByName", "MiviVio.Tests")>

''' <summary>
''' Starts MiviVio.exe in an application domain of the test process, through its own entry point
''' as its start does, for a new user whose Windows folder, registry and phone book lie in a
''' temporary folder; a test runs its body inside that domain. Each test collection gets its own
''' start, and quits it at its end.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable
    Private Shared starts As Integer
    Private domain As AppDomain
    Private entry As Thread

    Shared Sub New()
        Directory.CreateDirectory(Path.Combine(RunningProgram.SystemRoot, "system32", "ras"))
        File.WriteAllText(Path.Combine(RunningProgram.SystemRoot, "system32", "ras", "rasphone.pbk"), "[My ISP]" & vbCrLf & "PhoneNumber=5550100" & vbCrLf)
        Directory.CreateDirectory(Path.Combine(RunningProgram.Root, "registry", "LocalMachine", "software"))
        Directory.CreateDirectory(Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".mono", "registry", "CurrentUser", "software", "microsoft", "windows", "currentversion", "run"))
        Environment.SetEnvironmentVariable("SystemRoot", RunningProgram.SystemRoot)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(RunningProgram.Root, "registry"))
        Environment.SetEnvironmentVariable("COMSPEC", Path.Combine(RunningProgram.Stubs, "windows", "cmd.sh"))
    End Sub

    Public Sub New()
        Start()
    End Sub

    Public Sub Start()
        starts += 1
        domain = AppDomain.CreateDomain("MiviVio " & starts, Nothing, AppDomain.CurrentDomain.SetupInformation)
        entry = New Thread(Sub()
                               Try
                                   domain.ExecuteAssembly(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiviVio.exe"))
                               Catch ex As AppDomainUnloadedException
                               End Try
                           End Sub)
        entry.SetApartmentState(ApartmentState.STA)
        entry.IsBackground = True
        entry.Start()
        Run(AddressOf RunningProgram.WaitStarted)
    End Sub

    ''' <summary>Runs body inside the program's domain; arg reaches it as RunningProgram.Arg.</summary>
    Public Sub Run(ByVal body As Action, Optional ByVal arg As Object = Nothing)
        domain.SetData("body", body)
        domain.SetData("arg", arg)
        domain.SetData("error", Nothing)
        domain.DoCallBack(AddressOf RunningProgram.RunBody)
        Dim fault As String = CStr(domain.GetData("error"))
        If fault IsNot Nothing Then Throw New Xunit.Sdk.XunitException(fault)
    End Sub

    ''' <summary>File > Quit; returns when the program's entry point has returned.</summary>
    Public Sub Quit()
        Run(AddressOf RunningProgram.Quit)
        entry.Join(30000)
        AppDomain.Unload(domain)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If entry.IsAlive Then Quit()
    End Sub
End Class

''' <summary>What a test body uses inside the program's domain.</summary>
Public Class RunningProgram
    Public Shared ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "mivivio-tests-" & Process.GetCurrentProcess().Id)
    Public Shared ReadOnly SystemRoot As String = Path.Combine(Root, "Windows")
    Public Shared ReadOnly Pictures As String = Path.Combine(Root, "Pictures")
    Public Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs"))

    Public Shared Sub RunBody()
        Try
            CType(AppDomain.CurrentDomain.GetData("body"), Action)()
        Catch ex As Exception
            AppDomain.CurrentDomain.SetData("error", ex.ToString())
        End Try
    End Sub

    Public Shared ReadOnly Property Arg As Object
        Get
            Return AppDomain.CurrentDomain.GetData("arg")
        End Get
    End Property

    ''' <summary>The main window of the program.</summary>
    Public Shared Main As frmMain

    Public Shared Sub WaitStarted()
        WaitFor(Function() Application.OpenForms.OfType(Of frmMain).Any(Function(m) m.IsHandleCreated AndAlso m.Visible), 60)
        Main = Application.OpenForms.OfType(Of frmMain).Single()
        WaitFor(Function() UI(Function() Main.lstConnectionInfo.Items.Count > 0), 30)
    End Sub

    Public Shared Sub Quit()
        Dim f As frmMain = Main
        f.BeginInvoke(New Action(Sub() f.mnuQuit.PerformClick()))
        WaitFor(Function() f.IsDisposed, 30)
    End Sub

    Public Shared Sub UI(ByVal work As Action)
        Main.Invoke(work)
    End Sub

    Public Shared Function UI(Of T)(ByVal work As Func(Of T)) As T
        Return CType(Main.Invoke(work), T)
    End Function

    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer)
        ' A control that is still being filled may throw when read: that counts as not yet.
        Dim limit As Date = Now.AddSeconds(seconds)
        Do
            Try
                If condition() Then Return
            Catch ex As Exception When Now <= limit
            End Try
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

    ''' <summary>Opens a dialog of the main window through its menu item and returns it.</summary>
    Public Shared Function OpenDialog(Of T As Form)(ByVal item As ToolStripMenuItem) As T
        Main.BeginInvoke(New Action(Sub() item.PerformClick()))
        WaitFor(Function() Application.OpenForms.OfType(Of T).Any(Function(d) d.Visible), 30)
        Return Application.OpenForms.OfType(Of T).First()
    End Function

    ''' <summary>Opens Options > General Options..., lets the test fill it in, then presses OK or Cancel.</summary>
    Public Shared Sub Options(ByVal fill As Action(Of frmOptions), Optional ByVal ok As Boolean = True)
        Dim dlg As frmOptions = OpenDialog(Of frmOptions)(Main.mnuFTP)
        ' Mono shows the dialog before its Load has filled the dial-up list ("Not Set" at least).
        WaitFor(Function() dlg.cboDialup.Items.Count > 0, 30)
        dlg.Invoke(Sub()
                       Try
                           fill(dlg)
                       Finally
                           If ok Then dlg.cmdOK.PerformClick() Else dlg.cmdCancel.PerformClick()
                       End Try
                   End Sub)
        WaitFor(Function() Not Application.OpenForms.OfType(Of frmOptions).Any(), 30)
    End Sub
End Class

''' <summary>Runs the test collections in the order of their names.</summary>
Public Class CollectionsByName
    Implements ITestCollectionOrderer
    Public Function OrderTestCollections(ByVal collections As IEnumerable(Of Xunit.Abstractions.ITestCollection)) As IEnumerable(Of Xunit.Abstractions.ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return collections.OrderBy(Function(c) c.DisplayName)
    End Function
End Class

<CollectionDefinition("1 Start")>
Public Class StartCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class

<CollectionDefinition("2 Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class

<CollectionDefinition("3 Quit")>
Public Class QuitCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
