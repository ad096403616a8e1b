Namespace MessagingLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SplashForm))
        Me.Version = New System.Windows.Forms.Label()
        Me.Copyright = New System.Windows.Forms.Label()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.pbrCloudProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.btnCloudCancel = New System.Windows.Forms.ToolStripDropDownButton()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblLite = New System.Windows.Forms.Label()
        Me.pnlMain.SuspendLayout()
        Me.ssMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'Version
        '
        Me.Version.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Version.BackColor = System.Drawing.Color.Transparent
        Me.Version.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Version.Location = New System.Drawing.Point(7, 146)
        Me.Version.Name = "Version"
        Me.Version.Size = New System.Drawing.Size(183, 20)
        Me.Version.TabIndex = 5
        Me.Version.Text = "v"
        Me.Version.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Copyright
        '
        Me.Copyright.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Copyright.BackColor = System.Drawing.Color.Transparent
        Me.Copyright.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Copyright.Location = New System.Drawing.Point(8, 166)
        Me.Copyright.Name = "Copyright"
        Me.Copyright.Size = New System.Drawing.Size(182, 20)
        Me.Copyright.TabIndex = 6
        Me.Copyright.Text = "Copyright"
        Me.Copyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlMain
        '
        Me.pnlMain.BackgroundImage = CType(resources.GetObject("pnlMain.BackgroundImage"), System.Drawing.Image)
        Me.pnlMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMain.Controls.Add(Me.lblLite)
        Me.pnlMain.Controls.Add(Me.ssMain)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.Version)
        Me.pnlMain.Controls.Add(Me.Copyright)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(382, 210)
        Me.pnlMain.TabIndex = 7
        '
        'ssMain
        '
        Me.ssMain.Enabled = False
        Me.ssMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.pbrCloudProgress, Me.btnCloudCancel})
        Me.ssMain.Location = New System.Drawing.Point(0, 186)
        Me.ssMain.Name = "ssMain"
        Me.ssMain.Size = New System.Drawing.Size(380, 22)
        Me.ssMain.TabIndex = 25
        Me.ssMain.Text = "ssMain"
        '
        'pbrCloudProgress
        '
        Me.pbrCloudProgress.Name = "pbrCloudProgress"
        Me.pbrCloudProgress.Size = New System.Drawing.Size(100, 16)
        '
        'btnCloudCancel
        '
        Me.btnCloudCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnCloudCancel.Image = CType(resources.GetObject("btnCloudCancel.Image"), System.Drawing.Image)
        Me.btnCloudCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCloudCancel.Name = "btnCloudCancel"
        Me.btnCloudCancel.ShowDropDownArrow = False
        Me.btnCloudCancel.Size = New System.Drawing.Size(47, 20)
        Me.btnCloudCancel.Text = "Cancel"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.White
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus.Location = New System.Drawing.Point(255, 170)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(123, 13)
        Me.lblStatus.TabIndex = 9
        Me.lblStatus.Text = "Initialising BridaTo..."
        '
        'lblLite
        '
        Me.lblLite.AutoSize = True
        Me.lblLite.BackColor = System.Drawing.Color.White
        Me.lblLite.Font = New System.Drawing.Font("Arial", 18.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLite.ForeColor = System.Drawing.Color.DodgerBlue
        Me.lblLite.Location = New System.Drawing.Point(119, 117)
        Me.lblLite.Name = "lblLite"
        Me.lblLite.Size = New System.Drawing.Size(68, 29)
        Me.lblLite.TabIndex = 28
        Me.lblLite.Text = "Lite"
        Me.lblLite.Visible = False
        '
        'SplashForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 210)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BridaTo"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ssMain.ResumeLayout(False)
        Me.ssMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Version As System.Windows.Forms.Label
    Public WithEvents Copyright As System.Windows.Forms.Label
    Public WithEvents pnlMain As System.Windows.Forms.Panel
    Public WithEvents lblStatus As System.Windows.Forms.Label
    Public WithEvents ssMain As System.Windows.Forms.StatusStrip
    Public WithEvents pbrCloudProgress As System.Windows.Forms.ToolStripProgressBar
    Public WithEvents btnCloudCancel As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents lblLite As System.Windows.Forms.Label
End Class
End Namespace
