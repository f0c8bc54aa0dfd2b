Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Friend Module modCapture
    'Capture API constants
    Private Const WS_CHILD As Integer = &H40000000
    Private Const WS_VISIBLE As Integer = &H10000000
    Private Const SWP_NOMOVE As Short = &H2S
    Private Const SWP_NOSIZE As Short = 1
    Private Const SWP_NOZORDER As Short = &H4S
    Private Const HWND_BOTTOM As Short = 1

    Public Const WM_USER As Integer = &H400S
    Public Const WM_CAP_START As Integer = WM_USER
    Public Const WM_CAP_GET_CAPSTREAMPTR As Integer = WM_CAP_START + 1
    Public Const WM_CAP_SET_CALLBACK_ERROR As Integer = WM_CAP_START + 2
    Public Const WM_CAP_SET_CALLBACK_STATUS As Integer = WM_CAP_START + 3
    Public Const WM_CAP_SET_CALLBACK_YIELD As Integer = WM_CAP_START + 4
    Public Const WM_CAP_SET_CALLBACK_FRAME As Integer = WM_CAP_START + 5
    Public Const WM_CAP_SET_CALLBACK_VIDEOSTREAM As Integer = WM_CAP_START + 6
    Public Const WM_CAP_SET_CALLBACK_WAVESTREAM As Integer = WM_CAP_START + 7
    Public Const WM_CAP_GET_USER_DATA As Integer = WM_CAP_START + 8
    Public Const WM_CAP_SET_USER_DATA As Integer = WM_CAP_START + 9

    Public Const WM_CAP_DRIVER_CONNECT As Integer = WM_CAP_START + 10
    Public Const WM_CAP_DRIVER_DISCONNECT As Integer = WM_CAP_START + 11
    Public Const WM_CAP_DRIVER_GET_NAME As Integer = WM_CAP_START + 12
    Public Const WM_CAP_DRIVER_GET_VERSION As Integer = WM_CAP_START + 13
    Public Const WM_CAP_DRIVER_GET_CAPS As Integer = WM_CAP_START + 14

    Public Const WM_CAP_FILE_SET_CAPTURE_FILE As Integer = WM_CAP_START + 20
    Public Const WM_CAP_FILE_GET_CAPTURE_FILE As Integer = WM_CAP_START + 21
    Public Const WM_CAP_FILE_ALLOCATE As Integer = WM_CAP_START + 22
    Public Const WM_CAP_FILE_SAVEAS As Integer = WM_CAP_START + 23
    Public Const WM_CAP_FILE_SET_INFOCHUNK As Integer = WM_CAP_START + 24
    Public Const WM_CAP_FILE_SAVEDIB As Integer = WM_CAP_START + 25

    Public Const WM_CAP_EDIT_COPY As Integer = WM_CAP_START + 30

    Public Const WM_CAP_SET_AUDIOFORMAT As Integer = WM_CAP_START + 35
    Public Const WM_CAP_GET_AUDIOFORMAT As Integer = WM_CAP_START + 36

    Public Const WM_CAP_DLG_VIDEOFORMAT As Integer = WM_CAP_START + 41
    Public Const WM_CAP_DLG_VIDEOSOURCE As Integer = WM_CAP_START + 42
    Public Const WM_CAP_DLG_VIDEODISPLAY As Integer = WM_CAP_START + 43
    Public Const WM_CAP_GET_VIDEOFORMAT As Integer = WM_CAP_START + 44
    Public Const WM_CAP_SET_VIDEOFORMAT As Integer = WM_CAP_START + 45
    Public Const WM_CAP_DLG_VIDEOCOMPRESSION As Integer = WM_CAP_START + 46

    Public Const WM_CAP_SET_PREVIEW As Integer = WM_CAP_START + 50
    Public Const WM_CAP_SET_OVERLAY As Integer = WM_CAP_START + 51
    Public Const WM_CAP_SET_PREVIEWRATE As Integer = WM_CAP_START + 52
    Public Const WM_CAP_SET_SCALE As Integer = WM_CAP_START + 53
    Public Const WM_CAP_GET_STATUS As Integer = WM_CAP_START + 54
    Public Const WM_CAP_SET_SCROLL As Integer = WM_CAP_START + 55

    Public Const WM_CAP_GRAB_FRAME As Integer = WM_CAP_START + 60
    Public Const WM_CAP_GRAB_FRAME_NOSTOP As Integer = WM_CAP_START + 61

    Public Const WM_CAP_SEQUENCE As Integer = WM_CAP_START + 62
    Public Const WM_CAP_SEQUENCE_NOFILE As Integer = WM_CAP_START + 63
    Public Const WM_CAP_SET_SEQUENCE_SETUP As Integer = WM_CAP_START + 64
    Public Const WM_CAP_GET_SEQUENCE_SETUP As Integer = WM_CAP_START + 65
    Public Const WM_CAP_SET_MCI_DEVICE As Integer = WM_CAP_START + 66
    Public Const WM_CAP_GET_MCI_DEVICE As Integer = WM_CAP_START + 67
    Public Const WM_CAP_STOP As Integer = WM_CAP_START + 68
    Public Const WM_CAP_ABORT As Integer = WM_CAP_START + 69

    Public Const WM_CAP_SINGLE_FRAME_OPEN As Integer = WM_CAP_START + 70
    Public Const WM_CAP_SINGLE_FRAME_CLOSE As Integer = WM_CAP_START + 71
    Public Const WM_CAP_SINGLE_FRAME As Integer = WM_CAP_START + 72

    Public Const WM_CAP_PAL_OPEN As Integer = WM_CAP_START + 80
    Public Const WM_CAP_PAL_SAVE As Integer = WM_CAP_START + 81
    Public Const WM_CAP_PAL_PASTE As Integer = WM_CAP_START + 82
    Public Const WM_CAP_PAL_AUTOCREATE As Integer = WM_CAP_START + 83
    Public Const WM_CAP_PAL_MANUALCREATE As Integer = WM_CAP_START + 84

    ' Following added post VFW 1.1 

    Public Const WM_CAP_SET_CALLBACK_CAPCONTROL As Integer = WM_CAP_START + 85

    Public Const WM_CAP_END As Integer = WM_CAP_SET_CALLBACK_CAPCONTROL


    'Key APIs
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Object) As Integer
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As CAPSTATUS) As Boolean
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As CAPDRIVERCAPS) As Boolean
    Private Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Long
    Public Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function DestroyWindow Lib "user32" (ByVal hndw As Integer) As Boolean
    Private Declare Function capCreateCaptureWindowA Lib "avicap32.dll" (ByVal lpszWindowName As String, ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hWndParent As Integer, ByVal nID As Integer) As Integer
    Private Declare Function capGetDriverDescriptionA Lib "avicap32.dll" (ByVal wDriver As Short, ByVal lpszName As String, ByVal cbName As Integer, ByVal lpszVer As String, ByVal cbVer As Integer) As Boolean

    'Dialog Boxes
    'frmCamera - this where all capture occurs
    Public Structure CAPDRIVERCAPS
        Dim wDeviceIndex As Integer
        Dim fHasOverlay As Integer
        Dim fHasDlgVideoSource As Integer
        Dim fHasDlgVideoFormat As Integer
        Dim fHasDlgVideoDisplay As Integer
        Dim fCaptureInitialized As Integer
        Dim fDriverSuppliesPalettes As Integer
        Dim hVideoIn As Integer
        Dim hVideoOut As Integer
        Dim hVideoExtIn As Integer
        Dim hVideoExtOut As Integer
    End Structure
    Public Structure CAPSTATUS
        Dim uiImageWidth As Integer
        Dim uiImageHeight As Integer
        Dim fLiveWindow As Integer
        Dim fOverlayWindow As Integer
        Dim fScale As Integer
        Dim ptScroll As ppoint
        Dim fUsingDefaultPalette As Integer
        Dim fAudioHardware As Integer
        Dim fCapFileExists As Integer
        Dim dwCurrentVideoFrame As Integer
        Dim dwCurrentVideoFramesDropped As Integer
        Dim dwCurrentWaveSamples As Integer
        Dim dwCurrentTimeElapsedMS As Integer
        Dim hPalCurrent As Integer
        Dim fCapturingNow As Integer
        Dim dwReturn As Integer
        Dim wNumVideoAllocated As Integer
        Dim wNumAudioAllocated As Integer
    End Structure
    Public Structure ppoint
        Dim X As Integer
        Dim Y As Integer
    End Structure
    Public frmCamera As New frmCamera
    Dim iDevice As Integer = 0                                              'Current device ID
    Friend hHwnd As Integer
    Dim MyPictureCamera As PictureBox
    Dim lstDevices As ToolStripComboBox

    'Load only those capture devices
    Private Sub LoadDeviceList()
        Dim bReturn As Boolean
        Try
            Dim dvcName As String = Space(100)                              'Make space for data
            Dim dvcVersion As String = Space(100)                           'Make space for data
            Dim x As Integer = 0
            Do
                bReturn = capGetDriverDescriptionA(x, dvcName, 100, dvcVersion, 100)
                If bReturn Then lstDevices.Items.Add(dvcName.Trim)          'Add the device to the list box
                x += 1
            Loop While bReturn = True
            If lstDevices.SelectedIndex = -1 And lstDevices.Items.Count > 0 Then lstDevices.SelectedIndex = 0
        Catch ex As Exception
            ' no capture devices to use
        End Try

    End Sub
    Private Function OpenPreviewWindow() As String                          'Load preview window, (True - Open preview window)
        Dim bStatus As Boolean
        Dim iTop, iLeft, iHeight, iWidth As Integer
        Try
            iTop = MyPictureCamera.Height
            iLeft = MyPictureCamera.Width
            iWidth = 640                                                    'Size of window
            iHeight = 480
            hHwnd = capCreateCaptureWindowA(iDevice, WS_VISIBLE Or WS_CHILD, 0, 0, iWidth, iHeight, MyPictureCamera.Handle.ToInt32, 0)                                                           'Open the capture window
            bStatus = SendMessage(hHwnd, WM_CAP_DRIVER_CONNECT, iDevice, 0) 'Connect to the device

            If bStatus Then
                SendMessage(hHwnd, WM_CAP_SET_SCALE, 0, 0)                  'Scale our data to fit the window
                SendMessage(hHwnd, WM_CAP_SET_PREVIEWRATE, 40, 0)           'Set the preview rate
                SendMessage(hHwnd, WM_CAP_SET_PREVIEW, True, 0)             'Turn on preview mode
            Else
                DestroyWindow(hHwnd)
            End If
            Return ""
        Catch ex As Exception
            Return "Err from OpenPreviewWindow: " & ex.Message
        End Try
    End Function
    Private Sub ClosePreviewWindow()                                        'Reset our environment

        Try
            SendMessage(hHwnd, WM_CAP_DRIVER_DISCONNECT, iDevice, 0)            'Disconnect from the device
            DestroyWindow(hHwnd)                                            'Close the window
        Catch ex As Exception

        End Try

    End Sub
    Public Sub InitialiseCapDevice(ByVal comboBoxDevices As ToolStripComboBox, ByVal pictureboxCapture As PictureBox)
        Try
            Static bFirstTime As Boolean = True
            MyPictureCamera = pictureboxCapture
            lstDevices = comboBoxDevices
            If bFirstTime Then
                bFirstTime = False
                LoadDeviceList()
            End If
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try


    End Sub
    Public Sub SetDevice(ByVal iDeviceID As Integer)
        iDevice = iDeviceID
    End Sub
    Public Sub ShowCapturePreview()
        Dim strError As String
        strError = OpenPreviewWindow()
        If strError = "" Then
            ' ok
        Else
            MsgBox(strError)
            AppendToErrorLog(strError)
        End If
    End Sub
    Public Sub CloseCapDevice()
        Try
            ClosePreviewWindow()
            MyPictureCamera = Nothing
            lstDevices = Nothing
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Sub
    Public Function capDlgVideoFormat(ByVal lwnd As Long) As Boolean
        'Sets the format of the video data that is captured by
        'the capture window. Format is dependant on type of
        'digitising hardware being used. Dialog may vary depending
        'on the hardware and is not part of the VfW spec.
        Try
            capDlgVideoFormat = SendMessage(lwnd, WM_CAP_DLG_VIDEOFORMAT, 0, 0)
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capDlgVideoDisplay(ByVal lwnd As Long) As Boolean
        'Displays the dialog that allows the user to specify the
        'characteristics of the display image (contrast, brightness etc)
        'This dialog may vary with hardware and is not part of the VfW spec.
        Try
            capDlgVideoDisplay = SendMessage(lwnd, WM_CAP_DLG_VIDEODISPLAY, 0, 0)
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capDlgVideoSource(ByVal lwnd As Long) As Boolean
        'Displays a dialog that allows the user to specify the characteristics
        'of the digitising hardware. This dialog varies with hardware and is not
        'part of the VfW spec.
        Try
            capDlgVideoSource = SendMessage(lwnd, WM_CAP_DLG_VIDEOSOURCE, 0, 0)
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capFileSaveDIB(ByVal lwnd As Long, ByVal szName As String) As Boolean
        'szName paramter points to a null terminated string specifying the filename for the bitmap
        'file in which the DIB that was last captured will be saved
        Dim bStatus As Boolean
        Dim bReturn As Boolean
        Try
            bStatus = SendMessage(lwnd, WM_CAP_GRAB_FRAME, 0, 0)                'Grap a frame
            bReturn = SendMessage(lwnd, WM_CAP_FILE_SAVEDIB, 0, szName)         'Save the dib
            SendMessage(hHwnd, WM_CAP_SET_PREVIEW, True, 0)                     'Turn on preview mode
            If bStatus = False Or bReturn = False Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capOverlay(ByVal lwnd As Long, ByVal f As Boolean) As Boolean
        'This message tells the driver if and how to overlay the video data on the overlay surface. Here are the valid 
        'sub-messages:

        '* temp = SendMessage (hCapWnd, WM_CAP_SET_PREVIEW, False, 0);  /* turn off preview */

        '* stop streaming video via DMA, this will stop the
        '   display of video on the 8514 or VGA display, applications
        '   can detect this message and repaint the window with
        '   any graphics (almost all apps need to do this after stopping
        '   an overlay...
        'temp = SendMessage (hCapWnd, WM_CAP_SET_OVERLAY, False, 0);

        '* resume
        'temp = SendMessage (hCapWnd, WM_CAP_SET_OVERLAY, True, 0)
        Try
            capOverlay = SendMessage(lwnd, WM_CAP_SET_OVERLAY, f, 0)
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capPreviewScale(ByVal hCapWnd As Long, ByVal f As Boolean) As Boolean
        Try
            capPreviewScale = SendMessage(hHwnd, WM_CAP_SET_SCALE, True, 0)         'Scale our data to fit the window
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capPreviewRate(ByVal lwnd As Long, ByVal wMS As Integer) As Boolean
        'Sets the rate, in milliseconds, at which the capture window displays
        'the video data in frames. The windows cannot preview the data faster
        'than the graphics display surface is capable of displaying the data.
        'Note that this API applies only to frames displayed with preview mode enabled.
        '*=================================================================*
        '*  Macro: capPreviewRate                                          *
        '*                                                                 *
        '*      capPreviewRate (                                           *
        '*          HWND hCapWnd,                                          *
        '*          WORD  wMS                                              *
        '*          );                                                     *
        '*                                                                 *
        '*  Return (BOOL):                                                 *
        '*      TRUE if successful, else FALSE.                            *
        '*                                                                 *
        '*  Arguments:                                                     *
        '*      HWND hCapWnd : Window handle of the capture                *
        '*                     window.                                     *
        '*                                                                 *
        '*      WORD wMS : Display interval in milliseconds.               *
        '*                 A value of zero maps to lowest capture          *
        '*                 rate. A value of 1000 is one frame every        *
        '*                 second.                                         *
        '*                                                                 *
        '*  Description:                                                   *
        '*      This message will set the rate, in milliseconds,           *
        '*      at which the capture window displays the video data        *
        '*      in frames. The window cannot preview the data faster       *
        '*      than the graphics display surface is capable of            *
        '*      displaying the data. Note that this message applies        *
        '*      only to frames displayed with preview mode enabled.        *
        '*                                                                 *
        '*  Defined:                                                       *
        '*      WM_CAP_SET_PREVIEWRATE                                     *
        '*                                                                 *
        '*=================================================================*
        Try
            capPreviewRate = SendMessage(lwnd, WM_CAP_SET_PREVIEWRATE, wMS, 0)
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capGetStatus(ByVal lwnd As Long, ByRef s As CAPSTATUS) As Boolean
        Try
            Dim bReturn As Boolean = SendMessage(hHwnd, WM_CAP_GET_STATUS, Marshal.SizeOf(s), s) 'Recover the Capture Window capabilities
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capGetDLG(ByVal lwnd As Long, ByRef s As CAPDRIVERCAPS) As Boolean
        Try
            Dim bReturn As Boolean = SendMessage(hHwnd, WM_CAP_DRIVER_GET_CAPS, Marshal.SizeOf(s), s) 'Recover the Capture Window capabilities
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function VarPtr(ByVal o As Object) As Integer 'Must implement this because .net Marshal class requires strings to be pinned in some of our API calls.
        Try
            Dim hdl As GCHandle = GCHandle.Alloc(o, GCHandleType.Pinned)
            Dim ptr As Integer = hdl.AddrOfPinnedObject   'Obtain the pointer to the string
            hdl.Free()
            Return ptr
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capCaptureSingleFrame(ByVal hCapWnd As Long) As Boolean
        'Directs a capture window to allocate buffers, if needed, and capture a single frame of video.
        Try
            capCaptureSingleFrame = (SendMessageLong(hCapWnd, WM_CAP_SINGLE_FRAME, 0, 0) <> 0)
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function

End Module
