' Stand-in for Xceed.Ftp.FtpClient with the members that MiviVio calls. The FTP protocol is
' handed on to FluentFTP; this class keeps Xceed's model: Connect names the server, Login opens the
' session, and every server reply, state change and transfer step is raised as an event.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Fluent = FluentFTP

Public Class FtpClient
    Private client As Fluent.FtpClient
    Private host As String
    Private port As Integer
    Private mState As FtpClientState = FtpClientState.Idle
    Private mBusy As Boolean
    Private aborting As Boolean
    Private ReadOnly gate As New Object

    Public Event StateChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ReplyReceived(ByVal sender As Object, ByVal e As ReplyReceivedEventArgs)
    Public Event FileTransferStatus(ByVal sender As Object, ByVal e As FileTransferStatusEventArgs)
    Public Event Disconnected(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>Seconds that a connection or a reply may take.</summary>
    Public Property Timeout As Integer = 60
    Public Property RepresentationType As RepresentationType = RepresentationType.Binary
    Public Property PassiveTransfer As Boolean = True

    Public ReadOnly Property State As FtpClientState
        Get
            Return mState
        End Get
    End Property

    Public ReadOnly Property Busy As Boolean
        Get
            Return mBusy
        End Get
    End Property

    Public ReadOnly Property Connected As Boolean
        Get
            Return client IsNot Nothing AndAlso client.IsConnected
        End Get
    End Property

    Public Sub Connect(ByVal hostName As String, ByVal portNumber As Integer)
        host = hostName
        port = portNumber
    End Sub

    ''' <summary>Opens the session to the server named by Connect and logs in.</summary>
    Public Sub Login(ByVal userName As String, ByVal password As String)
        Run(FtpClientState.Logging, Sub()
                                        client = New Fluent.FtpClient(host, userName, password, port)
                                        client.Config.ConnectTimeout = Timeout * 1000
                                        client.Config.ReadTimeout = Timeout * 1000
                                        client.Config.DataConnectionConnectTimeout = Timeout * 1000
                                        client.Config.DataConnectionReadTimeout = Timeout * 1000
                                        client.LegacyLogger = AddressOf OnLog
                                        client.Connect()
                                    End Sub)
    End Sub

    Public Sub ChangeCurrentFolder(ByVal folder As String)
        Run(FtpClientState.Ready, Sub() client.SetWorkingDirectory(folder))
    End Sub

    ''' <summary>Sends a local file under the remote name; resumeTransfer appends to a partial remote file.</summary>
    Public Sub SendFile(ByVal localPath As String, ByVal remotePath As String, ByVal resumeTransfer As Boolean)
        Dim total As Long = New FileInfo(localPath).Length
        aborting = False
        Run(FtpClientState.Transfering,
            Sub()
                client.Config.DataConnectionType = If(PassiveTransfer, Fluent.FtpDataConnectionType.AutoPassive, Fluent.FtpDataConnectionType.PORT)
                client.Config.UploadDataType = If(RepresentationType = RepresentationType.Binary, Fluent.FtpDataType.Binary, Fluent.FtpDataType.ASCII)
                ' The file is opened by its raw name (Mono.Posix): under MONO_IOMAP a FileStream would read
                ' "c:\MiviVioPictures/pic.jpg" as "c:/MiviVioPictures/pic.jpg", not the file the program wrote.
                Using local As Stream = New Mono.Unix.UnixFileInfo(localPath).OpenRead()
                    client.UploadStream(local, remotePath, If(resumeTransfer, Fluent.FtpRemoteExists.Resume, Fluent.FtpRemoteExists.Overwrite), False,
                                        Sub(p As Fluent.FtpProgress)
                                            If aborting Then Throw New OperationCanceledException("Transfer aborted")
                                            RaiseEvent FileTransferStatus(Me, New FileTransferStatusEventArgs(total, p.TransferredBytes))
                                        End Sub)
                End Using
            End Sub)
    End Sub

    ''' <summary>Stops the transfer in progress at its next block.</summary>
    Public Sub Abort()
        aborting = True
    End Sub

    Public Sub Disconnect()
        Dim session As Fluent.FtpClient
        SyncLock gate
            session = client
            client = Nothing
        End SyncLock
        Try
            If session IsNot Nothing AndAlso session.IsConnected Then session.Disconnect()
        Catch ex As Exception
            Throw New FtpInternalException(ex.Message, ex)
        Finally
            mBusy = False
            SetState(FtpClientState.Idle)
            RaiseEvent Disconnected(Me, EventArgs.Empty)
        End Try
    End Sub

    ''' <summary>Runs one operation with the client busy in the given state; Ready after it, Idle when the session is lost.</summary>
    Private Sub Run(ByVal during As FtpClientState, ByVal work As Action)
        mBusy = True
        SetState(during)
        Try
            work()
        Catch ex As Exception
            ' A refused login leaves no session.
            If during = FtpClientState.Logging AndAlso client IsNot Nothing Then client.Dispose()
            Throw New FtpInternalException(ex.Message, ex)
        Finally
            ' An operation that ends while Disconnect runs on another thread leaves the client Idle:
            ' the state is taken under the lock that Disconnect takes, the event is raised outside it.
            Dim changed As Boolean
            SyncLock gate
                mBusy = False
                Dim value As FtpClientState = If(Connected, FtpClientState.Ready, FtpClientState.Idle)
                changed = mState <> value
                mState = value
            End SyncLock
            If changed Then RaiseEvent StateChanged(Me, EventArgs.Empty)
        End Try
    End Sub

    Private Sub SetState(ByVal value As FtpClientState)
        If mState <> value Then
            mState = value
            RaiseEvent StateChanged(Me, EventArgs.Empty)
        End If
    End Sub

    ' FluentFTP logs each server reply as "Response: 250 text [3ms]".
    Private Sub OnLog(ByVal level As Fluent.FtpTraceLevel, ByVal line As String)
        Dim m As Match = Regex.Match(line, "^Response:\s+(\d{3}) (.*?)(?: \[\d+ms\])?$")
        If m.Success Then
            RaiseEvent ReplyReceived(Me, New ReplyReceivedEventArgs(New FtpReply(CInt(m.Groups(1).Value), m.Groups(2).Value)))
        End If
    End Sub
End Class
