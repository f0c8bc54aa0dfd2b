Option Explicit On
Imports System.Runtime.InteropServices
Partial Public Module modCapture

  ''' <summary>
  ''' Creates the Video for Windows capture window. A VB Declare with no charset marshals strings as
  ''' ANSI, which matches the "A" entry point.
  ''' </summary>
  Declare Function capCreateCaptureWindowA Lib "avicap32.dll" (ByVal lpszWindowName As String, ByVal dwStyle As Int32, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hWnd As IntPtr, ByVal nID As Integer) As IntPtr
  ''' <summary>
  ''' This overload sends an integer lParam. It is used for the capture messages that take a flag or
  ''' a driver index.
  ''' </summary>
  Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWndl As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
  ''' <summary>
  ''' This overload marshals lParam as an ANSI string pointer. It is for the capture messages whose
  ''' lParam is a file name.
  ''' </summary>
  Declare Ansi Function SendMessageString Lib "user32.dll" Alias "SendMessageA" (ByVal hWndl As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
  Declare Function DestroyWindow Lib "user32" (ByVal hndw As IntPtr) As Boolean
  Declare Function GetClientRect Lib "user32" (ByVal hWnd As IntPtr, ByRef lpRect As CAPDRIVERCAPS) As Boolean
  Declare Function GetClientRectAPI Lib "user32" Alias "GetClientRectAPI" (ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
  Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
  Declare Function capGetVideoFormat Lib "avicap32.dll" (ByVal hWnd As IntPtr, ByVal psVideoFormat As IntPtr, ByVal wSize As Integer) As Integer
  ''' <summary>
  ''' Fills caller-supplied ANSI buffers. Each buffer must already hold at least cbName or cbVer
  ''' characters. Returns False when no driver is installed at wDriver.
  ''' </summary>
  Declare Ansi Function capGetDriverDescriptionA Lib "avicap32.dll" (ByVal wDriver As Integer, ByVal lpszName As String, ByVal cbName As Integer, ByVal lpszVer As String, ByVal cbVer As Integer) As Boolean

#Region "StructsEtc"
  Public Const GWL_EXSTYLE As Integer = -20
  Public Const WS_EX_TOPMOST As Integer = &H8
  Public Const HWND_TOPMOST As Integer = -1
  Public Const HWND_NOTOPMOST As Integer = -2
  Public Const SWP_NOSIZE As Integer = &H1
  Public Const SWP_NOMOVE As Integer = &H2
  Public Const SW_SHOW As Integer = 5
  Public Const WS_CHILD As Long = &H40000000
  Public Const WS_VISIBLE As Long = &H10000000
  Public Const SWP_NOZORDER As Integer = &H4

  Public Structure RECT
    Dim Left As Integer
    Dim Top As Integer
    Dim Right As Integer
    Dim Bottom As Integer
  End Structure


#End Region


#Region "Messages"
  ''' <summary>
  ''' The capture messages are offsets from &amp;H400 (WM_USER). The S suffix makes it a Short,
  ''' which widens to Integer; for example WM_CAP_DRIVER_CONNECT = 1024 + 10 = 1034.
  ''' </summary>
  Public Const WM_CAP As Integer = &H400S
  Public Const WM_CAP_DRIVER_CONNECT As Integer = WM_CAP + 10
  Public Const WM_CAP_DRIVER_DISCONNECT As Integer = WM_CAP + 11
  Public Const WM_CAP_CONNECT As Integer = WM_CAP + 22
  Public Const WM_CAP_DISCONNECT As Integer = WM_CAP + 23
  Public Const WM_CAP_SET_VIDEOFORMAT As Integer = WM_CAP + 45
  Public Const WM_CAP_GET_VIDEOFORMAT As Integer = WM_CAP + 44
  Public Const WM_CAP_DLG_VIDEOFORMAT As Integer = WM_CAP + 41
  Public Const WM_CAP_DLG_VIDEOSOURCE As Integer = WM_CAP + 42
  Public Const WM_CAP_DLG_VIDEODISPLAY As Integer = WM_CAP + 43
  Public Const WM_CAP_GET_CAPSTREAMPTR As Integer = WM_CAP + 1
  Public Const WM_CAP_SET_CALLBACK_ERROR As Integer = WM_CAP + 2S
  Public Const WM_CAP_SET_CALLBACK_STATUS As Integer = WM_CAP + 3S
  Public Const WM_CAP_SET_CALLBACK_YIELD As Integer = WM_CAP + 4S
  Public Const WM_CAP_SET_CALLBACK_FRAME As Integer = WM_CAP + 5S
  Public Const WM_CAP_SET_CALLBACK_VIDEOSTREAM As Integer = WM_CAP + 6S
  Public Const WM_CAP_SET_CALLBACK_WAVESTREAM As Integer = WM_CAP + 7S
  Public Const WM_CAP_SET_CALLBACK_CAPCONTROL As Integer = WM_CAP + 85S
  Public Const WM_CAP_SET_PREVIEW As Integer = WM_CAP + 50
  Public Const WM_CAP_SET_PREVIEWRATE As Integer = WM_CAP + 52
  Public Const WM_CAP_GRAB_FRAME As Integer = WM_CAP + 60
  Public Const WM_CAP_GRAB_FRAME_NOSTOP As Integer = WM_CAP + 61
  Public Const WM_CAP_SEQUENCE As Integer = WM_CAP + 62
  Public Const WM_CAP_SEQUENCE_NOFILE As Integer = WM_CAP + 63
  Public Const WM_CAP_SET_SCALE As Integer = WM_CAP + 53
  Public Const WM_CAP_FILE_SET_CAPTURE_FILEA As Integer = WM_CAP + 20
  Public Const WM_CAP_FILE_SAVEDIBA As Integer = WM_CAP + 25
  Public Const WM_CAP_FILE_OPENA As Integer = WM_CAP + 39
  Public Const WM_CAP_FILE_CLOSEA As Integer = WM_CAP + 40
  Public Const WM_CAP_STOP As Integer = WM_CAP + 68
#End Region
#Region "Constants"
  ''' <summary>
  ''' Same bits as WS_CHILD, but typed Integer so it can be passed to Int32 parameters without
  ''' narrowing from Long.
  ''' </summary>
  Public Const WS_CHILD2 As Integer = &H40000000
#End Region

  'WM_CAP_START + message 
#Region "Constants"
  ''' <summary>
  ''' Equals WS_CHILD Or WS_VISIBLE, with bit &amp;H4000000 also set.
  ''' </summary>
  Public Const PS_SHOW As Integer = &H54000000

#End Region

#Region "structures"

  ''' <summary>
  ''' Passed ByRef to native calls, so field order and field sizes fix the marshalled layout.
  ''' frmMain reads only the fHasDlg* flags, where nonzero means the driver offers that dialog.
  ''' </summary>
  <Serializable()> Public Structure CAPDRIVERCAPS
    Dim uiImageWidth As Integer         'Maximum capture width supported by the capture hardware.
    Dim uiImageHeight As Integer        'Maximum capture height supported by the capture hardware.
    Dim fHasOverlay As Integer          'Does the capture hardware support overlay.
    Dim fHasDlgVideoSource As Integer   'Does the capture driver support a dialog for selecting the video source.
    Dim fHasDlgVideoFormat As Integer   'Does the capture driver support a dialog for choosing the format of captured video.
    Dim fHasDlgVideoDisplay As Integer  'Does the capture driver support a dialog for selecting the video destination rectangle.
    Dim fCaptureInitialized As Integer  'This value is not currently used.
    Dim fDriverSuppliesPalettes As Integer  'Does the capture driver supply palettes for video formats.
    Dim hVideoIn As IntPtr                     'Currently not used. Reserved for future use. Set to zero. 
    Dim hVideoExtIn As IntPtr
    Dim hVideoExtOut As IntPtr                 'Currently not used. Reserved for future use. Set to zero.
  End Structure


  <Serializable()> Public Structure CAPTUREPARMS
    ''' <summary>
    ''' Worked example: 25 fps gives 1000000 / 25 = 40000 microseconds per frame.
    ''' </summary>
    Dim dwRequestMicroSecPerFrame As Integer   ' How fast to capture, expressed in microseconds per frame. To capture at fps frames a second, specify 
    ' 1000000/fps. 
    Dim fMakeUserHitOKToCapture As Integer     ' Selects the variable-rate capture mode. TRUE enables variable-rate capture. By default, the window shows 
    ' a dialog box indicating to the user how to end the capture (for example, press the ESC key). The message box is 
    ' reused when the end of the 
    ' capture is specified with the AVICapSCNPrompt function. 
    'This flag is incompatible with AVICapSCNLive. 
    Dim wPercentDropForError As Integer        ' If AVICapSCNDropIfBusy is set for video capture, this member represents the maximum tolerance for dropped 
    ' buffers, expressed as a percent of the requested rate. For example, to request a capture rate of 15 fps, but to be 
    ' content with a capture rate of 10 fps (one-third the frames can be dropped), specify "wPercentDropForError = 
    ' 33". 
    Dim fYield As Integer                      'If TRUE, the webcam capture runs in its own thread, which increases performance. If you enable this value, your 
    ' application should notify the user that they can press the ESC key to end the capture. 
    Dim dwIndexSize As Integer                 'Maximum number of index entries in an AVI file. If 0, a default value of 108,000 (enough entries for 1 hour of 
    ' video at 30 fps) is used. 
    Dim wChunkGranularity As Integer           ' Obsolete.
    Dim fUsingDOSMemory As Integer             ' Obsolete.
    Dim wNumberOfVideoBuffers As Integer             ' Number of video buffers to be 
    Dim dwBufferSize As Integer                      'Size of the video buffers to be allocated. In most cases this value can be zero, which allows WebcamServer to 
    'compute a reasonable default.
    Dim fCaptureAudio As Integer               'Indicates whether the audio stream will be captured.
    Dim wNumVideoRequested As Integer          'Maximum number of buffers to use while capturing video. If more buffers are used due to thread starvation, a 
    'memory warning message is displayed. If dwBufferSize is zero, this value should also be set to 0, which allows 
    'WebcamServer to compute a default value.
    Dim fCaptureAS As Integer                  'Determines whether audio is recorded with video or played in sync during a preview.
    Dim wNumAudioRequested As Integer          'Number of audio buffers to use while capturing audio.
    Dim vKeyAbort As Integer                   ' Deprecated. 
    Dim fAbortLeftMouse As Integer             'If TRUE, a left mouse button click ends the capture.
    Dim fAbortRightMouse As Integer            'If TRUE, a right mouse button click ends the capture.
    Dim fLimitEnabled As Integer               'Determines whether the capture duration is limited.
    Dim wTimeLimit As Integer                  'Maximum number of seconds to capture when fLimitEnabled is TRUE.
    Dim fMCIControl As Integer                 'Determines whether Video for Windows manages MCI devices.
    Dim fStepMCIDevice As Integer              'Determines whether Video for Windows steps the MCI device.
    Dim dwMCIStartTime As Integer              'Millesimal of a second to advance the start of an MCI device.
    Dim dwMCIStopTime As Integer               'Millesimal of a second to rewind the end of an MCI device.
    Dim fStepCaptureAt2x As Integer            'If TRUE, audio is captured at twice the normal sampling frequency. This value can be used to help achieve 
    'synchronization between the audio and video streams.
    Dim wStepCaptureAverageFrames As Integer   'Number average frames to use in the 2x capture. This capability enables the typical audio synchronization 
    'problem of station- cast video without audio, for which another camera provides the audio.
    Dim dwAudioBufferSize As Integer           'Size of the audio buffers to be allocated. Recommended value is 10 percent of the AudioRate value.
    Dim fDisableWriteCache As Integer          'If TRUE, disable writing the cache.
    Dim AVStreamMaster As Integer              'Obsolete
  End Structure


  ''' <summary>
  ''' Filled by capGetStatus. frmMain sizes the preview form from uiImageWidth and uiImageHeight,
  ''' and treats a zero in either as "no camera".
  ''' </summary>
  <Serializable()> Public Structure CAPSTATUS
    Dim uiImageWidth As Integer                 'Actual width of the image frame being captured.
    Dim uiImageHeight As Integer                'Actual height of the image frame being captured.
    Dim fLiveWindow As Integer                  'TRUE if live mode is currently enabled.
    Dim fOverlayWindow As Integer               'TRUE if overlay mode is currently enabled, indicating that the frame buffer is being captured.
    Dim fScale As Integer                       'TRUE if the window is scaled to the client area.
    Dim ptScroll As AVISystem.POINT             'The X- and Y-offset of where the live video will be displayed. Can be changed by clicking on it with the 
    ' mouse button.
    Dim fUsingDefaultPalette As Integer         'Currently not used.
    Dim fAudioHardware As Integer               'TRUE if audio hardware is available for recording sound.
    Dim fCapFileExists As Integer               'TRUE if the capture file exists.
    Dim dwCurrentVideoFrame As Integer          'Number of video frames captured.
    Dim dwCurrentVideoFramesDropped As Integer  'Number of video frames dropped during capture.
    Dim dwCurrentWaveSamples As Integer         'Number of audio samples captured.
    Dim dwCurrentTimeElapsedMS As Integer       'Number of milliseconds of media captured.
    Dim hPalCurrent As IntPtr                  'Reserved. Do not use.
    Dim fCapturingNow As Integer                'TRUE if a capture is in progress.
    Dim dwReturn As Integer                     'Return value of the last error-handling callback.
    Dim wNumVideoAllocated As Integer           'Number of video buffers allocated.
    Dim wNumAudioAllocated As Integer           'Number of audio buffers allocated.
  End Structure


  <Serializable()> Public Structure CAPINFOCHUNK
    ' This structure is obsolete for Capture.ocx v1.2 and later
    Dim cbSize As Integer        'Size, in bytes, of the structure.
    Dim fccInfoID As Integer         'Unique chunk identifier.
    Dim lpData As Integer           'Pointer to the data specific to the identifier.
    Dim cbData As Integer            'Size, in bytes, of the data.
  End Structure

  <Serializable()> Public Structure CAPSTREAMPTR
    Dim hContainer As IntPtr       'Parent container of this chunk.
    Dim pLIST As IntPtr            'Chunk of type RIFF LIST.
    Dim pLISTAVIX As IntPtr        'Chunk of type RIFF LIST 'AVIX'.
    Dim pMOVI As IntPtr            'Chunk of type RIFF LIST 'movi'.
    Dim cLISTAVIX As Integer       'Integer member in pLISTAVIX.
    Dim pHDR As IntPtr             'AVI file header.
    Dim pSTREAM As IntPtr          'AVI video or audio stream header.
    Dim pStreamFormat As IntPtr    'AVI format chunk.
    Dim pINFO As CAPINFOCHUNK
    Dim InfoChunk As CAPINFOCHUNK  'Chunk of type RIFF INFO.
    Dim pJUNK As IntPtr            'Leading data at the beginning of the capture file.
    Dim pidx1 As IntPtr            'Legacy AVIOLDINDEX pointer (deprecated).
    Dim pidx As IntPtr             'AVIINDEX pointer.
    Dim nIndexSize As Integer      'Number of index entries allocated.
    Dim nIndexNext As Integer      'Next index entry to be written.
    Dim StreamTimes As Integer     'Time since streaming began.
  End Structure

  <Serializable()> Public Structure CAPWAVEHDR
    Dim lpData As Integer
    Dim dwBufferLength As Integer
    Dim dwBytesRecorded As Integer
    Dim dwUser As Integer
    Dim dwFlags As Integer
    Dim dwLoops As Integer
    Dim reserved As Integer
  End Structure


  <Serializable()> Public Structure WAVEHDR
    Dim i As Integer
    Dim dwBufferLength As Integer
    Dim dwBytesRecorded As Integer
    Dim dwUser As Integer
    Dim dwFlags As Integer
    Dim dwLoops As Integer
    Dim reserved As Integer
  End Structure


  <Serializable()> Public Structure CAPSTREAMHEADER
    Dim buffer As CAPWAVEHDR  'Wave buffer.
    Dim hdr As WAVEHDR
    Dim cntCapStreamList As Integer 'Currently not used.
    Dim timeLastCapture As Integer  'Time at which the last audio or video file property was written to the file.
    Dim cbVideoFormatAlloc As Integer   'Number of bytes allocated for video format buffers.
    Dim pVideoFormat As Object          'BITMAPINFO buffer.
    Dim cbWaveFormatAlloc As Integer    'Number of bytes allocated for audio format buffers.
    Dim pWaveFormat As Integer          'WAVEFORMATEX buffer.
    Dim cbStreamNameAlloc As Integer    'Number of bytes allocated for a stream name buffer.
    Dim StreamName As String         'Type of stream.
    Dim cbIcmCompressBufferAlloc As Integer 'Number of bytes allocated for the ICM buffer.
    Dim IcmCompressBuffer As Integer           'ICM buffer.
    Dim PFD As WAVEFORMATEX
    Dim pWavePrepareFormat As IntPtr  'PCMWAVEFORMAT buffer.
    Dim pCaptureHeader As IntPtr      'CAPTUREPARMS buffer.
  End Structure

  <Serializable()> Public Structure AUDIOHDR
    Dim wHeaderLength As Integer
    Dim wBytesPerSec As Integer
    Dim wNumChannels As Integer
    Dim wNumSamples As Integer
    Dim wBitsPerSample As Integer
    Dim bCallLevel As Integer
  End Structure

  <Serializable()> Public Structure WAVEFORMATEX 'As PCMWAVEFORMAT 
    Dim wFormatTag As Integer
    Dim nChannels As Integer
    Dim nSamplesPerSec As Integer
    Dim nAvgBytesPerSec As Integer
    Dim nBlockAlign As Integer
    Dim wBitsPerSample As Integer
    Dim cbSize As Integer
  End Structure

  <Serializable()> Public Structure ctlStatus
    Dim V As Integer
  End Structure

  Public Delegate Sub ErrorCallbackProc(ByVal hWnd As IntPtr, _
        ByVal nErrID As Integer, ByVal lpMsg As String)

#End Region

  ''' <summary>
  ''' Module fields are shared by every caller in the process. There is one capture window and one
  ''' selected device at a time.
  ''' </summary>
  Private lpCaptureParam As New CAPTUREPARMS
  Public lpThisCapDevice As Integer
  Private MyIcon As System.Drawing.Icon
  Public Declare Function DrawIcon Lib "user32.dll" (ByVal hDC As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal hIcon As IntPtr) As Integer
  Private RetVal As Integer
  ''' <summary>
  ''' Set by InitialiseCapDevice. AddScrollLock must not run before that, or MainPB is Nothing.
  ''' </summary>
  Private MainPB As System.Windows.Forms.PictureBox
  Private SaveFileName As String

  ''' <summary>
  ''' Raises MainPB to the topmost Z-order. NOMOVE and NOSIZE make SetWindowPos ignore the zero
  ''' position and size arguments. Always returns True, whatever SetWindowPos reports.
  ''' </summary>
  Function AddScrollLock() As Boolean
    ' Add TOPMOST
    SetWindowPos(MainPB.Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
    Return True
  End Function

  Declare Function SetWindowPos Lib "user32" (ByVal hndw As IntPtr, ByVal hndl As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal CX As Integer, ByVal CY As Integer, ByVal wFlags As Integer) As Boolean

  ''' <summary>
  ''' Fills ComboDR with the descriptions of installed capture drivers and remembers PBox as the
  ''' preview host. SetDevice treats the combo position as the driver index, so the two only match
  ''' when the found drivers are numbered from 0 without gaps.
  ''' </summary>
  Public Sub InitialiseCapDevice(ByVal ComboDR As System.Windows.Forms.ToolStripComboBox, ByVal PBox As PictureBox)

    Dim lpzCapName As String

    ' Initialise webcam for capture
    MainPB = PBox
    ' The 80-character buffers must be at least as long as the 80 passed as cbName and cbVer
    ' below, or the driver could write past them.
    Dim strName As New String(Chr(0), 80)
    Dim strVer As New String(Chr(0), 80)
    ' This local RetVal hides the module-level RetVal.
    Dim RetVal, I As Integer

    ' Initialise webcam for capture
    For I = 0 To 20
      RetVal = capGetDriverDescriptionA(I, strName, 80, strVer, 80)
      ' The Boolean result converts to -1 or 0, so any nonzero value means a driver was found.
      If RetVal Then
        lpzCapName = TrimNull(strName)
        ComboDR.Items.Add(lpzCapName)
      End If
    Next I
    If ComboDR.Items.Count > 0 Then
      ' This raises SelectedIndexChanged. frmMain's handler starts with OldIndex 0, so selecting
      ' index 0 here does not trigger a reconnect.
      ComboDR.SelectedIndex = 0
    End If

  End Sub


  ''' <summary>
  ''' lpThisCapDevice starts at 0, and SetDevice and ShowCapturePreview overwrite it. The disconnect
  ''' is therefore sent unless something has set it to -1.
  ''' </summary>
  Public Sub CloseCapDevice()
    'the selected value Is the index
    If lpThisCapDevice <> -1 Then
      SendMessage(hHwnd, WM_CAP_DISCONNECT, 0, 0)
      DestroyWindow(hHwnd)
    End If
  End Sub
  ''' <summary>
  ''' Cuts the string at the first Chr(0), as left by native buffers. InStr is 1-based, hence nPos -
  ''' 1. For example, "Cam" &amp; Chr(0) gives nPos 4 and Substring(0, 3) = "Cam". A string with no
  ''' null, including "", is returned unchanged.
  ''' </summary>
  Private Function TrimNull(ByVal StrIn As String) As String

    Dim nPos As Integer

    ' Trim the null characters from the input string
    nPos = InStr(StrIn, Chr(0))
    If nPos > 0 Then
      TrimNull = StrIn.Substring(0, nPos - 1)
    Else
      TrimNull = StrIn
    End If

  End Function

#Region "AVI"

#Region "Structures"

  <Serializable()> Public Structure ICONINFO
    Public fIcon As Integer
    Public xHotspot As Integer
    Public yHotspot As Integer
    Public hbmMask As IntPtr
    Public hbmColor As IntPtr
  End Structure

  <Serializable()> Public Structure POINTAPI
    Public x As Integer
    Public Y As Integer
  End Structure

#End Region

#Region "functions"

#End Region

#End Region


#Region "Capture Functions"
  ''' <summary>
  ''' Connects driver CapIndex to hHwnd and, on success, turns preview on. The index is recorded
  ''' before the connect attempt, so it stays recorded even when the connect fails.
  ''' </summary>
  Public Function SetDevice(ByVal CapIndex As Integer) As Boolean
    Dim RetVal As Integer
    lpThisCapDevice = CapIndex
    ' Connect the webcam driver to the window
    RetVal = SendMessage(hHwnd, WM_CAP_DRIVER_CONNECT, CapIndex, 0)
    If RetVal Then
      ' Initialise the New driver
      SendMessage(hHwnd, WM_CAP_SET_PREVIEW, -1, 0) 'preview
      Return True
    Else : Return False
    End If
  End Function

#End Region

  ''' <summary>
  ''' This handle is separate from hHwnd. Only setCallbackOnError uses it, and it stays IntPtr.Zero
  ''' until something assigns it.
  ''' </summary>
  Public hCapHWnd As IntPtr = IntPtr.Zero
  Private lCapParent As Integer = 0


#Region "modCapture Variables"

  ''' <summary>
  ''' A flag to the error callback.
  ''' </summary>
  Public BaseTmp As Boolean = False

  ''' <summary>
  ''' The result of the last operation, true if it succeeded, false otherwise.
  ''' </summary>
  Public lpLastStatus As Boolean = False

#End Region

#Region "Dialog Boxes"

  Public Declare Function capDriverConnect Lib "avicap32.dll" _
(ByVal lwnd As IntPtr, ByVal i As Integer) As Boolean
  Declare Function capDriverDisconnect Lib "AVICAP32.DLL" (ByVal lwnd As IntPtr) As Boolean

  Declare Function capCreateCaptureWindow _
  Lib "avicap32.dll" Alias "capCreateCaptureWindowA" _
  (ByVal lpszWindowName As String, _
  ByVal dwStyle As Integer, _
  ByVal x As Integer, _
  ByVal y As Integer, _
  ByVal nWidth As Integer, _
  ByVal nHeight As Integer, _
  ByVal hWndParent As System.IntPtr, _
  ByVal nID As Integer) As System.IntPtr

  Declare Function capGetStatus Lib "avicap32.dll" (ByVal hWnd As IntPtr, ByRef lpStatus As CAPSTATUS) As Boolean
  Declare Function capGetDLG Lib "avicap32.dll" (ByVal hWnd As IntPtr, ByRef lpdrvcaps As CAPDRIVERCAPS) As Boolean
  Declare Function capDlgVideoSource Lib "avicap32.dll" Alias "capDlgVideoSource" (ByVal hWnd As IntPtr) As Boolean

  Declare Function capSetCallBackOnError _
  Lib "avicap32.dll" _
  (ByVal hWnd As IntPtr, ByVal fpProc As Object) As Boolean

  Declare Function capSetCallbackOnStatus _
    Lib "avicap32.dll" _
  (ByVal hWnd As IntPtr, ByVal fpProc As Object) As Boolean

  Declare Function capSetCallbackOnYield _
    Lib "avicap32.dll" _
    (ByVal hWnd As IntPtr, ByVal fpProc As Object) As Boolean

  Declare Function capSetCallbackOnFrame _
  Lib "avicap32.dll" _
  (ByVal hWnd As IntPtr, ByVal fpProc As Object) As Boolean

  Declare Function capSetCallbackOnVideoStream _
    Lib "avicap32.dll" _
    (ByVal hWnd As IntPtr, ByVal fpProc As Object) As Boolean

  Declare Function capSetCallbackOnWaveStream _
    Lib "avicap32.dll" _
    (ByVal hWnd As IntPtr, ByVal fpProc As Object) As Boolean

  Declare Function capSetCallbackOnCapControl _
    Lib "avicap32.dll" _
    (ByVal hWnd As IntPtr, ByVal fpProc As Object) As Boolean

#End Region


#Region "Link Windows Dialog to Form or Class"
  Declare Function capDlgVideoFormat Lib "avicap32.dll" Alias "capDlgVideoFormat" (ByVal hWnd As IntPtr) As Boolean
  Declare Function capGetVideoFormat Lib "avicap32.dll" Alias "capGetVideoFormat" (ByVal hWnd As IntPtr, ByVal lpBmpFormat As Object, ByVal uiSize As Int32) As Int32

#End Region

  ''' <summary>
  ''' Connects a driver to hHwnd and enables preview. Returns False when the driver refuses the
  ''' connection.
  ''' </summary>
  Public Function ShowCapturePreview() As Boolean
    Dim RetVal As Integer
    ' This overwrites the index SetDevice recorded, so the connect below always uses driver index
    ' 0.
    lpThisCapDevice = 0
    If lpThisCapDevice < 0 Then
      If Not ShowCapturePreview Then
        Return False
      End If
    End If
    ' Connect the webcam driver to our window
    RetVal = SendMessage(hHwnd, WM_CAP_DRIVER_CONNECT, lpThisCapDevice, 0)
    If RetVal Then
      ' Initialise the driver
      SendMessage(hHwnd, WM_CAP_SET_PREVIEW, -1, 0)
    Else : Return False
    End If
  End Function

  ''' <summary>
  ''' Registers fpProc as the error callback on hCapHWnd, not hHwnd. The result is kept in BaseTmp
  ''' as well as being returned. Only one error callback per window can be registered at a time.
  ''' </summary>
  Function setCallbackOnError(ByVal fpProc As Object) As Boolean

    ' Sets an error callback Function. The codesite will be notified of
    ' errors through this callback.
    ' Setting fpProc to 0 disables the error callback. Only one callback
    ' per window Is possible at a time.
    BaseTmp = capSetCallBackOnError(hCapHWnd, fpProc)

    Return BaseTmp


  End Function

End Module
