Option Strict Off
Option Explicit On
Friend Module modEncryption
    ''' <summary>
    ''' Codes below 128 are moved up by 128 and codes above 128 down by 128, so 'A' (65) becomes
    ''' Chr(193), and applying the same mapping again gives 65 back.
    ''' </summary>
    Public Function Encrypt(ByVal text As String) As String
        Try
            Dim i As Integer
            ' Holds a number in a String; Option Strict Off converts it back for Chr.
            Dim iChar As String
            iChar = ""
            For i = 1 To Len(text)
                If Asc(Mid(text, i, 1)) < 128 Then
                    iChar = Asc(Mid(text, i, 1)) + 128
                ElseIf Asc(Mid(text, i, 1)) > 128 Then
                    iChar = Asc(Mid(text, i, 1)) - 128
                End If
                Mid(text, i, 1) = Chr(iChar)
            Next i
            Encrypt = text
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
            Return text
        End Try
    End Function
    ''' <summary>
    ''' Uses the same mapping as Encrypt, which undoes itself, so decrypting an encrypted string
    ''' restores it.
    ''' </summary>
    Public Function Decrypt(ByVal text As String) As String

        Try
            Dim i As Integer
            Dim iChar As String
            iChar = ""
            For i = 1 To Len(text)
                If Asc(Mid(text, i, 1)) < 128 Then
                    iChar = Asc(Mid(text, i, 1)) + 128
                ElseIf Asc(Mid(text, i, 1)) > 128 Then
                    iChar = Asc(Mid(text, i, 1)) - 128
                End If
                Mid(text, i, 1) = Chr(iChar)
            Next i
            Decrypt = text
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
            Return text
        End Try
    End Function

End Module
