Imports Microsoft.Win32
Imports Xceed.Ftp
''' <summary>
''' Settings mirrored from the registry key created in frmMain_Load, plus run-state flags shared
''' across forms.
''' </summary>
Module modVariables

  Public MyRoute As clsRoutePrint.RouteInfo
  Public publicRasConnected As Boolean
  Public UserQuit As Boolean 'make it so that we can differentiate the intend of the user when clicking stop button
  Public NoCamera As Boolean
  'form variables
  Public frmCameraLeft As Integer
  Public frmCameraTop As Integer


  'Variables corresponding to their registry key
    Public SaveToFTP As Boolean
    Public FTPServerAddress As String
    Public FTPServerPort As String
    Public FTPDialup As String
    Public FTPUsername As String
    Public FTPPassword As String
    Public FTPFolder As String
    Public FTPInterval As Integer
    Public LocalDir As String
    Public FTPPassiveMode As Boolean
    Public SaveLocally As Boolean



  'Variables indicating end of transfer
    Public AppTransfertIsStarted As Boolean

  Public OpacityCamera As Double

    ''' <summary>
    ''' The key must already exist, as created in frmMain_Load; otherwise RegKey is Nothing.
    ''' </summary>
    Public Sub LoadFTPSetup()
        Dim RegKey As RegistryKey
        Dim s As String

        RegKey = Registry.LocalMachine.OpenSubKey("Software\ZalnoRel\MiviVio", True)

        s = RegKey.GetValue("SaveToFTP")
        SaveToFTP = (s <> "0")

        FTPServerAddress = RegKey.GetValue("FTPServer")
        FTPServerPort = RegKey.GetValue("FTPPort")
        FTPDialup = RegKey.GetValue("Dialup")


        FTPUsername = RegKey.GetValue("FTPUsername")
        FTPPassword = RegKey.GetValue("FTPPassword")
        ' Backslashes become slashes and a leading "/" is ensured: "pics\cam" becomes "/pics/cam",
        ' and "" becomes "/".
        FTPFolder = AddLeadingBackSlashN(RegKey.GetValue("FTPDir").Replace("\", "/"))

        ' Val returns 0 for non-numeric text, and 0 becomes a 1 ms timer interval in
        ' TimerSend_Tick.
        FTPInterval = CInt(Val(RegKey.GetValue("FTPInterval")))

        LocalDir = RegKey.GetValue("LocalDir")

        FTPPassiveMode = (Val(RegKey.GetValue("FTPPassiveMode")) <> 0)
        SaveLocally = (Val(RegKey.GetValue("SaveLocally")) <> 0)

        RegKey.Close()

    End Sub


#Region "Delegates"

  Public Delegate Sub UpdateProgressDelegate(ByVal Message As String)

#End Region


    Public Function AddLeadingBackSlashN(ByVal s As String) As String

        If s = "" OrElse s.Chars(0) <> "/" Then
            Return "/" & s
        Else
            Return (s)
        End If
    End Function

    'This function recursively add leading zeros of n total length
    Public Function AddLeadingZero(ByRef s As String, ByVal len As Integer) As String
        If s.Length >= len Then
            Return s
        Else
            s = "0" & s
            Return AddLeadingZero(s, len)
        End If

    End Function

    Public Sub DeleteFiles(ByVal folder As String, ByVal ext As String)
        Dim s As String
        ' Dir() with no arguments continues the enumeration started by the pattern call. Any other
        ' Dir call made in between restarts that shared state.
        s = Dir(folder & "\" & "*." & ext)
        Do While s <> ""
            Kill(folder & "\" & s)
            s = Dir()
        Loop


    End Sub

End Module
