' Keeps a dial-up (RAS) link in step with whether an FTP server answers pings. A Windows Forms
' timer fires every 5 seconds and starts a worker thread running SubthreadStayConnected, but only
' when no earlier worker is still alive. While RAS reports a connection and a gateway is known,
' the worker routes the server's address through that gateway and pings it; a reply leads to
' ToggleConnection, which hangs up. Otherwise the worker pings directly, and a failed ping leads
' to ToggleConnection, which raises BeginDial so handlers can dial. ToggleConnection does nothing
' until StartThread runs, and the ToggleInUse flag keeps it from running twice at once. Events are
' raised on the worker thread.
Imports System.Threading

Public Class clsStayConnected

    Private bConnected As Boolean
    Dim RRAS As New clsDialup
    Private WithEvents timerLoop As New System.Windows.Forms.Timer
    Private OldPingReply As Boolean
    Private ToggleInUse As Boolean

    Private hwnd As IntPtr

    Private bStarted As Boolean

    Public MyHandle As IntPtr

    Public FTPCanSend As Boolean

    Friend threadStayConnected As Thread

    Private RRASState As enuRRASState

    Public Event RASStateChanged(ByVal State As enuRRASState)
    Public Enum enuRRASState
        NotConnected
        Connected
        Connecting
        Disconnecting
    End Enum
    Public Event HostIsReacheableChanged(ByVal State As Boolean)
    Public Event BeginDial()

    Private Sub SubthreadStayConnected()
        Static count As Integer = 0
        Dim MyRoute As clsRoutePrint.Route
        Dim bIsConnected As Boolean
        Dim oRoutePrint As New clsRoutePrint()
        ' Snapshot taken at the start of the pass, so RASStateChanged at the end is raised only
        ' when publicRasConnected changed during this pass.
        bIsConnected = publicRasConnected
        Try
            If RRAS.RasConnected And Not modVariables.MyRoute.IPGateway Is Nothing Then
                count += 1
                If count = 1 Then
                    count = 0
                    ' Builds a metric 1 host route to the resolved server address through the
                    ' saved gateway and interface, so the ping below leaves through that path.
                    MyRoute.IPDestination = modVariables.IPResolved
                    MyRoute.IPGateway = modVariables.MyRoute.IPGateway
                    MyRoute.IPInterface = modVariables.MyRoute.IPInterface
                    MyRoute.Metric = 1
                    MyRoute.IPNetwork = Nothing


                    ' The ping runs only when AddRoute reports success; otherwise this pass makes
                    ' no state change.
                    If oRoutePrint.AddRoute(MyRoute) Then
                        Try
                            Dim mypingVPN As New System.Net.NetworkInformation.Ping
                            Dim mypingReplyVPN As System.Net.NetworkInformation.PingReply
                            mypingReplyVPN = mypingVPN.Send(modVariables.FTPServerAddress, 2000)
                            If mypingReplyVPN.Status = Net.NetworkInformation.IPStatus.Success Then
                                ' With the link up, a successful ping through the gateway calls
                                ' ToggleConnection, which hangs up because RasConnected is True.
                                ToggleConnection()

                            End If
                        Finally
                            ' The host route is removed also when Send throws; the outer Catch
                            ' then takes the exception.
                            oRoutePrint.DeleteRoute(MyRoute)
                        End Try
                    End If


                End If

            Else
                ' Reached when RAS is down or no gateway is stored; OldPingReply turns each result
                ' into an edge, e.g. Success after a failure raises HostIsReacheableChanged(True)
                ' once, and repeated successes raise nothing.
                Dim myping As New System.Net.NetworkInformation.Ping
                Dim mypingReply As System.Net.NetworkInformation.PingReply
                mypingReply = Nothing
                Try
                    mypingReply = myping.Send(modVariables.FTPServerAddress, 2000)
                Catch ex As Exception
                    ' A thrown Send counts as unreachable, and Exit Sub skips the RAS state check
                    ' at the end of this pass.
                    If OldPingReply Then
                        RaiseEvent HostIsReacheableChanged(False)
                    End If
                    OldPingReply = False
                    ToggleConnection()
                    Exit Sub
                End Try
                If mypingReply.Status = Net.NetworkInformation.IPStatus.Success Then
                    If OldPingReply = False Then
                        RaiseEvent HostIsReacheableChanged(True)
                    End If
                Else
                    If OldPingReply = True Then
                        RaiseEvent HostIsReacheableChanged(False)
                    End If
                    ' A reply other than Success (a timeout) asks to dial, as a failed Send does.
                    ToggleConnection()
                End If

                ' Saved for the next pass's edge detection.
                OldPingReply = (mypingReply.Status = Net.NetworkInformation.IPStatus.Success)

            End If
            If bIsConnected <> publicRasConnected Then
                If publicRasConnected = True Then
                    RaiseEvent RASStateChanged(enuRRASState.Connected)
                End If
                If publicRasConnected = False Then
                    RaiseEvent RASStateChanged(enuRRASState.NotConnected)
                End If
            End If
        Catch ex As Exception
            ' Any error ends this worker after logging; the next timer tick starts a fresh one.
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try

    End Sub

    Private Sub ToggleConnection()

        Dim EntryName() As ModRasEntry.RASENTRYNAME
        Dim i As Integer
        Dim p As Process

        ' The GoTo leaves ToggleInUse untouched, because this call never set it.
        If ToggleInUse = True Or bStarted = False Then GoTo ExitToggle
        ToggleInUse = True

        Try
            ' Any exception in either branch is swallowed by the outer Catch, and ToggleInUse is
            ' still cleared afterwards.
            If RRAS.RasConnected Then

                RaiseEvent RASStateChanged(enuRRASState.Disconnecting)
                EntryName = ModRasEntry.GetRasEntries()
                For i = 0 To UBound(EntryName)
                    Dim oInfo As ProcessStartInfo
                    Try
                        oInfo = New ProcessStartInfo()
                        oInfo.FileName = Environment.SystemDirectory & "\rasphone.exe"
                        ' rasphone -h hangs up the named entry. WaitForExit handles the entries
                        ' one at a time, and the empty Catch lets a failure on one entry still
                        ' leave the rest to be tried.
                        oInfo.Arguments = "-h " & ControlChars.Quote & EntryName(i).EntryName & ControlChars.Quote
                        oInfo.WorkingDirectory = ""
                        oInfo.WindowStyle = ProcessWindowStyle.Hidden
                        p = Process.Start(oInfo)
                        p.WaitForExit()
                        p.Dispose()
                        RaiseEvent RASStateChanged(enuRRASState.NotConnected)
                        RRASState = enuRRASState.NotConnected
                    Catch ex As Exception
                    End Try
                Next
            Else
                ' Connecting is announced and BeginDial raised only when no dial or hang-up is
                ' marked as in progress. No dial happens when FTPDialup is "Not Set".
                If RRASState <> enuRRASState.Connecting And RRASState <> enuRRASState.Disconnecting Then
                    RaiseEvent RASStateChanged(enuRRASState.Connecting)
                    RRASState = enuRRASState.Connecting
                    If FTPDialup <> "Not Set" Then
                        RaiseEvent BeginDial()
                    End If
                End If

                ' Re-reads the RAS state at once and reports it, so RRASState ends as Connected or
                ' NotConnected.
                If RRAS.RasConnected Then
                    RaiseEvent RASStateChanged(enuRRASState.Connected)
                    RRASState = enuRRASState.Connected
                Else
                    RaiseEvent RASStateChanged(enuRRASState.NotConnected)
                    RRASState = enuRRASState.NotConnected
                End If
            End If
        Catch ex As Exception

        End Try

        ToggleInUse = False
