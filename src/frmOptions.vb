' Lets the user view and edit FTP upload, local saving, dial-up and start-at-logon settings, which
' are kept as string values under one registry key. Load stops the FTP connection, fills the
' controls from the registry and lists the dial-up entries. OK writes every control back and adds
' or removes a Run entry for the current user. Both OK and Cancel reload the FTP setup through
' modVariables.LoadFTPSetup and reconnect when FTPAutoStart is set and UserQuit is not. The two
' save check boxes are kept so that at least one stays checked.
Imports Microsoft.Win32
Public Class frmOptions


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' Load left FTPInterval in seconds; the saved settings are read back as OK does.
            modVariables.LoadFTPSetup()
            ' Load sets UserQuit to True, so this reconnect runs only if something has cleared
            ' UserQuit since then.
            If FTPAutoStart And Not UserQuit Then frmMain.Connect()
            Me.Close()
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Reg As RegistryKey = Nothing
        ' Stays an empty list when GetListDialup fails.
        Dim ListDialup As New ListBox

        Try
            UserQuit = True
            ' The start button is usable only while the camera form's "no camera" label is hidden.
            frmMain.cmdStart.Enabled = Not frmCamera.lblNoCamera.Visible
            ' The disconnect has its own Try so that a failure is logged and the settings still
            ' load.
            Try
                frmMain.Disconnect()

            Catch ex As Exception
                AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
            End Try
            Reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\MiviVio", True)

            cboFTPInterval.Items.Clear()
            cboFTPInterval.Items.Add("0 sec")
            cboFTPInterval.Items.Add("5 sec")
            cboFTPInterval.Items.Add("10 sec")
            cboFTPInterval.Items.Add("20 sec")
            cboFTPInterval.Items.Add("30 sec")
            cboFTPInterval.Items.Add("1 min")
            cboFTPInterval.Items.Add("2 min")
            txtServer.Text = CStr(Reg.GetValue("FTPServer"))
            txtUsername.Text = CStr(Reg.GetValue("FTPUsername"))
            txtPassword.Text = Decrypt(CStr(Reg.GetValue("FTPPassword")))
            txtFTPPort.Text = CStr(Reg.GetValue("FTPPort"))
            txtFTPDir.Text = CStr(Reg.GetValue("FTPDir"))
            txtLocalDir.Text = CStr(Reg.GetValue("LocalDir"))
            ' Val turns a stored "60" into 60, which the Select below shows as "1 min". An
            ' unlisted number such as 45 matches no Case, so the combo text stays unchanged.
            FTPInterval = CInt(Val(Reg.GetValue("FTPInterval")))
            ' The stored "0" means Option1 is checked. Any other value, including a missing one,
            ' checks Option2.
            Option1.Checked = (Reg.GetValue("FTPPassiveMode") = "0")
            Option2.Checked = Not Option1.Checked
            Chk_StartAtLogon.Checked = CBool(Reg.GetValue("AutoStart"))
            chkSaveLocally.Checked = (Reg.GetValue("SaveLocally") = "1")
            ' This later assignment replaces the AutoStart-based value set above, so the box shows
            ' the StartAtLogon setting.
            Chk_StartAtLogon.Checked = (Reg.GetValue("StartAtLogon") = "1")
            Select Case FTPInterval
                Case 0
                    cboFTPInterval.Text = "0 sec"
                Case 5
                    cboFTPInterval.Text = "5 sec"
                Case 10
                    cboFTPInterval.Text = "10 sec"
                Case 20
                    cboFTPInterval.Text = "20 sec"
                Case 30
                    cboFTPInterval.Text = "30 sec"
                Case 60
                    cboFTPInterval.Text = "1 min"
                Case 120
                    cboFTPInterval.Text = "2 min"
            End Select
            chkAutoStart.Checked = (Reg.GetValue("AutoStart") = "1")
            ChkSaveToFTP.Checked = (Reg.GetValue("SaveToFTP") = "1")
            SaveToFTP = ChkSaveToFTP.Checked
            optNormal.Checked = (Reg.GetValue("Anonymous") <> "1")
            optAnonymous.Checked = (Reg.GetValue("Anonymous") = "1")
            cboDialup.Items.Clear()
            ' The Boolean result is ignored here. Only the filled list matters.
            GetListDialup(ListDialup)
            cboDialup.Items.Add("Not Set")
            For i As Integer = 0 To ListDialup.Items.Count - 1
                cboDialup.Items.Add(ListDialup.Items(i))
            Next
            If ListDialup.Items.Count > 0 Then
                ' FindStringExact returns -1 when the saved name is not among the entries, which
                ' leaves the combo with no selection.
                cboDialup.SelectedIndex = cboDialup.FindStringExact(Reg.GetValue("Dialup", "Not Set").ToString())
            Else
                ' With no dial-up entries, the stored choice is reset so that OK later saves "Not
                ' Set".
                Reg.SetValue("Dialup", "Not Set")
                cboDialup.SelectedIndex = cboDialup.FindStringExact("Not Set")
            End If

        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
        ' Closing happens in a separate Try so that it runs even after a failure part-way through
        ' loading.
        Try
            Reg.Close()
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the RAS entry array has any element, even one whose name is blank. Blank
    ''' names are not added to the list.
    ''' </summary>
    Private Function GetListDialup(ByRef ListDialup As ListBox) As Boolean
        Try
            Dim ret As Boolean = False
            Dim Local As New ListBox
            Dim ras() As ModRasEntry.RASENTRYNAME = ModRasEntry.GetRasEntries
            ' An empty array gives UBound -1, so the loop is skipped and False is returned.
            For i As Integer = 0 To UBound(ras)
                If ras(i).EntryName <> "" Then Local.Items.Add(ras(i).EntryName)
                ret = True
            Next
            ListDialup = Local
            Return ret
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim Reg As RegistryKey
        Try
            Reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\MiviVio", True)
            Reg.SetValue("FTPServer", txtServer.Text)
            Reg.SetValue("FTPUsername", txtUsername.Text)
            Reg.SetValue("FTPPassword", Encrypt(txtPassword.Text))
            Reg.SetValue("FTPPort", txtFTPPort.Text)
            Reg.SetValue("FTPDir", txtFTPDir.Text)
            ' TrimEnd removes all trailing backslashes, so "C:\pics\" is saved as "C:\pics".
            If txtLocalDir.Text.EndsWith("\") Then txtLocalDir.Text = txtLocalDir.Text.TrimEnd("\"c)
            Reg.SetValue("LocalDir", txtLocalDir.Text)
            ' This maps the combo text back to seconds. For example, "2 min" becomes 120. Text
            ' that matches no label keeps the current FTPInterval.
            Select Case cboFTPInterval.Text
                Case "0 sec"
                    FTPInterval = 0
                Case "5 sec"
                    FTPInterval = 5
                Case "10 sec"
                    FTPInterval = 10
                Case "20 sec"
                    FTPInterval = 20
                Case "30 sec"
                    FTPInterval = 30
                Case "1 min"
                    FTPInterval = 60
                Case "2 min"
                    FTPInterval = 120
            End Select
            Reg.SetValue("SaveToFTP", IIf(ChkSaveToFTP.Checked, "1", "0"))
            SaveToFTP = ChkSaveToFTP.Checked
            Reg.SetValue("FTPInterval", CStr(FTPInterval))
            ' The stored values are inverted from Load's reading: Option1 saves "0" and Option2
            ' saves "1".
            Reg.SetValue("FTPPassiveMode", IIf(Option1.Checked, "0", "1"))
            Reg.SetValue("SaveLocally", IIf(chkSaveLocally.Checked, "1", "0"))
            Reg.SetValue("AutoStart", IIf(chkAutoStart.Checked, "1", "0"))
            Reg.SetValue("Anonymous", IIf(optAnonymous.Checked, "1", "0"))
            Reg.SetValue("Dialup", cboDialup.Text)
            Reg.SetValue("StartAtLogon", IIf(Chk_StartAtLogon.Checked, "1", "0"))
            Reg.Close()
            If Chk_StartAtLogon.Checked Then
                Reg = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                ' The path is quoted so that an executable path containing spaces still starts at
                ' logon.
                Reg.SetValue("MiviVio", """" & Application.ExecutablePath & """")
                Reg.Close()
            Else
                ' Deleting a Run value that does not exist throws, so the failure is only logged
                ' and the FTP reload below still runs.
                Try
                    Reg = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                    Reg.DeleteValue("MiviVio")
                    Reg.Close()
                Catch ex As Exception
                    AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
                End Try
            End If
            ' The settings are read back from the registry just written, so the running FTP setup
            ' matches what was saved.
            modVariables.LoadFTPSetup()
            If FTPAutoStart And Not UserQuit Then frmMain.Connect()
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try

        ' This sits outside the Try, so the form closes even when saving failed.
        Me.Close()
    End Sub

    Private Sub optNormal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNormal.CheckedChanged
        ' Normal login needs credentials, so both fields become editable again.
        txtUsername.Enabled = True
        txtPassword.Enabled = True
    End Sub

    Private Sub optAnonymous_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAnonymous.CheckedChanged
        ' Anonymous login does not use the username and password, so they are locked. Their text
        ' is still saved by OK.
        txtUsername.Enabled = False
        txtPassword.Enabled = False
    End Sub

    Private Sub chkSaveLocally_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSaveLocally.CheckedChanged
        ' Unchecking this box while FTP saving is also off checks it again, so images always go
        ' somewhere. The re-check raises this event once more, but the condition is then false.
        If Not chkSaveLocally.Checked And Not ChkSaveToFTP.Checked Then chkSaveLocally.Checked = True
    End Sub

    Private Sub ChkSaveToFTP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSaveToFTP.CheckedChanged
        ' This mirrors the local-save rule: FTP saving cannot be turned off while local saving is
        ' off.
        If Not chkSaveLocally.Checked And Not ChkSaveToFTP.Checked Then ChkSaveToFTP.Checked = True
    End Sub
End Class
