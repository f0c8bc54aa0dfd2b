''' <summary>
''' Wraps WinInet calls that report whether the machine is online and that open a dial-up
''' connection. RasConnected reads the connection-state flags and decides from them whether a modem
''' link is in use. Dial starts an unattended dial of a named connection and keeps the returned
''' handle in mlConnection. bDialing, exposed through IsDialing, is set True before the InternetDial
''' call and back to False after it returns, so other code can poll it while a dial is under way.
''' </summary>
Public Class clsDialup
    ' The following APIs are used to check
    ' or initiate a dialup connection.

    ' API to check the internet connection state
    Private Declare Function InternetGetConnectedState Lib _
        "wininet.dll" (ByRef lpdwFLags As Integer, _
            ByVal dwReserved As Integer) As Boolean
    ' API to connect to a RAS connection
    Private Declare Function InternetDial Lib "Wininet.dll" ( _
                ByVal hwndParent As IntPtr, _
                ByVal lpszConnectoid As String, _
                ByVal dwFlags As Integer, _
                ByRef lpdwConnection As Integer, _
                ByVal dwReserved As Integer) As Integer
    ' API to hangup the RAS connection once we're done
    Private Declare Function InternetHangUp Lib "Wininet.dll" ( _
                ByVal lpdwConnection As Integer, _
                ByVal dwReserved As Integer) As Integer
    Private Declare Function InternetAutodialHangup Lib "Wininet.dll" ( _
                ByVal dwReserved As Integer) As Integer
    Private bDialing As Boolean
    Private Const ERROR_SUCCESS As Integer = 0
    Private Const ERROR_INVALID_PARAMETER As Integer = 135

    Private Enum DialUpOptions
        INTERNET_DIAL_UNATTENDED = &H8000
        INTERNET_DIAL_SHOW_OFFLINE = &H4000
        INTERNET_DIAL_FORCE_PROMPT = &H2000
    End Enum
    ''' <summary>
    ''' Bit masks tested against the flags that InternetGetConnectedState writes back; several bits
    ''' can be set at once.
    ''' </summary>
    Private Enum Flags
        INTERNET_CONNECTION_MODEM = &H1
        INTERNET_CONNECTION_LAN = &H2
        INTERNET_CONNECTION_PROXY = &H4
        INTERNET_RAS_INSTALLED = &H10
    End Enum

    Private mlConnection As Integer 'A handle to the dialup connection created by InternetDial.
    Public Property IsDialing() As Boolean
        Get
            Return bDialing
        End Get
        Set(ByVal value As Boolean)
            bDialing = value
        End Set
    End Property

    Public Function RasConnected() As Boolean
        ' Return True if we are ALREADY connected

        Dim dwFlags As Long

        If InternetGetConnectedState(dwFlags, 0) Then
            ' LAN is tested first, so flags &H3 (LAN plus modem) give False, while &H5 (modem plus
            ' proxy) reach the modem test and give True; publicRasConnected is kept in step with
            ' each result, and a connected state with none of these bits set ends without a Return
            ' and yields False.
            If (dwFlags And Flags.INTERNET_CONNECTION_LAN) Then
                publicRasConnected = False
                Return False
            ElseIf (dwFlags And Flags.INTERNET_CONNECTION_MODEM) Then
                publicRasConnected = True
                Return True
            ElseIf (dwFlags And Flags.INTERNET_CONNECTION_PROXY) Then
                publicRasConnected = False
                Return False
            End If
        Else
            Return False

        End If
    End Function

    ''' <summary>
    ''' Returns True only when InternetDial reports ERROR_SUCCESS; any other code, or an exception,
    ''' which is caught and ignored, yields the default False.
    ''' </summary>
    Public Function Dial(ByVal hwnd As IntPtr, ByVal ConnString As String) As Boolean

        'updated 02 sep 08

        Try

            Dim lReturn As Integer
            bDialing = True
            lReturn = InternetDial(hwnd, ConnString, DialUpOptions.INTERNET_DIAL_UNATTENDED, mlConnection, 0)
            bDialing = False
            If lReturn = ERROR_SUCCESS Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception

        End Try

    End Function

End Class
