' Main window of a webcam program that takes a still from the capture window at a set interval and
' keeps it in a local folder, uploads it over FTP, or both. Load writes any missing registry
' defaults, reads the settings through LoadFTPSetup, opens the camera preview and may call Connect
' at once. Connect starts TimerConnectTarget, whose ticks run SubThreadConnectTarget on a
' background thread to connect, log in and change folder. A 250 reply sets StayCon.FTPCanSend,
' which TimerProcess turns into starting TimerSend, whose ticks run SubThreadSend to take, send
' and clean up pictures. Workers report back through Me.Invoke, and cmdStop, Disconnect and
' closing end the cycle by clearing AppTransfertIsStarted, aborting threads and disconnecting
' xftp.
Imports System.Threading
Imports System.IO
Imports Xceed.Ftp
Imports Microsoft.Win32
Imports System.Security.Permissions

Public Class frmMain
#Region "Delegates"
  ''' <summary>
  ''' Signature used to marshal an FTP transfer-status event onto the UI thread so UpdateProgressBar
  ''' can move ProgressSend.
  ''' </summary>
  Private Delegate Sub ProgressBarDelegate(ByVal e As FileTransferStatusEventArgs)
  Private Delegate Sub UpdateProgressDelegate(ByVal Message As String)
  Private Delegate Sub StatusBarInfoDelegate(ByVal sMessage As String)
#End Region
  ''' <summary>
  ''' Set from the AutoStart registry value during Load; when true and a camera is present, Load
  ''' calls Connect without waiting for cmdStart.
  ''' </summary>
  Dim bAutomaticConnect As Boolean
  ''' <summary>
  ''' Background thread running SubThreadConnectTarget. TimerConnectTarget replaces it only when it
  ''' is not alive, and TimerProcess watches it to detect a connect that has stalled.
  ''' </summary>
  Dim threadConnect As Thread
  ''' <summary>
  ''' Background thread running SubThreadSend. TimerSend starts a new one only after the previous
  ''' one has ended, so at most one capture-and-send runs at a time.
  ''' </summary>
  Dim threadSend As Thread

