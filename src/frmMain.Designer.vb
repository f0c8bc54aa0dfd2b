<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
    Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
    Me.ComboCamera = New System.Windows.Forms.ToolStripComboBox
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.lstConnectionInfo = New System.Windows.Forms.ListBox
    Me.TimerConnectTarget = New System.Windows.Forms.Timer(Me.components)
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
    Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
    Me.cmdStart = New System.Windows.Forms.ToolStripButton
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
    Me.cmdStop = New System.Windows.Forms.ToolStripButton
    Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
    Me.lblDialup = New System.Windows.Forms.ToolStripLabel
    Me.lblReachable = New System.Windows.Forms.ToolStripLabel
    Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
    Me.Label1 = New System.Windows.Forms.Label
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.fraProgress = New System.Windows.Forms.GroupBox
    Me.ProgressSend = New System.Windows.Forms.ProgressBar
    Me.lblInfo = New System.Windows.Forms.Label
    Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.fraCurrentStatus = New System.Windows.Forms.GroupBox
    Me.lblStatus = New System.Windows.Forms.Label
    Me.mnuDisplayDLG = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuSourceDLG = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuFormatDLG = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuReports = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuViewLog = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuFTP = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuQuit = New System.Windows.Forms.ToolStripMenuItem
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
    Me.mnuConfig = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuCam = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
    Me.UserManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
    Me.LicenseAgreementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
    Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
    Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
    Me.TimerSend = New System.Windows.Forms.Timer(Me.components)
    Me.TimerProcess = New System.Windows.Forms.Timer(Me.components)
    Me.GroupBox1.SuspendLayout()
    Me.ToolStrip1.SuspendLayout()
    Me.fraProgress.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.fraCurrentStatus.SuspendLayout()
    Me.MenuStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'ToolStripLabel3
    '
    Me.ToolStripLabel3.Name = "ToolStripLabel3"
    Me.ToolStripLabel3.Size = New System.Drawing.Size(38, 49)
    Me.ToolStripLabel3.Text = "Driver:"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 52)
    '
    'ComboCamera
    '
    Me.ComboCamera.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboCamera.DropDownWidth = 200
    Me.ComboCamera.Name = "ComboCamera"
    Me.ComboCamera.Size = New System.Drawing.Size(240, 52)
    '
    'GroupBox1
    '
    Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox1.Controls.Add(Me.lstConnectionInfo)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 94)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(653, 394)
    Me.GroupBox1.TabIndex = 23
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Communications log"
    '
    'lstConnectionInfo
    '
    Me.lstConnectionInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lstConnectionInfo.FormattingEnabled = True
    Me.lstConnectionInfo.Location = New System.Drawing.Point(6, 19)
    Me.lstConnectionInfo.Name = "lstConnectionInfo"
    Me.lstConnectionInfo.Size = New System.Drawing.Size(641, 355)
    Me.lstConnectionInfo.TabIndex = 0
    '
    'TimerConnectTarget
    '
    Me.TimerConnectTarget.Interval = 1000
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 52)
    '
    'ToolStripSeparator3
    '
    Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
    Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 52)
    '
    'ToolStrip1
    '
    Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdStart, Me.ToolStripSeparator4, Me.cmdStop, Me.ToolStripLabel1, Me.ToolStripSeparator1, Me.lblDialup, Me.ToolStripSeparator3, Me.lblReachable, Me.ToolStripSeparator2, Me.ToolStripLabel3, Me.ComboCamera, Me.ToolStripButton1})
    Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
    Me.ToolStrip1.Name = "ToolStrip1"
    Me.ToolStrip1.Size = New System.Drawing.Size(677, 52)
    Me.ToolStrip1.TabIndex = 22
    Me.ToolStrip1.Text = "ToolStrip1"
    '
    'cmdStart
    '
    Me.cmdStart.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
    Me.cmdStart.Image = CType(resources.GetObject("cmdStart.Image"), System.Drawing.Image)
    Me.cmdStart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.cmdStart.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.cmdStart.Name = "cmdStart"
    Me.cmdStart.Size = New System.Drawing.Size(36, 49)
    Me.cmdStart.Text = "Start "
    Me.cmdStart.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.cmdStart.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 52)
    '
    'cmdStop
    '
    Me.cmdStop.Enabled = False
    Me.cmdStop.Image = CType(resources.GetObject("cmdStop.Image"), System.Drawing.Image)
    Me.cmdStop.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.cmdStop.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.cmdStop.Name = "cmdStop"
    Me.cmdStop.Size = New System.Drawing.Size(66, 49)
    Me.cmdStop.Text = "Abort/Stop "
    Me.cmdStop.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.cmdStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
    '
    'ToolStripLabel1
    '
    Me.ToolStripLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ToolStripLabel1.Name = "ToolStripLabel1"
    Me.ToolStripLabel1.Size = New System.Drawing.Size(0, 49)
    Me.ToolStripLabel1.Text = "ToolStripLabel1"
    '
    'lblDialup
    '
    Me.lblDialup.BackColor = System.Drawing.SystemColors.ControlLightLight
    Me.lblDialup.Image = CType(resources.GetObject("lblDialup.Image"), System.Drawing.Image)
    Me.lblDialup.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.lblDialup.Name = "lblDialup"
    Me.lblDialup.Size = New System.Drawing.Size(68, 49)
    Me.lblDialup.Text = "Dialup State "
    Me.lblDialup.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lblDialup.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
    '
    'lblReachable
    '
    Me.lblReachable.BackColor = System.Drawing.SystemColors.ControlLightLight
    Me.lblReachable.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
    Me.lblReachable.Image = CType(resources.GetObject("lblReachable.Image"), System.Drawing.Image)
    Me.lblReachable.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
    Me.lblReachable.Name = "lblReachable"
    Me.lblReachable.Size = New System.Drawing.Size(92, 49)
    Me.lblReachable.Text = "Host is reachable "
    Me.lblReachable.TextAlign = System.Drawing.ContentAlignment.TopCenter
    Me.lblReachable.TextImageRelation = System.Windows.Forms.TextImageRelation.TextAboveImage
    '
    'ToolStripButton1
    '
    Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
    Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.ToolStripButton1.Name = "ToolStripButton1"
    Me.ToolStripButton1.Size = New System.Drawing.Size(23, 49)
    Me.ToolStripButton1.Text = "ToolStripButton1"
    '
    'Label1
    '
    Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label1.AutoSize = True
    Me.Label1.BackColor = System.Drawing.SystemColors.ButtonFace
    Me.Label1.Location = New System.Drawing.Point(9, 542)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(83, 13)
    Me.Label1.TabIndex = 26
    Me.Label1.Text = "Camera opacity:"
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageList1.Images.SetKeyName(0, "ledgreenOFF.gif")
    Me.ImageList1.Images.SetKeyName(1, "ledgreenON.gif")
    Me.ImageList1.Images.SetKeyName(2, "ledyellowToggle.gif")
    '
    'fraProgress
    '
    Me.fraProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraProgress.Controls.Add(Me.ProgressSend)
    Me.fraProgress.Controls.Add(Me.lblInfo)
    Me.fraProgress.Location = New System.Drawing.Point(410, 494)
    Me.fraProgress.Name = "fraProgress"
    Me.fraProgress.Size = New System.Drawing.Size(255, 42)
    Me.fraProgress.TabIndex = 25
    Me.fraProgress.TabStop = False
    Me.fraProgress.Text = "File sent progress"
    '
    'ProgressSend
    '
    Me.ProgressSend.Location = New System.Drawing.Point(6, 16)
    Me.ProgressSend.Name = "ProgressSend"
    Me.ProgressSend.Size = New System.Drawing.Size(243, 14)
    Me.ProgressSend.TabIndex = 1
    '
    'lblInfo
    '
    Me.lblInfo.AutoSize = True
    Me.lblInfo.Location = New System.Drawing.Point(7, 16)
    Me.lblInfo.Name = "lblInfo"
    Me.lblInfo.Size = New System.Drawing.Size(0, 13)
    Me.lblInfo.TabIndex = 0
    '
    'HScrollBar1
    '
    Me.HScrollBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.HScrollBar1.Location = New System.Drawing.Point(0, -2)
    Me.HScrollBar1.Maximum = 109
    Me.HScrollBar1.Minimum = 30
    Me.HScrollBar1.Name = "HScrollBar1"
    Me.HScrollBar1.Size = New System.Drawing.Size(151, 17)
    Me.HScrollBar1.TabIndex = 19
    Me.HScrollBar1.Value = 50
    '
    'Panel1
    '
    Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.Panel1.Controls.Add(Me.HScrollBar1)
    Me.Panel1.Location = New System.Drawing.Point(98, 542)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(155, 19)
    Me.Panel1.TabIndex = 27
    '
    'fraCurrentStatus
    '
    Me.fraCurrentStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fraCurrentStatus.Controls.Add(Me.lblStatus)
    Me.fraCurrentStatus.Location = New System.Drawing.Point(12, 494)
    Me.fraCurrentStatus.Name = "fraCurrentStatus"
    Me.fraCurrentStatus.Size = New System.Drawing.Size(392, 42)
    Me.fraCurrentStatus.TabIndex = 24
    Me.fraCurrentStatus.TabStop = False
    Me.fraCurrentStatus.Text = "Current Status"
    '
    'lblStatus
    '
    Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblStatus.BackColor = System.Drawing.Color.Black
    Me.lblStatus.ForeColor = System.Drawing.Color.White
    Me.lblStatus.Location = New System.Drawing.Point(7, 16)
    Me.lblStatus.Name = "lblStatus"
    Me.lblStatus.Size = New System.Drawing.Size(379, 14)
    Me.lblStatus.TabIndex = 0
    '
    'mnuDisplayDLG
    '
    Me.mnuDisplayDLG.Enabled = False
    Me.mnuDisplayDLG.Name = "mnuDisplayDLG"
    Me.mnuDisplayDLG.Size = New System.Drawing.Size(145, 22)
    Me.mnuDisplayDLG.Text = "Display DLG..."
    '
    'mnuSourceDLG
    '
    Me.mnuSourceDLG.Enabled = False
    Me.mnuSourceDLG.Name = "mnuSourceDLG"
    Me.mnuSourceDLG.Size = New System.Drawing.Size(145, 22)
    Me.mnuSourceDLG.Text = "Source DLG..."
    '
    'mnuFormatDLG
    '
    Me.mnuFormatDLG.Enabled = False
    Me.mnuFormatDLG.Name = "mnuFormatDLG"
    Me.mnuFormatDLG.Size = New System.Drawing.Size(145, 22)
    Me.mnuFormatDLG.Text = "Format DLG..."
    '
    'mnuReports
    '
    Me.mnuReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewLog})
    Me.mnuReports.Name = "mnuReports"
    Me.mnuReports.Size = New System.Drawing.Size(56, 20)
    Me.mnuReports.Text = "&Reports"
    '
    'mnuViewLog
    '
    Me.mnuViewLog.Name = "mnuViewLog"
    Me.mnuViewLog.Size = New System.Drawing.Size(130, 22)
    Me.mnuViewLog.Text = "View Log..."
    '
    'mnuFTP
    '
    Me.mnuFTP.Name = "mnuFTP"
    Me.mnuFTP.Size = New System.Drawing.Size(162, 22)
    Me.mnuFTP.Text = "General Options..."
    '
    'mnuFile
    '
    Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuQuit})
    Me.mnuFile.Name = "mnuFile"
    Me.mnuFile.Size = New System.Drawing.Size(35, 20)
    Me.mnuFile.Text = "&File"
    '
    'mnuQuit
    '
    Me.mnuQuit.Name = "mnuQuit"
    Me.mnuQuit.Size = New System.Drawing.Size(96, 22)
    Me.mnuQuit.Text = "&Quit"
    '
    'MenuStrip1
    '
    Me.MenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuConfig, Me.mnuReports, Me.mnuHelp})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Size = New System.Drawing.Size(677, 24)
    Me.MenuStrip1.TabIndex = 21
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'mnuConfig
    '
    Me.mnuConfig.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCam, Me.mnuFTP})
    Me.mnuConfig.Name = "mnuConfig"
    Me.mnuConfig.Size = New System.Drawing.Size(55, 20)
    Me.mnuConfig.Text = "&Options"
    '
    'mnuCam
    '
    Me.mnuCam.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSourceDLG, Me.mnuDisplayDLG, Me.mnuFormatDLG})
    Me.mnuCam.Name = "mnuCam"
    Me.mnuCam.Size = New System.Drawing.Size(162, 22)
    Me.mnuCam.Text = "Camera Options"
    '
    'mnuHelp
    '
    Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserManualToolStripMenuItem, Me.LicenseAgreementToolStripMenuItem, Me.ToolStripMenuItem1, Me.HelpToolStripMenuItem})
    Me.mnuHelp.Name = "mnuHelp"
    Me.mnuHelp.Size = New System.Drawing.Size(25, 20)
    Me.mnuHelp.Text = "?"
    '
    'UserManualToolStripMenuItem
    '
    Me.UserManualToolStripMenuItem.Name = "UserManualToolStripMenuItem"
    Me.UserManualToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
    Me.UserManualToolStripMenuItem.Text = "&User Manual"
    '
    'LicenseAgreementToolStripMenuItem
    '
    Me.LicenseAgreementToolStripMenuItem.Name = "LicenseAgreementToolStripMenuItem"
    Me.LicenseAgreementToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
    Me.LicenseAgreementToolStripMenuItem.Text = "&License Agreement"
    '
    'ToolStripMenuItem1
    '
    Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
    Me.ToolStripMenuItem1.Size = New System.Drawing.Size(165, 6)
    '
    'HelpToolStripMenuItem
    '
    Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
    Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(168, 22)
    Me.HelpToolStripMenuItem.Text = "&About"
    '
    'TimerProcess
    '
    Me.TimerProcess.Enabled = True
    Me.TimerProcess.Interval = 1000
    '
    'frmMain
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(677, 562)
    Me.Controls.Add(Me.ToolStrip1)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.fraProgress)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.fraCurrentStatus)
    Me.Controls.Add(Me.MenuStrip1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmMain"
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = " MiviVio 2.0"
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    Me.GroupBox1.ResumeLayout(False)
    Me.ToolStrip1.ResumeLayout(False)
    Me.ToolStrip1.PerformLayout()
    Me.fraProgress.ResumeLayout(False)
    Me.fraProgress.PerformLayout()
    Me.Panel1.ResumeLayout(False)
    Me.fraCurrentStatus.ResumeLayout(False)
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
  Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ComboCamera As System.Windows.Forms.ToolStripComboBox
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents lstConnectionInfo As System.Windows.Forms.ListBox
  Friend WithEvents TimerConnectTarget As System.Windows.Forms.Timer
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
  Friend WithEvents cmdStart As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents cmdStop As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
  Friend WithEvents lblReachable As System.Windows.Forms.ToolStripLabel
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
  Friend WithEvents fraProgress As System.Windows.Forms.GroupBox
  Friend WithEvents ProgressSend As System.Windows.Forms.ProgressBar
  Friend WithEvents lblInfo As System.Windows.Forms.Label
  Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents fraCurrentStatus As System.Windows.Forms.GroupBox
  Friend WithEvents lblStatus As System.Windows.Forms.Label
  Friend WithEvents mnuDisplayDLG As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuSourceDLG As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuFormatDLG As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuReports As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuViewLog As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuFTP As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuQuit As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
  Friend WithEvents mnuConfig As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuCam As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents UserManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents LicenseAgreementToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents TimerSend As System.Windows.Forms.Timer
  Friend WithEvents TimerProcess As System.Windows.Forms.Timer
  Friend WithEvents lblDialup As System.Windows.Forms.ToolStripLabel
  Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton

End Class
