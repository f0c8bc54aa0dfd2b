Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Public Class frmLicense
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' A missing or unreadable file is only logged, and the box stays empty.
            Me.txtLicense.LoadFile(Application.StartupPath + "\MiviVio20License.rtf")
            ' Puts the caret at the start with nothing selected.
            Me.txtLicense.Select(0, 0)
        Catch ex As Exception
            AppendToErrorLog(ex.Message + Environment.NewLine + ex.StackTrace)
        End Try
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            ' The dialog is bound to PrintDocument1, so the printer chosen here is used; Cancel
            ' prints nothing.
            If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                PrintDocument1.Print()
            End If
        Catch ex As Exception
            AppendToErrorLog(ex.Message + Environment.NewLine + ex.StackTrace)
        End Try
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Try

            ' Static locals keep their values between PrintPage calls, which lets each page
            ' continue where the last one stopped.
            Static CurrentPage As Integer = 1

            ' Initialize the character position index on the first page.
            Static Position As Integer

            ' This variable stores the number of lines per page.
            Dim LinesPerPage As Integer

            ' Set up a simple font for printing.
            Dim printFont As New Font("Arial", 8)

            ' Set the Document Name.
            PrintDocument1.DocumentName = "Log Report " + Application.ProductName

            ' Set the top margin through the DefaultPageSettings property.
            Me.PrintDocument1.DefaultPageSettings.Margins.Top = 100

            ' Paper size and margins are in hundredths of an inch: Letter paper 1100 high with
            ' margins of 100 gives a PageHeight of 900.
            Dim PageHeight As Integer
            Dim PageWidth As Integer
            Dim LeftMargin As Integer
            Dim UpperMargin As Integer

            ' Access the underlying PageSettings. These
            ' are used with the Graphics class.
            With PrintDocument1.DefaultPageSettings

                ' This value returns the page height, while ignoring
                ' the top and bottom margins.
                PageHeight = _
                    .PaperSize.Height - _
                    .Margins.Top - _
                    .Margins.Bottom

                ' This value returns the page width, while ignoring
                ' the right and left margins.
                PageWidth = _
                    .PaperSize.Width - _
                    .Margins.Left - _
                    .Margins.Right

                ' The next two values correspond to the upper-left
                ' corner of the printing area.
                LeftMargin = .Margins.Left
                UpperMargin = .Margins.Top

            End With

            ' Calculate the number of lines fitting on a page.
            LinesPerPage = CInt(PageHeight / printFont.Height)

            ' Create the printable area rectangle.
            Dim PrintRectangle As New RectangleF( _
                LeftMargin, _
                UpperMargin, _
                PageWidth, _
                PageHeight _
            )

            ' The next variable shows how many characters will actually
            ' fit on a page.
            Dim LinesFilled As Integer
            ' Mid is 1-based, so Position + 1 starts at the first unprinted character. LineLimit
            ' counts only whole lines that fit into CharsFitted.
            Dim CharsFitted As Integer

            ' Create a Stringformat object so that you
            ' can take advantage of character fitting
            ' functionality within MeasureString.
            Dim PrinterMeasure As New _
                StringFormat(StringFormatFlags.LineLimit)

            ' Print one page.
            e.Graphics.MeasureString _
                (Mid(txtLicense.Text, Position + 1), _
                printFont, _
                New SizeF(PageWidth, PageHeight), _
                PrinterMeasure, CharsFitted, LinesFilled)
            ' Uses the same text, font, size and format as the measurement, so the drawn text
            ' matches the CharsFitted count.
            e.Graphics.DrawString( _
                Mid(txtLicense.Text, Position + 1), printFont, _
                System.Drawing.Brushes.Black, PrintRectangle, PrinterMeasure)

            ' Increase the position index so it points to the
            ' first character that did not print on this page.
            Position += CharsFitted

            ' Detect whether more text remains.
            If Position < txtLicense.Text.Length Then

                ' Set e.HasMorePages to True. This causes
                ' another PrintPage event to occur.
                e.HasMorePages = True
                CurrentPage += 1

            Else
                ' Empty text still prints one blank page, since Position 0 is not less than length
                ' 0.
                e.HasMorePages = False

                ' Start again from the beginning of txtLicense.Text on
                ' the next print job.
                Position = 0
            End If
            printFont.Dispose()
        Catch ex As Exception
            ' An error before HasMorePages is set leaves it False, which ends the job.
            AppendToErrorLog(ex.Message + Environment.NewLine + ex.StackTrace)
        End Try
    End Sub
End Class
