Imports System.IO

''' <summary>
''' Shows the error log LogError.txt that AppendToErrorLog writes in the program's folder.
''' </summary>
Public Class frmViewLog
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmViewLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' With no log yet the box stays empty.
            Dim strFName As String = Application.StartupPath & "\LogError.txt"
            If File.Exists(strFName) Then
                Me.txtLog.Text = File.ReadAllText(strFName)
                Me.txtLog.Select(Me.txtLog.TextLength, 0)
            End If
        Catch ex As Exception
            AppendToErrorLog(ex.Message + Environment.NewLine + ex.StackTrace)
        End Try
    End Sub
End Class
