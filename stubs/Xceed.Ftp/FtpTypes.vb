' Stand-in for the small types of Xceed.Ftp that MiviVio uses: client states, representation
' types, the event arguments of FtpClient and its exception.
Public Enum FtpClientState
    Idle
    Ready
    Logging
    Transfering
End Enum

Public Enum RepresentationType
    Binary
End Enum

Public Class FtpReply
    Public ReadOnly ReplyCode As Integer
    Public ReadOnly Message As String

    Public Sub New(ByVal code As Integer, ByVal text As String)
        ReplyCode = code
        Message = text
    End Sub
End Class

Public Class ReplyReceivedEventArgs
    Inherits EventArgs
    Public ReadOnly Reply As FtpReply

    Public Sub New(ByVal r As FtpReply)
        Reply = r
    End Sub
End Class

Public Class FileTransferStatusEventArgs
    Inherits EventArgs
    Public ReadOnly BytesTotal As Long
    Public ReadOnly BytesTransferred As Long

    Public Sub New(ByVal total As Long, ByVal transferred As Long)
        BytesTotal = total
        BytesTransferred = transferred
    End Sub
End Class

Public Class FtpInternalException
    Inherits Exception

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
