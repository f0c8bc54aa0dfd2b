Imports System.Runtime.InteropServices
Friend Module ModRasEntry

    ''' <summary>
    ''' Field order and the Unicode char set must match the native entry layout, because the array
    ''' is passed straight into RasEnumEntries and Size tells the API which structure version is
    ''' being used.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
    Public Structure RASENTRYNAME
        Public Size As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=RAS_MaxEntryName + 1)> _
        Public EntryName As String
        Public Flags As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH + 1)> _
        Public PhonebookPath As String
    End Structure
    Public Const RAS_MaxEntryName As Integer = 257
    Public Const MAX_PATH As Integer = 260

    Public Declare Auto Function RasEnumEntries Lib "rasapi32.dll" (<MarshalAs(UnmanagedType.LPTStr)> ByVal Reserved As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal Phonebook As String, _
       <[In](), Out()> ByVal RasEntryNames() As RASENTRYNAME, ByRef CountOfBytes As Integer, _
       ByRef CountOfEntries As Integer) As Integer
    Public Declare Function RasHangUp Lib "RasApi32.DLL" Alias "RasHangUpA" (ByVal hRasConn As Integer) As Integer

    ' Return an array of RASENTRYNAME structures, one for each phone book entry.
    Public Function GetRasEntries() As RASENTRYNAME()
        ' Passing Nothing as the phone book asks RAS for the system default phone book.
        Return GetRasEntries(Nothing)
    End Function
    Public Function GetRasEntries(ByVal Phonebook As String) As RASENTRYNAME()
        Return GetRasEntries(Phonebook, 1)
    End Function
    ' Recursive overload
    Private Function GetRasEntries(ByVal phonebook As String, ByVal count As Integer) As RASENTRYNAME()
        Try
            Dim cb As Integer = Marshal.SizeOf(GetType(RASENTRYNAME))
            Dim retVal As Integer
            Dim numEntries As Integer = count
            Dim rasEntries(numEntries - 1) As RASENTRYNAME
            ' RAS reads the version size only from the first element.
            rasEntries(0).Size = cb
            Dim bufferSize As Integer = cb * numEntries
            retVal = RasEnumEntries(Nothing, phonebook, rasEntries, bufferSize, numEntries)
            ' A too-small buffer shows up here as a larger entry count, checked before retVal.
            If numEntries > count Then
                Return GetRasEntries(phonebook, numEntries)
            Else
                ' A failed enumeration is an error; an empty phone book gives an empty array.
                If retVal <> 0 Then Throw New System.ComponentModel.Win32Exception(retVal)
                ' Trims to the real count; zero entries leaves an empty array.
                ReDim Preserve rasEntries(numEntries - 1)
                Return rasEntries
            End If
        Catch ex As Exception
            ' Any failure, including the Win32Exception above, is logged and turned into Nothing,
            ' so callers must tell Nothing apart from an empty array.
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
            Return Nothing
        End Try
    End Function
End Module