ExitToggle:

    End Sub

    ''' <summary>
    ''' Runs on the thread that owns the timer and does not start a worker while ToggleConnection is
    ''' busy.
    ''' </summary>
    Private Sub timerLoop_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerLoop.Tick
        If ToggleInUse = True Then Exit Sub

        ' A newly created thread is not alive, so both branches start a named worker whenever none
        ' is running.
        If threadStayConnected Is Nothing Then
            threadStayConnected = New Threading.Thread(AddressOf SubthreadStayConnected)
            Try
                If threadStayConnected.IsAlive = False Then
                    threadStayConnected = New Thread(AddressOf SubthreadStayConnected)
                    threadStayConnected.Name = "ChkLan"
                    threadStayConnected.Start()
                End If
            Catch ex As Exception
            End Try

        Else

            Try
                If threadStayConnected.IsAlive = False Then
                    threadStayConnected = New Thread(AddressOf SubthreadStayConnected)
                    threadStayConnected.Name = "ChkLan"
                    threadStayConnected.Start()
                End If
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Only ToggleConnection reads bStarted; the timer and the pings keep running after StopThread.
    ''' </summary>
    Public Sub StopThread()
        bStarted = False
    End Sub
    Public Sub StartThread()
        bStarted = True
    End Sub

    ''' <summary>
    ''' Checks begin at construction with a 5000 ms interval; Tick is delivered through the creating
    ''' thread's message loop.
    ''' </summary>
    Public Sub New()
        timerLoop.Interval = 5000
        timerLoop.Start()
    End Sub
End Class
