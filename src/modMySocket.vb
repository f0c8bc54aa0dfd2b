' Declares a shared AppTransfertIsReady flag, an external send function and a private delegate for
' FTP transfer status.
Imports System.Net.Sockets
Imports System
Imports Xceed.Ftp
Module modMySocket

  Public AppTransfertIsReady As Boolean
  Public Declare Function send Lib "ws_32.dll" (ByVal hwnd As IntPtr, ByVal lpBuffer As Byte(), ByVal dwBufferLength As Integer, ByVal dwBytesSent As Integer) As Integer

#Region "FTP Event Handling"

  Private Delegate Sub ProgressBarDelegate(ByVal e As FileTransferStatusEventArgs)


#End Region

End Module
