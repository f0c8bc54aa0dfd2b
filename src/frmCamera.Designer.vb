<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCamera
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCamera))
        Me.PictCamera = New System.Windows.Forms.PictureBox
        Me.lblNoCamera = New System.Windows.Forms.Label
        CType(Me.PictCamera, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictCamera
        '
        Me.PictCamera.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictCamera.Location = New System.Drawing.Point(-1, -2)
        Me.PictCamera.Name = "PictCamera"
        Me.PictCamera.Size = New System.Drawing.Size(234, 187)
        Me.PictCamera.TabIndex = 1
        Me.PictCamera.TabStop = False
        '
        'lblNoCamera
        '
        Me.lblNoCamera.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNoCamera.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoCamera.Location = New System.Drawing.Point(0, 0)
        Me.lblNoCamera.Name = "lblNoCamera"
        Me.lblNoCamera.Size = New System.Drawing.Size(231, 184)
        Me.lblNoCamera.TabIndex = 3
        Me.lblNoCamera.Text = "No Camera Detected"
        Me.lblNoCamera.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNoCamera.Visible = False
        '
        'frmCamera
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(231, 184)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblNoCamera)
        Me.Controls.Add(Me.PictCamera)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCamera"
        Me.Opacity = 0.5
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Camera"
        CType(Me.PictCamera, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictCamera As System.Windows.Forms.PictureBox
    Friend WithEvents lblNoCamera As System.Windows.Forms.Label
End Class