#Region "Webcam FTP Client"
  ''' <summary>
  ''' The single FTP client shared by the UI thread and both workers. Because it is declared
  ''' WithEvents, the replacement TimerProcess assigns after a stall is wired to the same Handles
  ''' xftp.* methods.
  ''' </summary>
  Private WithEvents xftp As FtpClient
#End Region

#Region "StayConnected"
  ''' <summary>
  ''' Created in HandleCreated, so it exists before Load runs. Its FTPCanSend flag is the gate
  ''' between a finished login and the start of TimerSend.
  ''' </summary>
  Friend WithEvents StayCon As clsStayConnected
#End Region

  'Variables
  Dim TimeStamp As String


  ''' <summary>
  ''' The license key is set before the FtpClient is constructed. Only InvalidOperationException is
  ''' caught here, and if it is thrown xftp stays Nothing.
  ''' </summary>
  Public Sub New()
    Try
      'License the FtpClient
      Licenser.LicenseKey = "YOUR-XCEED-FTP-LICENSE-KEY"
      'Call designer created code.
      InitializeComponent()
      'Create a new FtpClient.
      xftp = New FtpClient
    Catch ex As InvalidOperationException
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' With this off, handlers such as xftp_StateChanged and xftp_Disconnected set cmdStart.Enabled
    ' directly, without Invoke, whichever thread raises them.
    Control.CheckForIllegalCrossThreadCalls = False
    'MOVED FROM FORM_LOAD 
    Dim strWin As String
    Dim Cap As CAPSTATUS
    Dim reg As RegistryKey
    Dim s As String
    Dim CapDrvCaps As CAPDRIVERCAPS

    Try
#Region "Init Registry"
      ' The program's key under HKLM\SOFTWARE is opened for writing and created level by level, so
      ' the settings key exists before any value is read. A failure here, for example from missing
      ' write rights to the hive, jumps to the outer catch and skips the rest of Load.
      reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\", True)
      If reg Is Nothing Then
        reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\", True)
        reg.CreateSubKey("ZalnoRel").Close()
      End If
      reg.Close()
      reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\MiviVio\", True)
      If reg Is Nothing Then
        reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\", True)
        reg.CreateSubKey("MiviVio").Close()
      End If
      reg.Close()
      reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\MiviVio\", True)
      ' Each value below follows the same pattern: a default is written only when the value is
      ' missing, so values already stored are kept.
      s = reg.GetValue("SaveToFTP")
      If s Is Nothing Then
        reg.SetValue("SaveToFTP", "0")
      End If


      ' LoadFTPSetup, called further down, reads SaveToFTP from the registry again and overwrites
      ' this value.
      SaveToFTP = s <> "0"
      s = reg.GetValue("FTPServer")
      If s Is Nothing Then
        reg.SetValue("FTPServer", "MyFtpServer.com")
      End If


      s = reg.GetValue("FTPInterval")
      If s Is Nothing Then
        reg.SetValue("FTPInterval", "0")
      End If
      s = reg.GetValue("FTPUsername")
      If s Is Nothing Then
        reg.SetValue("FTPUsername", "MyUsername")
      End If
      s = reg.GetValue("FTPPassword")
      If s Is Nothing Then
        reg.SetValue("FTPPassword", "")
      End If
      s = reg.GetValue("FTPPort")
      If s Is Nothing Then
        reg.SetValue("FTPPort", "21")
      End If
      s = reg.GetValue("FTPDir")
      If s Is Nothing Then
        reg.SetValue("FTPDir", "")
      End If
      s = reg.GetValue("LocalDir")
      If s Is Nothing Then
        reg.SetValue("LocalDir", "c:\MiviVioPictures")
      End If
      ' When LocalDir is present, a trailing backslash is removed and stored back; for example,
      ' "d:\pics\" becomes "d:\pics".
      If s IsNot Nothing Then
        If s.EndsWith("\") Then
          reg.SetValue("LocalDir", s.TrimEnd("\"))
        End If
        s = reg.GetValue("FTPInterval")
        If s Is Nothing Then
          reg.SetValue("FTPInterval", "0")
        End If
      End If
      s = reg.GetValue("FTPPassiveMode")
      If s Is Nothing Then
        reg.SetValue("FTPPassiveMode", "0")
      End If
      s = reg.GetValue("SaveLocally")
      If s Is Nothing Then
        reg.SetValue("SaveLocally", "1")
      End If
      s = reg.GetValue("AutoStart")
      If s Is Nothing Then
        reg.SetValue("AutoStart", "0")
      End If
      s = reg.GetValue("StartAtLogon")
      If s Is Nothing Then
        reg.SetValue("StartAtLogon", "0")
      End If
      s = reg.GetValue("Anonymous")
      If s Is Nothing Then
        reg.SetValue("Anonymous", "0")
      End If
      s = reg.GetValue("Dialup")
      If s Is Nothing Then
        reg.SetValue("Dialup", "Not Set")
      End If
      ' AutoStart has just been given a default if it was missing, so this reads a stored number;
      ' any non-zero value turns on automatic connect.
      bAutomaticConnect = (Val(reg.GetValue("AutoStart")) <> 0)

      s = reg.GetValue("CameraPosX")
      If s Is Nothing Then
        ' The default X position is the working-area height divided by 2 using integer division;
        ' for example, a height of 1040 gives 520.
        reg.SetValue("CameraPosX", CStr(Screen.PrimaryScreen.WorkingArea.Height \ 2))
      End If
      s = reg.GetValue("CameraPosY")
      If s Is Nothing Then
        reg.SetValue("CameraPosY", "0")
      End If
      s = reg.GetValue("Opacity")
      If s Is Nothing Then
        ' The opacity is stored with a dot because Val ignores the locale and reads ".5" as 0.5.
        ' FormClosing writes the value back with commas turned into dots for the same reason.
        reg.SetValue("Opacity", ".5")
      End If

      OpacityCamera = Val(reg.GetValue("Opacity"))
      reg.Close()
#End Region

      ' The scrollbar works in hundredths of opacity, so 0.5 becomes 50; HScrollBar1_Scroll maps
      ' the value back onto frmCamera.Opacity.
      HScrollBar1.Value = OpacityCamera * 100
      'config controls
      UpdateConnectionState(False)

      ' Called from the UI thread, Invoke runs StatusBarInfo immediately. Worker threads use the
      ' same call shape.
      Me.Invoke(New StatusBarInfoDelegate(AddressOf StatusBarInfo), "Welcome to " & Application.ProductName)
      ' Calls this class's GetDefaultGateway, which reports the LAN route and may hang up dialup
      ' entries first. It runs before the FTP settings are loaded.
      GetDefaultGateway()
      xftp.Timeout = 50
      ' Binary mode keeps the JPEG bytes unchanged on upload. SubThreadConnectTarget sets it again
      ' before each connect, including on a client that TimerProcess has replaced.
      xftp.RepresentationType = RepresentationType.Binary
      ' Must come after the default-writing block above, because it reads each of those values
      ' back into modVariables.
      LoadFTPSetup()
      frmCamera.ShowInTaskbar = False
      ' As an owned form, frmCamera stays above the main window, and FormClosing can close it
      ' before saving its position.
      Me.AddOwnedForm(frmCamera)
      frmCamera.Show()
      Text = Text & " Trial version"
      ' The marker file holds a day count since a fixed reference day and is written on the first
      ' run. On later runs, if more than 30 days have passed, the user is told, the file is
      ' overwritten with 1 and End stops the program at once. For example, a stored 100 with
      ' today's count at 131 gives 130 < 131, so the trial ends. Once 1 is stored, every later run
      ' ends the same way.
      If Dir((Environ("SystemRoot")) & "\system32\regme.ini") = "" Then
        FileOpen(1, Environ("SystemRoot") & "\system32\regme.ini", OpenMode.Output)
        PrintLine(1, DateDiff(DateInterval.Day, #1/1/1980#, Now.Date).ToString())
        FileClose(1)
      Else
        FileOpen(1, Environ("SystemRoot") & "\system32\regme.ini", OpenMode.Input)
        Do While Not EOF(1)
          ' Input reads one field at a time, so after the loop strWin holds the last field in the
          ' file.
          Input(1, strWin)
        Loop
        FileClose(1)
        If Val(strWin) + 30 < DateDiff(DateInterval.Day, #1/1/1980#, Now.Date) Then
          MsgBox("Trial period over, please buy the full product at www.LannoMex.com", MsgBoxStyle.Information)
          FileOpen(1, Environ("SystemRoot") & "\system32\regme.ini", OpenMode.Output)
          PrintLine(1, "1")
          FileClose(1)
          End
        End If
      End If
      ' InitialiseCapDevice fills ComboCamera only on its first call and selects index 0 when any
      ' driver is listed. SelectedIndex is therefore -1 here only when no capture driver was
      ' found.
      InitialiseCapDevice(ComboCamera, frmCamera.PictCamera)
      If ComboCamera.SelectedIndex <> -1 Then
        SetDevice(ComboCamera.SelectedIndex)
        ShowCapturePreview()
        ' The three driver dialogs start disabled, and each is enabled only if the capabilities
        ' read through capGetDLG report it.
        mnuSourceDLG.Enabled = False
        mnuFormatDLG.Enabled = False
        mnuDisplayDLG.Enabled = False

        capGetDLG(hHwnd, CapDrvCaps)
        If CapDrvCaps.fHasDlgVideoSource <> 0 Then
          mnuSourceDLG.Enabled = True
        End If
        If CapDrvCaps.fHasDlgVideoFormat <> 0 Then
          mnuFormatDLG.Enabled = True
        End If
        If CapDrvCaps.fHasDlgVideoDisplay <> 0 Then
          mnuDisplayDLG.Enabled = True
        End If
        capGetStatus(hHwnd, Cap)
        ' The camera form is sized to the driver's frame size plus 10 pixels of height. A zero
        ' width or height is treated as no working camera, and the fixed 237 by 213 layout with
        ' lblNoCamera is shown.
        frmCamera.Width = Cap.uiImageWidth
        frmCamera.Height = Cap.uiImageHeight + 10

        If Cap.uiImageHeight = 0 Or Cap.uiImageWidth = 0 Then
          frmCamera.Width = 237
          frmCamera.Height = 213
          frmCamera.lblNoCamera.Visible = True
          NoCamera = True
        Else
          NoCamera = False
        End If

      Else
        frmCamera.Width = 237
        frmCamera.Height = 213
        frmCamera.lblNoCamera.Visible = True
        NoCamera = True
      End If

      ' Automatic connect needs both AutoStart and a camera; otherwise the user starts with
      ' cmdStart.
      If bAutomaticConnect And Not NoCamera Then
        cmdStart.Enabled = False
        Connect()
      Else
        cmdStart.Enabled = True
      End If
      If NoCamera Then
        DisplayMessage("No camera detected !")
      End If

      ' End of Init
      cmdStart.Enabled = Not NoCamera
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    Try
      ' Setting a WithEvents field to Nothing also detaches its handlers, so no StayCon event
      ' reaches this form after it has closed.
      StayCon = Nothing
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try

  End Sub

  Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    'MOVED FROM FORM_UNLOAD 
    Dim reg As RegistryKey
    Try
      ' Sets the same quit flag that cmdStop sets before it disconnects.
      UserQuit = True
      ' The owned camera window is closed first, so that its FormClosing records where it stands.
      frmCamera.Close()
      ' Saves the camera position and opacity for the next Load. The opacity text has commas
      ' turned into dots so Val can read it back in any locale; for example, 0,75 becomes 0.75.
      reg = Registry.LocalMachine.OpenSubKey("SOFTWARE\ZalnoRel\MiviVio", True)
      reg.SetValue("CameraPosX", frmCameraLeft)
      reg.SetValue("CameraPosY", frmCameraTop)
      reg.SetValue("Opacity", CStr(HScrollBar1.Value / 100).Replace(",", "."))
      reg.Close()
      ' Abort and Disconnect each have their own empty catch, so a failed abort still lets the
      ' disconnect run.
      If xftp.Connected Then
        Try
          If xftp.State <> FtpClientState.Idle Then
            xftp.Abort()
          End If
        Catch
        End Try

        Try
          xftp.Disconnect()
        Catch ex As Exception
        End Try
      End If
    Catch ex As Xceed.Ftp.FtpInternalException
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
    ' End of unload
  End Sub

  Private Sub frmMain_HandleCreated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
    'Create the clsStayconnected
    Try
      ' Created at handle time so MyHandle can receive the real window handle. Closing, cmdStop
      ' and TimerProcess all use StayCon without a null check.
      StayCon = New clsStayConnected()
      StayCon.MyHandle = Me.Handle
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  ''' <summary>
  ''' Clearing AppTransfertIsStarted makes the next tick of TimerConnectTarget and TimerSend stop
  ''' that timer. The capture window is then released.
  ''' </summary>
  Private Sub frmMain_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    Try
      AppTransfertIsStarted = False
      StayCon.FTPCanSend = False
      'LOADS MENU
      'a check to see if threads are up could be made here.
      mnuFTP.Enabled = True
      CloseCapDevice()
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub


  Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
    ' Clears the quit flag that cmdStop and closing set, then starts the transfer cycle.
    modVariables.UserQuit = False
    Connect()
  End Sub

  Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
    Try
      ' Start is re-enabled here only if the client is already idle; otherwise xftp_Disconnected
      ' enables it when the connection closes.
      If xftp.State = FtpClientState.Idle Then
        cmdStart.Enabled = True
      End If
      cmdStop.Enabled = False
      ' With this cleared, both timers stop on their next tick, and no new worker thread is
      ' started.
      modVariables.AppTransfertIsStarted = False
      StayCon.FTPCanSend = False
      'LOADS MENU
      'a check to see if threads are up could be made here.
      mnuFTP.Enabled = True
      If modVariables.SaveToFTP Then
        StayCon.StopThread()
      End If
      Try
        modVariables.UserQuit = True
        If modVariables.SaveToFTP Then
          DisplayMessage("Trying to disconnect...")
          Try
            xftp.Abort()
          Catch ex As FtpInternalException
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
          Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
          End Try
        Else
          Me.Invoke(New StatusBarInfoDelegate(AddressOf StatusBarInfo), "Welcome to " & Application.ProductName)
          cmdStart.Enabled = True
        End If
        ' Thread.Abort raises ThreadAbortException inside the worker, and both worker methods
        ' catch it to report "Cancelling Thread".
        If threadConnect IsNot Nothing AndAlso threadConnect.IsAlive Then
          threadConnect.Abort()
        End If
        If threadSend IsNot Nothing AndAlso threadSend.IsAlive Then
          threadSend.Abort()
        End If
        If modVariables.SaveToFTP Then
          Try
            xftp.Abort()
          Catch ex As FtpInternalException
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
          Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
          End Try
        End If
        If modVariables.SaveLocally Then
          DisplayMessage("Local saving stopped")
        End If
      Catch ex As FtpInternalException
        AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
      Catch ex As Exception
        AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
      End Try
      Try
        If modVariables.SaveToFTP Then
          ' Disconnect has its own Try, so a failure here still lets the idle check below run.
          xftp.Disconnect()
        End If
      Catch ex As FtpInternalException
        AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
      Catch ex As Exception
        AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
      End Try
      Try
        If modVariables.SaveToFTP Then
          ' "Disconnected" is shown only if the client has already reached Idle at this point.
          If xftp.State = FtpClientState.Idle Then
            DisplayMessage("Disconnected")
          End If
        End If
      Catch ex As FtpInternalException
        AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
      Catch ex As Exception
        AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
      End Try
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub ComboCamera_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCamera.SelectedIndexChanged
    ' OldIndex is Static, so it keeps the last index across calls and starts at 0. The automatic
    ' selection of index 0 during the first InitialiseCapDevice call therefore does not reopen the
    ' device that Load is about to open.
    Static OldIndex As Integer

    If ComboCamera.SelectedIndex <> OldIndex Then
      ' The old capture window is closed before a new one is made for the chosen driver.
      ' CloseCapDevice clears the combo and picture references, so InitialiseCapDevice must set
      ' them again.
      CloseCapDevice()
      InitialiseCapDevice(ComboCamera, frmCamera.PictCamera)
      SetDevice(ComboCamera.SelectedIndex)
      ShowCapturePreview()
      OldIndex = ComboCamera.SelectedIndex
    End If
  End Sub

  Private Sub HScrollBar1_Scroll_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
    ' The scrollbar value is divided by 100 to give the opacity; for example, 35 gives 0.35.
    frmCamera.Opacity = HScrollBar1.Value / 100
  End Sub

  Private Sub lstConnectionInfo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstConnectionInfo.TextChanged

  End Sub


  Private Sub SubThreadConnectTarget()
    Dim blnInSub As Boolean
    Dim sMessage As String

    If Not blnInSub Then
      Try
        blnInSub = True
        ' Nothing happens when SaveToFTP is off, so a local-only run never connects.
        If modVariables.SaveToFTP Then
          xftp.RepresentationType = RepresentationType.Binary
          ' Passive mode from LoadFTPSetup is applied before every connect, so a changed setting
          ' takes effect on the next connection.
          xftp.PassiveTransfer = modVariables.FTPPassiveMode
          sMessage = "Connecting to " & modVariables.FTPServerAddress
          ' Invoke blocks this worker until UpdateProgress has run on the UI thread, so the
          ' progress messages appear in order.
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {sMessage})
          ' Connect, Login and ChangeCurrentFolder block this background thread. A failure in any
          ' of them lands in the catches below, and TimerConnectTarget starts a new attempt on a
          ' later tick once the client reads Idle.
          xftp.Connect(modVariables.FTPServerAddress, modVariables.FTPServerPort)

          sMessage = "Connected"
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {sMessage})
          sMessage = "Sending Logging to " & modVariables.FTPServerAddress
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {sMessage})
          xftp.Login(modVariables.FTPUsername, modVariables.FTPPassword)

          sMessage = "Logged"
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {sMessage})

          sMessage = "Changing Folder to " & modVariables.FTPFolder
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {sMessage})

          ' A successful folder change brings a 250 reply. xftp_ReplyReceived turns that reply
          ' into StayCon.FTPCanSend = True, which opens the send cycle.
          xftp.ChangeCurrentFolder(modVariables.FTPFolder)

          sMessage = "Folder changed to " & modVariables.FTPFolder
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {sMessage})
        End If
      Catch ex As System.Threading.ThreadAbortException
        Try
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"Cancelling Thread " & Thread.CurrentThread.Name})
        Catch ex3 As Exception
          AppendToErrorLog(ex3.Message & Environment.NewLine & ex3.StackTrace)
        End Try
      Catch ex As Xceed.Ftp.FtpInternalException
        AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
      Catch ex As Exception
        AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
      End Try
      blnInSub = False
    Else
      MsgBox("Serious Thread Problem!")
    End If
  End Sub

  Private Sub SubThreadSend()
    ' Holds the name built for the last second that was processed. A tick within the same second
    ' builds an equal string and does nothing, so at most one picture is taken per second.
    Static OldTimeStr As String
    Dim curTimeStr As String


    Try
      'can write anything I want exept :-
      'Only letters, numbers, and the underscore Or dash are allowed.
      'No spaces.
      curTimeStr = "pic" & Now.Year & "-" & AddLeadingZero(CStr(Now.Month), 2) & "-" & AddLeadingZero(CStr(Now.Day), 2) & "_" & AddLeadingZero(CStr(Now.Hour), 2) & "h" & AddLeadingZero(CStr(Now.Minute), 2) & "m" & AddLeadingZero(CStr(Now.Second), 2) & "s"

      ' The name has the form picYYYY-MM-DD_HHhMMmSSs; for example, hour 9, minute 5 and second 3
      ' give "_09h05m03s" at the end.
      If OldTimeStr <> curTimeStr Then
        OldTimeStr = curTimeStr

        ' TakePicture writes the BMP and JPEG and sets TimeStamp to their shared path without an
        ' extension. The SendFile call below depends on that path.
        TakePicture()

        Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"Sending " & curTimeStr})


        ' Uploads only when FTP is on and the client is logged in and Ready. The local JPEG is
        ' sent under the name curTimeStr.jpg into the current remote folder.
        If modVariables.SaveToFTP And xftp.State = FtpClientState.Ready Then
          Try
            xftp.SendFile(TimeStamp & ".jpg", curTimeStr & ".jpg", False)
          Catch ex As Xceed.Ftp.FtpInternalException
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
          Catch ex As Exception
            Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"No image to send: " & ex.Message})
          End Try

        End If
        ' When pictures are not kept locally, every JPEG in LocalDir is deleted after the upload,
        ' not only this one.
        If Not modVariables.SaveLocally Then
          Try
            modVariables.DeleteFiles(modVariables.LocalDir, "jpg")
          Catch ex As Exception
            ' Error number 53, file not found, is not shown in the list.
            If Err.Number <> 53 Then
              Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {ex.Message})
            End If
          End Try
        End If
        Try
          ' The BMP serves only as the source for the JPEG, so every BMP in LocalDir is removed
          ' whatever SaveLocally says.
          modVariables.DeleteFiles(modVariables.LocalDir, "bmp")
        Catch ex As Exception
          If Err.Number <> 53 Then
            Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {ex.Message})
          End If
        End Try

      End If


    Catch ex As System.Threading.ThreadAbortException
      Try
        Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"Cancelling Thread " & Thread.CurrentThread.Name})
      Catch ex2 As Exception
        AppendToErrorLog(ex2.Message & Environment.NewLine & ex2.StackTrace)
      End Try
    Catch ex As Exception
      Try
        Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"An error occured while trying to process picture." & Environment.NewLine & Environment.NewLine & Environment.NewLine & ex.Message})
      Catch ex2 As Exception
        AppendToErrorLog(ex2.Message & Environment.NewLine & ex2.StackTrace)
      End Try

    End Try
  End Sub

  Private Sub xftp_Disconnected(ByVal sender As Object, ByVal e As System.EventArgs) Handles xftp.Disconnected
    ' Re-enables Start whenever the connection closes, whichever side closed it.
    cmdStart.Enabled = True
  End Sub

  Private Sub xftp_FileTransferStatus(ByVal sender As Object, ByVal e As Xceed.Ftp.FileTransferStatusEventArgs) Handles xftp.FileTransferStatus
    ' The status event is marshalled with Invoke so UpdateProgressBar runs on the UI thread.
    Me.Invoke(New ProgressBarDelegate(AddressOf UpdateProgressBar), New Object() {e})
  End Sub

  Private Sub xftp_ReplyReceived(ByVal sender As Object, ByVal e As Xceed.Ftp.ReplyReceivedEventArgs) Handles xftp.ReplyReceived
    ' In FTP, reply code 250 means a file action completed, such as the folder change in
    ' SubThreadConnectTarget. It sets FTPCanSend, which TimerProcess turns into starting
    ' TimerSend. Every reply is also logged.
    Select Case e.Reply.ReplyCode
      Case 250
        Me.StayCon.FTPCanSend = True
    End Select

    Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {e.Reply.Message})
  End Sub

  Private Sub xftp_StateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles xftp.StateChanged
    Try
      Me.Invoke(New StatusBarInfoDelegate(AddressOf StatusBarInfo), New Object() {xftp.State.ToString})
      ' Start stays disabled while connected, logging in or transferring. Idle only resets the
      ' status text and leaves cmdStart to xftp_Disconnected and cmdStop.
      Select Case xftp.State
        Case FtpClientState.Ready
          cmdStart.Enabled = False
        Case FtpClientState.Logging
          cmdStart.Enabled = False
        Case FtpClientState.Transfering
          cmdStart.Enabled = False
        Case FtpClientState.Idle
          Me.Invoke(New StatusBarInfoDelegate(AddressOf StatusBarInfo), "Welcome to " & Application.ProductName)
      End Select
    Catch ex As Xceed.Ftp.FtpInternalException
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub



  Private Sub TimerConnectTarget_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerConnectTarget.Tick
    Try
      ' Once the session is stopped, the retry loop ends. Otherwise a new connect thread starts on
      ' each tick where the client is Idle and no connect thread is alive, so the connection is
      ' retried until it succeeds.
      If modVariables.AppTransfertIsStarted = False Then
        TimerConnectTarget.Stop()
      ElseIf xftp.State = FtpClientState.Idle Then
        ' On first use, an unstarted thread is created so that IsAlive can be read; it is replaced
        ' just below.
        If threadConnect Is Nothing Then threadConnect = New Thread(AddressOf SubThreadConnectTarget)
        Try
          If Not threadConnect.IsAlive Then
            threadConnect = New Thread(AddressOf SubThreadConnectTarget)
            threadConnect.Name = "FTPConnect"
            threadConnect.Start()
          End If
        Catch ex As Exception
          DisplayMessage("An error occured while trying to disconnect from host." & Environment.NewLine & Environment.NewLine & Environment.NewLine & ex.Message)
          Me.Invoke(New StatusBarInfoDelegate(AddressOf StatusBarInfo), "Error disconnecting from " & modVariables.FTPServerAddress)
        End Try
      End If

      ' Connect gives the first tick a 1 ms interval for an immediate attempt, and later checks
      ' come every 5000 ms.
      TimerConnectTarget.Interval = 5000
    Catch ex As Xceed.Ftp.FtpInternalException
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try

  End Sub


  Private Sub TimerSend_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSend.Tick

    Try
      If AppTransfertIsStarted = False Then
        TimerSend.Stop()
      ElseIf xftp.State = FtpClientState.Ready Or SaveLocally Then
        If threadSend Is Nothing Then threadSend = New Thread(AddressOf SubThreadSend)
        Try
          If Not threadSend.IsAlive Then
            threadSend = New Thread(AddressOf SubThreadSend)
            threadSend.Name = "Send"
            threadSend.Start()
          End If
        Catch ex As Exception
          AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
      End If
      ' FTPInterval is already in milliseconds (seconds × 1000 + 10), so a setting of 5 gives a
      ' tick every 5011 ms and a setting of 0 gives 11 ms.
      TimerSend.Interval = FTPInterval + 1
    Catch ex As Xceed.Ftp.FtpInternalException
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try

  End Sub


  'Code is no more Call to modstayconnected
  Private Sub TimerProcess_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProcess.Tick
    ' Counts, in seconds, how long the same connect thread has kept the client busy; the count
    ' carries over between ticks.
    Static LastErrorCount As Integer
    Static lastThread As Integer

    Try
      If Not threadConnect Is Nothing Then
        ' A stall is counted only while the client is busy and the connect thread has the same
        ' hash code as on the previous tick. The hash code stands in for the thread's identity
        ' here.
        If xftp.Busy And threadConnect.GetHashCode = lastThread Then
          ' Each tick adds the interval in whole seconds. A 2000 ms interval adds 2 and reaches 10
          ' after five ticks, while an interval under 1000 ms adds 0 and never trips the reset.
          LastErrorCount += (TimerProcess.Interval \ 1000)
          If LastErrorCount >= 10 Then
            LastErrorCount = 0
            ' The stuck client is dropped rather than closed, and a new one takes its place.
            ' SubThreadConnectTarget applies binary and passive mode to the new client on its next
            ' connect.
            xftp = Nothing
            xftp = New FtpClient()
            cmdStart.Enabled = True
            Me.Invoke(New StatusBarInfoDelegate(AddressOf StatusBarInfo), "Welcome to " & Application.ProductName)
            Try
              threadConnect.Abort()
            Catch ex As Exception
              AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
            End Try

            DisplayMessage("Disconnected")
          End If
        Else
          LastErrorCount = 0
        End If
        ' Records this tick's thread so the next tick can tell whether a new connect attempt has
        ' started.
        lastThread = threadConnect.GetHashCode
      End If
    Catch ex As Xceed.Ftp.FtpInternalException
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
    Try
      ' Once the login has reached the 250 reply, the send timer is started. This check runs on
      ' every tick.
      If StayCon.FTPCanSend = True Then
        TimerSend.Start()
      End If

    Catch ex As Exception

    End Try

  End Sub

  Private Sub mnuQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuQuit.Click
    Me.Close()
  End Sub

  Private Sub mnuSourceDLG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSourceDLG.Click
    capDlgVideoSource(hHwnd)
  End Sub

  Private Sub mnuFormatDLG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFormatDLG.Click

    Dim lpStatus As CAPSTATUS

    Try
      ' After the format dialog, the capture window is closed and reopened. The camera form is
      ' then resized from the status read afterwards, with the height padded by 10 as in Load.
      capDlgVideoFormat(hHwnd)

      CloseCapDevice()
      InitialiseCapDevice(ComboCamera, frmCamera.PictCamera)
      ' Falls back to the first device when none is selected. With an empty list, setting index 0
      ' throws, and the error is logged.
      If ComboCamera.SelectedIndex = -1 Then
        ComboCamera.SelectedIndex = 0
      End If
      SetDevice(ComboCamera.SelectedIndex)

      ShowCapturePreview()

      capGetStatus(hHwnd, lpStatus)
      frmCamera.Height = lpStatus.uiImageHeight + 10
      frmCamera.Width = lpStatus.uiImageWidth
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try

  End Sub

  Private Sub mnuDisplayDLG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisplayDLG.Click
    Try
      ' requires a picture box on the form
      capDlgVideoDisplay(hHwnd)

    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub


  Private Sub mnuFTP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFTP.Click
    Try
      ' Any running session is stopped before the options dialog opens.
      cmdStop.PerformClick()
      Dim f As New frmOptions
      f.ShowDialog()
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
    Try

      Dim f As New frmAbout
      f.ShowDialog()

    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub LicenseAgreementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LicenseAgreementToolStripMenuItem.Click
    Try

      Dim f As New frmLicense
      f.ShowDialog()

    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub UserManualToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserManualToolStripMenuItem.Click
    Try
      ' Opens the manual only if the file exists in the program folder; Dir returns an empty
      ' string when it does not.
      If Dir(Application.StartupPath & "/manual/MiviVio20UserManual.htm") <> "" Then
        Process.Start("File://" & Application.StartupPath & "/manual/MiviVio20UserManual.htm", Nothing)
      End If
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub mnuViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewLog.Click
    Try
      Dim f As New frmViewLog
      f.ShowDialog()
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub



  Private Sub UpdateProgress(ByVal Message As String)
    'MOVED FROM MODSOCKET 
    Try
      ' Breaks into the debugger on any message containing "Illegal", but only when a debugger is
      ' attached.
      If Message.Contains("Illegal") AndAlso Debugger.IsAttached Then
        Debugger.Break()
      End If

      ' The oldest entry is removed once the list is over 300, so it holds at most 301 lines. The
      ' newest line is selected so the list scrolls to it.
      If Me.lstConnectionInfo.Items.Count > 300 Then
        lstConnectionInfo.Items.RemoveAt(0)
      End If
      Me.lstConnectionInfo.Items.Add(Now.ToString() & " | " & ControlChars.Tab & Message)
      lstConnectionInfo.SelectedIndex = lstConnectionInfo.Items.Count - 1
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try

  End Sub

  Private Sub UpdateProgressBar(ByVal e As Xceed.Ftp.FileTransferStatusEventArgs)
    ' ProgressBar values are Integer, so the byte counts are narrowed with CType; a count above
    ' Integer.MaxValue would overflow.
    ProgressSend.Maximum = CType(e.BytesTotal, Integer)
    ProgressSend.Minimum = 0
    ProgressSend.Value = CType(e.BytesTransferred, Integer)
  End Sub

  'CALL TO MODSTAYCONNECTED
  Private Sub UpdateReacheable(ByVal b As Boolean)
    ' LastState is Static and starts False, so a first call with False changes nothing and leaves
    ' the label's design-time image.
    Static LastState As Boolean
    Try
      If LastState <> b Then

        If b Then
          lblReachable.Image = ImageList1.Images(1)
        Else
          lblReachable.Image = ImageList1.Images(0)
        End If
        LastState = b
      End If

    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  'CALL TO MODDIALUP
  Private Sub UpdateConnectionState(ByVal bConnected As Boolean)
    Try
      ' Start and the configuration menu are both available only while not connected.
      cmdStart.Enabled = Not bConnected
      mnuConfig.Enabled = Not bConnected
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub StatusBarInfo(ByVal sMessage As String)
    Try

      lblStatus.Text = sMessage
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Public Sub DisplayMessage(ByVal sMessage As String)

    Try
      ' Uses the same capped list as UpdateProgress but is Public, so modVariables.LoadFTPSetup
      ' can report errors here. It adds to the list directly, without Invoke.
      If Me.lstConnectionInfo.Items.Count > 300 Then
        lstConnectionInfo.Items.RemoveAt(0)
      End If
      Me.lstConnectionInfo.Items.Add(Now.ToString() & " | " & ControlChars.Tab & sMessage)
      lstConnectionInfo.SelectedIndex = lstConnectionInfo.Items.Count - 1
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try

  End Sub

  'This is triggered only when a DialUP is needed while the application is offline
#Region "Stayconnected Events"
  Private Sub StayCon_BeginDial() Handles StayCon.BeginDial
    Try
      ' Each request creates a new dialer, which dials the entry named by FTPDialup using the
      ' handle given to StayCon.
      Dim oDialup As New clsDialup
      oDialup.Dial(StayCon.MyHandle, FTPDialup)
      oDialup = Nothing
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  'Triggered if the Host is now reachable
  Private Sub StayCon_HostIsReacheableChanged(ByVal State As Boolean) Handles StayCon.HostIsReacheableChanged
    Try
      ' Image 1 is shown when the host is reachable and image 0 when it is not, the same mapping
      ' UpdateReacheable uses.
      If State = True Then
        lblReachable.Image = ImageList1.Images(1)
      Else
        lblReachable.Image = ImageList1.Images(0)
      End If
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  'Triggered by modStayConnected whenever the RASState changes
  Private Sub StayCon_RASStateChanged(ByVal State As clsStayConnected.enuRRASState) Handles StayCon.RASStateChanged
    Try
      Select Case State
        ' Connected and not connected use images 1 and 0, and both transition states share image
        ' 2.
        Case clsStayConnected.enuRRASState.Connected
          lblDialup.Image = ImageList1.Images(1)
        Case clsStayConnected.enuRRASState.NotConnected
          lblDialup.Image = ImageList1.Images(0)
        Case clsStayConnected.enuRRASState.Connecting, clsStayConnected.enuRRASState.Disconnecting
          lblDialup.Image = ImageList1.Images(2)

      End Select
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub
#End Region


#Region "Connect/Disconnect"
  Public Sub Connect()
    Try
      ' AppTransfertIsStarted is what keeps both timers running; cmdStop and Closing clear it.
      modVariables.AppTransfertIsStarted = True
      cmdStop.Enabled = True
      'LOADS MENU
      'a check to see if threads are up could be made here.
      mnuFTP.Enabled = False
      If modVariables.SaveToFTP Then
        ' The StayCon worker is started only when FTP is in use.
        StayCon.StartThread()
      End If
      cmdStart.Enabled = False

      ' A 1 ms interval makes the first connect check fire almost at once; the tick handler then
      ' slows itself to 5000 ms.
      TimerConnectTarget.Interval = 1
      TimerConnectTarget.Start()

      ' With FTP off, nothing ever sets FTPCanSend, so the send timer is started here. With FTP
      ' on, it waits for TimerProcess to see FTPCanSend.
      If modVariables.SaveLocally And Not modVariables.SaveToFTP Then

        TimerSend.Interval = 1
        TimerSend.Start()
      End If

    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  ''' <summary>
  ''' Each step has its own Try, so one failure does not skip the next. In the FTP branch threadSend
  ''' may be Nothing, and the resulting exception is swallowed.
  ''' </summary>
  Public Sub Disconnect()
    Try


      If modVariables.SaveToFTP Then
        Try
          If xftp.Busy Then
            xftp.Abort()

          End If
        Catch ex As Xceed.Ftp.FtpInternalException
        Catch ex As Exception
        End Try
        Try
          If threadSend.IsAlive Then
            threadSend.Abort()
          End If
        Catch ex2 As Exception
        End Try
        Try
          xftp.Disconnect()

        Catch ex As Xceed.Ftp.FtpInternalException
        Catch ex As Exception
        End Try
      Else
        If threadSend IsNot Nothing AndAlso threadSend.IsAlive Then
          threadSend.Abort()
        End If
      End If
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub
#End Region


#Region "Camera"
  Private Sub TakePicture()

    Dim bSaved As Boolean
    Dim img As Bitmap

    Try
      ' Creates the picture folder if it is missing, so the snapshot below has a place to be
      ' written.
      If Not Directory.Exists(modVariables.LocalDir) Then
        MkDir(modVariables.LocalDir)
      End If


      Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"Processing images..."})

      ' With LocalDir "c:\MiviVioPictures" this gives
      ' "c:\MiviVioPictures\picYYYY-MM-DD_HHhMMmSSs", without an extension.
      TimeStamp = Path.Combine(LocalDir, "pic" & Now.Year & "-" & AddLeadingZero(CStr(Now.Month), 2) & "-" & AddLeadingZero(CStr(Now.Day), 2) & "_" & AddLeadingZero(CStr(Now.Hour), 2) & "h" & AddLeadingZero(CStr(Now.Minute), 2) & "m" & AddLeadingZero(CStr(Now.Second), 2) & "s")
      ' Take Snapshot 
      bSaved = capFileSaveDIB(hHwnd, TimeStamp & ".bmp")

      Try
        ' The BMP written by capFileSaveDIB is loaded and saved again as a JPEG beside it.
        ' Disposing the image releases its lock on the BMP file, which lets SubThreadSend delete
        ' it.
        img = CType(Image.FromFile(TimeStamp & ".bmp"), Bitmap)
        img.Save(TimeStamp & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
        img.Dispose()
        img = Nothing
        ' bSaved only chooses which message is shown; the JPEG conversion above has already run on
        ' whatever BMP exists under this name.
        If bSaved Then
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"Picture captured"})
        Else
          Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"Not ready, skipping this frame..."})
        End If

      Catch ex As Exception
        ' img is Nothing here unless FromFile succeeded before the failure.
        If img IsNot Nothing Then img.Dispose()
        Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {ex.Message})
      End Try

    Catch ex As Exception
      Try
        Me.Invoke(New UpdateProgressDelegate(AddressOf UpdateProgress), New Object() {"A problem has occured with CAPTURE: " & ex.Message})
      Catch ex2 As Exception
        AppendToErrorLog(ex2.Message & Environment.NewLine & ex2.StackTrace)
      End Try

    End Try
  End Sub
#End Region

  ''' <summary>
  ''' Inside this class, this method takes precedence over the module function of the same name.
  ''' While dialup is connected it hangs up every RAS entry and reads the connection state again;
  ''' once publicRasConnected reads False it calls itself again to read the LAN route.
  ''' </summary>
  Private Sub GetDefaultGateway()
    Dim c As clsRoutePrint
    Dim MyRasEntries() As RASENTRYNAME
    Dim i As Integer

    Try
      c = New clsRoutePrint
      ' A Nothing IPGateway is reported as no LAN default gateway found.
      MyRoute = c.GetRoute()
      If Not publicRasConnected Then
        If MyRoute.IPGateway Is Nothing Then
          DisplayMessage("LAN Default Gateway not found, " & Application.ProductName & " will not be able to automatically switch to the LAN")
        Else
          DisplayMessage("LAN Default Gateway found: " & MyRoute.IPGateway)
        End If
      Else
        DisplayMessage("LAN Default Gateway not found, dialup is connected !")
        DisplayMessage("Try to Hang-up dialup...")
        MyRasEntries = GetRasEntries()
        ' Each RAS entry is hung up by running rasphone with -h and the entry name in quotes. Any
        ' quotes inside the name are removed so the name stays one argument; for example, an entry
        ' named My "Net" becomes -h "My Net".
        For i = 0 To UBound(MyRasEntries)
          Try
            Dim psi As New ProcessStartInfo()
            psi.FileName = Environment.SystemDirectory & "\rasphone.exe"
            psi.Arguments = "-h """ & Replace(MyRasEntries(i).EntryName, """", "") & """"
            psi.WorkingDirectory = ""
            psi.WindowStyle = ProcessWindowStyle.Hidden 'Use the window style .Maximized, .Minimized, .Normal, .Hidden...
            Dim p As Process = Process.Start(psi) 'Start the process
            ' Waiting for each rasphone process makes the hang-ups run one after another, all
            ' finishing before the state is checked again.
            p.WaitForExit()
            p.Dispose()
          Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
          End Try
        Next
        ' If the state still reads connected after the hang-ups, nothing more is tried and no
        ' gateway is reported.
        publicRasConnected = New clsDialup().RasConnected()
        If Not publicRasConnected Then GetDefaultGateway()
      End If
      c = Nothing
    Catch ex As Exception
      AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
    End Try
  End Sub

  Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
    ' Only resets the dialup icon to the not-connected image 0.
    lblDialup.Image = ImageList1.Images(0)
  End Sub
End Class
