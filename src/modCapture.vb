Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Partial Public Module modCapture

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
  Public Const WM_CAP_CONNECT As Integer = WM_CAP + 10
  Public Const WM_CAP_DISCONNECT As Integer = WM_CAP + 11
  Public Const WM_CAP_FILE_SET_CAPTURE_FILEA As Integer = WM_CAP + 20
  Public Const WM_CAP_FILE_SAVEDIBA As Integer = WM_CAP + 25
  Public Const WM_CAP_FILE_OPENA As Integer = WM_CAP + 39
  Public Const WM_CAP_FILE_CLOSEA As Integer = WM_CAP + 40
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
  ''' Cuts the string at the first Chr(0), as left by native buffers. InStr is 1-based, hence nPos -
  ''' 1. For example, "Cam" &amp; Chr(0) gives nPos 4 and Substring(0, 3) = "Cam". A string with no
  ''' null, including "", is returned unchanged.
  ''' </summary>
  Private Function TrimNull(ByVal StrIn As String) As String

    Dim nPos As Integer

    ' Trim the null characters from the input string
    nPos = InStr(StrIn, ControlChars.NullChar)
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

#End Region

  ''' <summary>
  ''' This handle is separate from hHwnd. Nothing uses it, and it stays IntPtr.Zero until
  ''' something assigns it.
  ''' </summary>
  Public hCapHWnd As IntPtr = IntPtr.Zero
  Private lCapParent As Integer = 0


#Region "modCapture Variables"

  ''' <summary>
  ''' The result of the last setCallbackOnError.
  ''' </summary>
  Public ErrorCallbackSet As Boolean = False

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
  ''' Registers fpProc, the callback's address, as the error callback of the capture window hHwnd.
  ''' The result is kept in ErrorCallbackSet as well as being returned. Only one error callback per
  ''' window can be registered at a time.
  ''' </summary>
  Function setCallbackOnError(ByVal fpProc As Object) As Boolean

    ' Sets an error callback Function. The codesite will be notified of
    ' errors through this callback.
    ' Setting fpProc to 0 disables the error callback. Only one callback
    ' per window Is possible at a time.
    ' capSetCallbackOnError is a macro of the capture header, not a DLL export: it sends
    ' WM_CAP_SET_CALLBACK_ERROR to the capture window.
    ErrorCallbackSet = SendMessage(New IntPtr(hHwnd), WM_CAP_SET_CALLBACK_ERROR, 0, CInt(fpProc))

    Return ErrorCallbackSet


  End Function

    'Capture API constants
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
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As CAPSTATUS) As Boolean
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As CAPDRIVERCAPS) As Boolean
    Private Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Long
    Private Declare Function DestroyWindow Lib "user32" (ByVal hndw As Integer) As Boolean
    ''' <summary>
    ''' Creates the Video for Windows capture window. A VB Declare with no charset marshals strings as
    ''' ANSI, which matches the "A" entry point.
    ''' </summary>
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
                If bReturn Then lstDevices.Items.Add(TrimNull(dvcName))       'Add the device to the list box
                x += 1
            Loop While bReturn = True
            If lstDevices.SelectedIndex = -1 And lstDevices.Items.Count > 0 Then lstDevices.SelectedIndex = 0
        Catch ex As Exception
            ' no capture devices to use
        End Try

    End Sub
    Private Function OpenPreviewWindow() As String                          'Load preview window, (True - Open preview window)
        Dim bStatus As Boolean
        Dim iHeight, iWidth As Integer
        Try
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
            bReturn = SendMessageString(lwnd, WM_CAP_FILE_SAVEDIB, 0, szName)         'Save the dib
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
            SendMessage(hHwnd, WM_CAP_GET_STATUS, Marshal.SizeOf(s), s) 'Recover the Capture Window capabilities
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Function
    Public Function capGetDLG(ByVal lwnd As Long, ByRef s As CAPDRIVERCAPS) As Boolean
        Try
            SendMessage(hHwnd, WM_CAP_DRIVER_GET_CAPS, Marshal.SizeOf(s), s) 'Recover the Capture Window capabilities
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
