' Holds the program-wide settings and run state shared by the forms and worker threads, plus small
' string and file helpers. LoadFTPSetup reads the settings key that frmMain's Load fills with
' defaults and converts each value to the type the transfer code uses. It also resolves the server
' name and checks the saved dialup entry against the RAS entries. It must run after those defaults
' exist; if the key cannot be read, the error is shown in frmMain's list instead.
Imports Microsoft.Win32
Imports Xceed.Ftp
Module modVariables
    Public Const Trial As Boolean = True
    Public SaveToFTP As Boolean
    Public FTPServerAddress As String
    Public FTPUsername As String
    Public FTPPassword As String
    Public FTPServerPort As String
    Public FTPFolder As String
    ''' <summary>
    ''' Stored in milliseconds, computed by LoadFTPSetup from a setting given in seconds.
    ''' </summary>
    Public FTPInterval As Integer
    Public FTPPassiveMode As Boolean
    Public SaveLocally As Boolean
    Public FTPAutoStart As Boolean
    Public FTPAnonymous As Boolean
    Public FTPDialup As String
    Public NoCamera As Boolean = False
    Public UserQuit As Boolean = False
    Public LocalDir As String
    Public IPResolved As String
    Public MyRoute As clsRoutePrint.Route
    Public OpacityCamera As Double
    Public publicRasConnected As Boolean
    Public AppTransfertIsStarted As Boolean

    ''' <summary>
    ''' Camera form position, read by LoadFTPSetup and written back to the registry when frmMain
    ''' closes.
    ''' </summary>
    Public frmCameraLeft As Long
    Public frmCameraTop As Long
    Public Sub LoadFTPSetup()
        Try
            Dim regSubKey As RegistryKey
            regSubKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\MiviVio", True)
            Dim s As String

            s = regSubKey.GetValue("SaveToFTP")
            SaveToFTP = (s <> "0")
            FTPServerAddress = CType(regSubKey.GetValue("FTPServer"), String)

            ' A stored 1 selects anonymous login with fixed credentials; any other value uses the
            ' stored username and the decrypted password.
            FTPAnonymous = (regSubKey.GetValue("Anonymous") = 1)
            If FTPAnonymous Then
                FTPUsername = "anonymous"
                FTPPassword = "guest"
            Else
                FTPUsername = CType(regSubKey.GetValue("FTPUsername"), String)
                FTPPassword = Decrypt(CType(regSubKey.GetValue("FTPPassword"), String))
            End If
            FTPServerPort = CType(regSubKey.GetValue("FTPPort"), String)
            Try
                ' The loop leaves IPResolved holding the last address in the list. A failed lookup
                ' is logged and keeps the previous value.
                Dim hostinfo As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(FTPServerAddress)
                Dim Ep As System.Net.IPAddress
                Dim arrIP As System.Net.IPAddress() = hostinfo.AddressList()
                For Each Ep In arrIP
                    IPResolved = Ep.ToString()
                Next
            Catch err As Exception
                AppendToErrorLog(err.Message & Environment.NewLine & err.StackTrace)
            End Try
            ' Backslashes become slashes and a leading slash is added; for example, pics\cam
            ' becomes /pics/cam and an empty value becomes /.
            FTPFolder = AddLeadingSlash(CType(regSubKey.GetValue("FTPDir"), String).Replace("\", "/"))
            ' Seconds become milliseconds plus 10; for example, 5 gives 5010 and 0 gives 10.
            FTPInterval = CInt(Val(regSubKey.GetValue("FTPInterval")) * 1000 + 10)
            FTPPassiveMode = CBool(regSubKey.GetValue("FTPPassiveMode"))
            SaveLocally = CBool(regSubKey.GetValue("SaveLocally"))
            FTPAutoStart = (regSubKey.GetValue("AutoStart") = 1)
            LocalDir = CType(regSubKey.GetValue("LocalDir"), String)
            FTPDialup = CType(regSubKey.GetValue("Dialup"), String)
            Dim exist As Boolean
            Try
                Dim rasList As ModRasEntry.RASENTRYNAME() = ModRasEntry.GetRasEntries
                Dim itemIndex As Integer
                ' Resets the saved dialup to "Not Set" in the registry when no RAS entry has that
                ' name. FTPDialup keeps the old name until the next load.
                For itemIndex = 0 To UBound(rasList)
                    If rasList(itemIndex).EntryName = FTPDialup Then
                        exist = True
                    End If
                Next
                If exist = False Then
                    regSubKey.SetValue("Dialup", "Not Set")
                End If
            Catch err As Exception
                AppendToErrorLog(err.Message & Environment.NewLine & err.StackTrace)
            End Try


            frmCameraLeft = CLng(Val(regSubKey.GetValue("CameraPosX")))
            frmCameraTop = CLng(Val(regSubKey.GetValue("CameraPosY")))
            regSubKey.Close()
        Catch err As Exception
            Try
                ' Shows the inner exception's message when there is one.
                frmMain.DisplayMessage(If(err.InnerException IsNot Nothing, err.InnerException.Message, err.Message))
            Catch ex As Exception
                AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
            End Try
        End Try
    End Sub


#Region "Delegates"

  Public Delegate Sub UpdateProgressDelegate(ByVal Message As String)

#End Region


    Public Function AddLeadingSlash(ByVal s As String) As String

        ' Prepends a slash to an empty string or one not starting with /; for example, "a" becomes
        ' "/a".
        If s = "" OrElse s.Chars(0) <> "/" Then
            Return "/" & s
        Else
            Return s
        End If
    End Function

    ''' <summary>
    ''' Pads on the left with zeros up to n characters; for example, "7" with n = 2 gives "07".
    ''' Strings already n or longer come back unchanged, and because S is ByRef the caller's
    ''' variable is padded too.
    ''' </summary>
    Public Function AddLeadingZero(ByRef S As String, ByVal n As Integer) As String
        Dim i As Integer
        Try
            For i = S.Length + 1 To n
                S = "0" + S
            Next i
            AddLeadingZero = S
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
            AddLeadingZero = S
        End Try
    End Function

    Public Sub DeleteFiles(ByVal directory As String, ByVal extension As String)
        Try
            ' Deletes every file in the folder that matches the extension. A missing folder or a
            ' locked file is logged and stops the remaining deletions.
            Dim files() As String = IO.Directory.GetFiles(directory, "*." & extension)
            Dim file As String
            For Each file In files
                IO.File.Delete(file)
            Next
        Catch err As Exception
            AppendToErrorLog(err.Message & Environment.NewLine & err.StackTrace)
        End Try

    End Sub

End Module
