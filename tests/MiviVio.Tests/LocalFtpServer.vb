Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Debian's pyftpdlib on 127.0.0.1 and a free port, serving a writable folder to one user, or to
''' anonymous logins when no user is given; stopped on Dispose.
''' </summary>
Public Class LocalFtpServer
    Implements IDisposable
    Public ReadOnly Port As Integer
    Public ReadOnly Folder As String
    Private ReadOnly server As Process

    Public Sub New(ByVal name As String, Optional ByVal user As String = Nothing, Optional ByVal password As String = Nothing)
        Folder = Path.Combine(RunningProgram.Root, name)
        Directory.CreateDirectory(Folder)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim args As String = "-m pyftpdlib -i 127.0.0.1 -p " & Port & " -d " & Folder & " -w"
        If user IsNot Nothing Then args &= " -u " & user & " -P " & password
        Dim psi As New ProcessStartInfo("/usr/bin/python3", args)
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        server = Process.Start(psi)
        server.BeginErrorReadLine()
        RunningProgram.WaitFor(Function() Answers(), 30)
    End Sub

    Private Function Answers() As Boolean
        Try
            Using c As New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ''' <summary>The JPEG files in a folder once they open as whole pictures.</summary>
    Public Shared Function PicturesIn(ByVal folder As String) As String()
        Dim done As New List(Of String)
        For Each p As String In Directory.GetFiles(folder, "*.jpg")
            Try
                Using img As Image = Image.FromFile(p)
                    If img.Width = 320 Then done.Add(p)
                End Using
            Catch ex As Exception
            End Try
        Next
        Return done.ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not server.HasExited Then server.Kill()
        server.Dispose()
    End Sub
End Class
