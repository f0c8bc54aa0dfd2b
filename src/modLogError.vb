Friend Module modLogError

    ''''''''''''''''''''''''''''''''''''''''''''''''''    
    'Procedure :    AppendToErrorLog
    'DateTime  :    06/06/2004 19:41
    'Purpose   :    Write error events to log, current path is given it will write to the current folder.
    'Inputs    :    Error information
    '''''''''''''''''''''''''''''''''''''''''''''''''' 

    Public Sub AppendToErrorLog(ByVal sError As String)
        ' Write to text file in current application folder
        Try
            sError = Date.Now & " | " & sError
            Dim fileHandle As System.IO.StreamWriter
            Dim strFName As String
            strFName = System.Windows.Forms.Application.StartupPath & "\LogError.txt"
            fileHandle = New System.IO.StreamWriter(strFName, System.IO.File.Exists(strFName))
            fileHandle.WriteLine(sError)
            fileHandle.Close()
            fileHandle = Nothing
        Catch ex As Exception
            MessageBox.Show("Error saving to log file")
        End Try
    End Sub
End Module
