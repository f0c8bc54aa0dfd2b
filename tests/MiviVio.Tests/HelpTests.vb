Imports System.Drawing.Printing

''' <summary>
''' Tests in one collection run one at a time, so opening these dialogs never overlaps another
''' class's use of the program.
''' </summary>
<Collection("2 Program")>
Public Class HelpTests
    Private ReadOnly program As ProgramFixture

    Public Sub New(ByVal p As ProgramFixture)
        program = p
    End Sub
    Private Shared Sub CloseDialog(ByVal d As Form, ByVal button As Button)
        ' The click goes through d.Invoke so it runs on the thread that owns the dialog's
        ' controls.
        d.Invoke(Sub() button.PerformClick())
        ' The wait accepts either disposal or hiding, since closing a dialog may do either.
        RunningProgram.WaitFor(Function() d.IsDisposed OrElse Not d.Visible, 30)
    End Sub

    <Fact>
    Public Sub ViewLogShowsWhatAppendToErrorLogWrote()
        program.Run(AddressOf ViewLogBody)
    End Sub

    Private Shared Sub ViewLogBody()
        ' A fresh GUID makes the marker unique, so log text written in an earlier run cannot
        ' satisfy the wait.
        Dim marker As String = "marker " & Guid.NewGuid().ToString()
        AppendToErrorLog(marker)
        Dim d As frmViewLog = RunningProgram.OpenDialog(Of frmViewLog)(RunningProgram.Main.mnuViewLog)
        Try
            ' The text box is read through Invoke; the log is loaded in the form's Load handler,
            ' which may not have finished when OpenDialog returns.
            RunningProgram.WaitFor(Function() CStr(d.Invoke(Function() d.txtLog.Text)).Contains(marker), 20)
            Assert.True(d.txtLog.ReadOnly)
        Finally
            CloseDialog(d, d.cmdClose)
        End Try
    End Sub

    <Fact>
    Public Sub LicenseLoadsAndPrintsPageByPage()
        program.Run(AddressOf LicenseBody)
    End Sub

    Private Shared Sub LicenseBody()
        Dim d As frmLicense = RunningProgram.OpenDialog(Of frmLicense)(RunningProgram.Main.LicenseAgreementToolStripMenuItem)
        Try
            RunningProgram.WaitFor(Function() CStr(d.Invoke(Function() d.txtLicense.Text)).Contains("MiviVio 2.0 License Agreement"), 10)
            Dim text As String = d.Invoke(Function() d.txtLicense.Text)
            Assert.Contains("thirty (30) days", text)
            Dim pages As Integer
            d.Invoke(Sub()
                         ' Each PrintPage event adds one to pages, so after Print the count is the
                         ' number of pages the job produced.
                         AddHandler d.PrintDocument1.PrintPage, Sub(s, e) pages += 1
                         ' A preview needs no printer; a small sheet makes the license long for it.
                         d.PrintDocument1.PrintController = New PreviewPrintController()
                         d.PrintDocument1.DefaultPageSettings.PaperSize = New PaperSize("Small", 400, 500)
                     End Sub)
            ' Mono's text box at times throws while it lays a new text out, which ends a job after
            ' its first page (PrintPage logs it): a job is tried again, three times at most.
            For attempt As Integer = 1 To 3
                ' The count is reset on each attempt, so an earlier job that stopped at one page
                ' does not add to the next.
                pages = 0
                Thread.Sleep(500)
                d.Invoke(Sub() d.PrintDocument1.Print())
                If pages >= 2 Then Exit For
            Next
            ' The message shows the page count reached, for when all three attempts stopped early.
            Assert.True(pages >= 2, pages & " page(s)")
        Finally
            CloseDialog(d, d.cmdClose)
        End Try
    End Sub

    <Fact>
    Public Sub AboutShowsProductVersionAndCopyright()
        program.Run(AddressOf AboutBody)
    End Sub

    Private Shared Sub AboutBody()
        Dim d As frmAbout = RunningProgram.OpenDialog(Of frmAbout)(RunningProgram.Main.HelpToolStripMenuItem)
        Try
            Assert.Equal("About MiviVio", d.Invoke(Function() d.Text))
            Assert.Equal("MiviVio", d.Invoke(Function() d.LabelProductName.Text))
            Assert.StartsWith("Version 2.0", d.Invoke(Function() d.LabelVersion.Text))
            Assert.Equal("Copyright 2006 - Sample Vendor Corp.", d.Invoke(Function() d.LabelCopyright.Text))
            Assert.Contains("licensed for distribution to Example Distributor Ltd.", d.Invoke(Function() d.RichTextBox1.Text))
        Finally
            ' OKButton is the dialog's close button.
            CloseDialog(d, d.OKButton)
        End Try
    End Sub
End Class
