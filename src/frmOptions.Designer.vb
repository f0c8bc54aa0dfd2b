<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
    'It can be modified using the Windows Form Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtFTPPort = New System.Windows.Forms.TextBox
        Me.txtFTPDir = New System.Windows.Forms.TextBox
        Me.txtLocalDir = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optAnonymous = New System.Windows.Forms.RadioButton
        Me.optNormal = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Option2 = New System.Windows.Forms.RadioButton
        Me.Option1 = New System.Windows.Forms.RadioButton
        Me.cboFTPInterval = New System.Windows.Forms.ComboBox
        Me.chkSaveLocally = New System.Windows.Forms.CheckBox
        Me.chkAutoStart = New System.Windows.Forms.CheckBox
        Me.ChkSaveToFTP = New System.Windows.Forms.CheckBox
        Me.Chk_StartAtLogon = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cboDialup = New System.Windows.Forms.ComboBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "FTP Server:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Username:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Password:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(13, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "FTP Port:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 124)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "FTP Folder:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(13, 153)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Local Folder:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(13, 276)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(156, 13)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Interval between each picture:"
        '
        'txtServer
        '
        Me.txtServer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtServer.Location = New System.Drawing.Point(95, 5)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(212, 21)
        Me.txtServer.TabIndex = 9
        '
        'txtUsername
        '
        Me.txtUsername.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtUsername.Location = New System.Drawing.Point(95, 34)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(212, 21)
        Me.txtUsername.TabIndex = 10
        '
        'txtPassword
        '
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Location = New System.Drawing.Point(95, 63)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(212, 21)
        Me.txtPassword.TabIndex = 11
        '
        'txtFTPPort
        '
        Me.txtFTPPort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFTPPort.Location = New System.Drawing.Point(95, 92)
        Me.txtFTPPort.Name = "txtFTPPort"
        Me.txtFTPPort.Size = New System.Drawing.Size(212, 21)
        Me.txtFTPPort.TabIndex = 12
        '
        'txtFTPDir
        '
        Me.txtFTPDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFTPDir.Location = New System.Drawing.Point(95, 121)
        Me.txtFTPDir.Name = "txtFTPDir"
        Me.txtFTPDir.Size = New System.Drawing.Size(212, 21)
        Me.txtFTPDir.TabIndex = 13
        '
        'txtLocalDir
        '
        Me.txtLocalDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLocalDir.Location = New System.Drawing.Point(95, 150)
        Me.txtLocalDir.Name = "txtLocalDir"
        Me.txtLocalDir.Size = New System.Drawing.Size(212, 21)
        Me.txtLocalDir.TabIndex = 14
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optAnonymous)
        Me.GroupBox1.Controls.Add(Me.optNormal)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 179)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(291, 36)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Logon Type"
        '
        'optAnonymous
        '
        Me.optAnonymous.AutoSize = True
        Me.optAnonymous.Location = New System.Drawing.Point(181, 11)
        Me.optAnonymous.Name = "optAnonymous"
        Me.optAnonymous.Size = New System.Drawing.Size(81, 17)
        Me.optAnonymous.TabIndex = 3
        Me.optAnonymous.TabStop = True
        Me.optAnonymous.Text = "Anonymous"
        Me.optAnonymous.UseVisualStyleBackColor = True
        '
        'optNormal
        '
        Me.optNormal.AutoSize = True
        Me.optNormal.Location = New System.Drawing.Point(79, 11)
        Me.optNormal.Name = "optNormal"
        Me.optNormal.Size = New System.Drawing.Size(58, 17)
        Me.optNormal.TabIndex = 2
        Me.optNormal.TabStop = True
        Me.optNormal.Text = "Normal"
        Me.optNormal.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Option2)
        Me.GroupBox2.Controls.Add(Me.Option1)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 228)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(291, 36)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "FTP Mode"
        '
        'Option2
        '
        Me.Option2.AutoSize = True
        Me.Option2.Location = New System.Drawing.Point(181, 13)
        Me.Option2.Name = "Option2"
        Me.Option2.Size = New System.Drawing.Size(61, 17)
        Me.Option2.TabIndex = 3
        Me.Option2.TabStop = True
        Me.Option2.Text = "Passive"
        Me.Option2.UseVisualStyleBackColor = True
        '
        'Option1
        '
        Me.Option1.AutoSize = True
        Me.Option1.Location = New System.Drawing.Point(79, 13)
        Me.Option1.Name = "Option1"
        Me.Option1.Size = New System.Drawing.Size(55, 17)
        Me.Option1.TabIndex = 2
        Me.Option1.TabStop = True
        Me.Option1.Text = "Active"
        Me.Option1.UseVisualStyleBackColor = True
        '
        'cboFTPInterval
        '
        Me.cboFTPInterval.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFTPInterval.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboFTPInterval.FormattingEnabled = True
        Me.cboFTPInterval.Location = New System.Drawing.Point(170, 273)
        Me.cboFTPInterval.Name = "cboFTPInterval"
        Me.cboFTPInterval.Size = New System.Drawing.Size(137, 21)
        Me.cboFTPInterval.TabIndex = 17
        '
        'chkSaveLocally
        '
        Me.chkSaveLocally.AutoSize = True
        Me.chkSaveLocally.Checked = True
        Me.chkSaveLocally.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSaveLocally.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkSaveLocally.Location = New System.Drawing.Point(19, 303)
        Me.chkSaveLocally.Name = "chkSaveLocally"
        Me.chkSaveLocally.Size = New System.Drawing.Size(120, 17)
        Me.chkSaveLocally.TabIndex = 18
        Me.chkSaveLocally.Text = "Save pictures locally"
        Me.chkSaveLocally.UseVisualStyleBackColor = True
        '
        'chkAutoStart
        '
        Me.chkAutoStart.AutoSize = True
        Me.chkAutoStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkAutoStart.Location = New System.Drawing.Point(173, 303)
        Me.chkAutoStart.Name = "chkAutoStart"
        Me.chkAutoStart.Size = New System.Drawing.Size(116, 17)
        Me.chkAutoStart.TabIndex = 19
        Me.chkAutoStart.Text = "Connect on startup"
        Me.chkAutoStart.UseVisualStyleBackColor = True
        '
        'ChkSaveToFTP
        '
        Me.ChkSaveToFTP.AutoSize = True
        Me.ChkSaveToFTP.Checked = True
        Me.ChkSaveToFTP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSaveToFTP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ChkSaveToFTP.Location = New System.Drawing.Point(19, 326)
        Me.ChkSaveToFTP.Name = "ChkSaveToFTP"
        Me.ChkSaveToFTP.Size = New System.Drawing.Size(122, 17)
        Me.ChkSaveToFTP.TabIndex = 20
        Me.ChkSaveToFTP.Text = "Save pictures to FTP"
        Me.ChkSaveToFTP.UseVisualStyleBackColor = True
        '
        'Chk_StartAtLogon
        '
        Me.Chk_StartAtLogon.AutoSize = True
        Me.Chk_StartAtLogon.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Chk_StartAtLogon.Location = New System.Drawing.Point(173, 326)
        Me.Chk_StartAtLogon.Name = "Chk_StartAtLogon"
        Me.Chk_StartAtLogon.Size = New System.Drawing.Size(138, 17)
        Me.Chk_StartAtLogon.TabIndex = 21
        Me.Chk_StartAtLogon.Text = "Start at Windows Logon"
        Me.Chk_StartAtLogon.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cboDialup)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 349)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(291, 52)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Dialup"
        '
        'cboDialup
        '
        Me.cboDialup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDialup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboDialup.FormattingEnabled = True
        Me.cboDialup.Location = New System.Drawing.Point(7, 19)
        Me.cboDialup.Name = "cboDialup"
        Me.cboDialup.Size = New System.Drawing.Size(278, 21)
        Me.cboDialup.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(151, 407)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 23
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(232, 407)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 24
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmOptions
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(319, 437)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Chk_StartAtLogon)
        Me.Controls.Add(Me.ChkSaveToFTP)
        Me.Controls.Add(Me.chkAutoStart)
        Me.Controls.Add(Me.chkSaveLocally)
        Me.Controls.Add(Me.cboFTPInterval)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtLocalDir)
        Me.Controls.Add(Me.txtFTPDir)
        Me.Controls.Add(Me.txtFTPPort)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.txtServer)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " General options"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtFTPPort As System.Windows.Forms.TextBox
    Friend WithEvents txtFTPDir As System.Windows.Forms.TextBox
    Friend WithEvents txtLocalDir As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cboFTPInterval As System.Windows.Forms.ComboBox
    Friend WithEvents chkSaveLocally As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSaveToFTP As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_StartAtLogon As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents optAnonymous As System.Windows.Forms.RadioButton
    Friend WithEvents optNormal As System.Windows.Forms.RadioButton
    Friend WithEvents Option2 As System.Windows.Forms.RadioButton
    Friend WithEvents Option1 As System.Windows.Forms.RadioButton
    Friend WithEvents cboDialup As System.Windows.Forms.ComboBox
End Class
