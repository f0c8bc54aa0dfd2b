#Region "Imports"

Imports System.Reflection
Imports System.IO

#End Region

Public NotInheritable Class frmAbout

#Region "Form Event Handlers"

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Me.Text = "About " & My.Application.Info.Title

            'Initialize all of the text displayed on the About Box.

            'Application title
            Dim ApplicationTitle As String
            ' An empty Title falls back to the assembly name without its extension.
            If My.Application.Info.Title <> "" Then
                ApplicationTitle = My.Application.Info.Title
            Else
                ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
            End If
            Me.Text = String.Format("About {0}", ApplicationTitle)
            'Product name
            Me.LabelProductName.Text = My.Application.Info.ProductName
            'Version
            Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
            'Copyright info
            Me.LabelCopyright.Text = My.Application.Info.Copyright
            Me.RichTextBox1.Text = "Copyright 2006 - Sample Vendor Corp.  All Rights Reserved." _
              & Environment.NewLine & Environment.NewLine _
              & "This software is the property of Sample Vendor Corp. " _
              & "and is licensed for distribution to Example Distributor Ltd."
        Catch ex As Exception
            ' Errors are logged rather than shown, so the form still opens with whatever labels
            ' were already set.
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

#End Region


End Class
