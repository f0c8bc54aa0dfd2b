' Keeps the camera window's screen position between openings and sets its transparency from the
' main form's scroll bar; closing stores the position that loading restores.
Imports System.Windows.Forms

Public Class frmCamera

    Private Sub frmCamera_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Saved here so the next Load can put the window back where it was.
        frmCameraLeft = Left
        frmCameraTop = Top
    End Sub

    Private Sub frmCamera_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        frmMain.Focus()
    End Sub

    Private Sub frmCamera_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            Left = 0
            Top = CInt(Screen.PrimaryScreen.WorkingArea.Height / 2 - Height / 2)
            ' A scroll bar value of 75 gives an opacity of 0.75.
            Opacity = frmMain.HScrollBar1.Value / 100

            ' Replaces the vertically centered placement above with the saved position.
            Left = CInt(frmCameraLeft)
            Top = CInt(frmCameraTop)
        Catch ex As Exception
            AppendToErrorLog(ex.Message + Environment.NewLine + ex.StackTrace)
        End Try
    End Sub

    Private Sub frmCamera_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move

    End Sub
End Class
