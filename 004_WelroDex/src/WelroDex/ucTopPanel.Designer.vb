Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTopPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucTopPanel))
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.lblcaption = New System.Windows.Forms.Label()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.cmdClose = New System.Windows.Forms.ToolStripButton()
        Me.cmdMax = New System.Windows.Forms.ToolStripButton()
        Me.cmdMin = New System.Windows.Forms.ToolStripButton()
        Me.butSelectTheme = New System.Windows.Forms.ToolStripButton()
        Me.img = New System.Windows.Forms.ImageList(Me.components)
        Me.TopPanel.SuspendLayout()
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel
        '
        Me.TopPanel.BackColor = System.Drawing.Color.Maroon
        Me.TopPanel.Controls.Add(Me.lblcaption)
        Me.TopPanel.Controls.Add(Me.MainToolStrip)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.TopPanel.Name = "_pnltop"
        Me.TopPanel.Size = New System.Drawing.Size(497, 53)
        Me.TopPanel.TabIndex = 1
        '
        'lblcaption
        '
        Me.lblcaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblcaption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblcaption.Location = New System.Drawing.Point(0, 25)
        Me.lblcaption.Margin = New System.Windows.Forms.Padding(0)
        Me.lblcaption.Name = "lblcaption"
        Me.lblcaption.Size = New System.Drawing.Size(497, 28)
        Me.lblcaption.TabIndex = 0
        Me.lblcaption.Text = "Caption"
        Me.lblcaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MainToolStrip
        '
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(18, 18)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdClose, Me.cmdMax, Me.cmdMin, Me.butSelectTheme})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "_ts"
        Me.MainToolStrip.Padding = New System.Windows.Forms.Padding(0)
        Me.MainToolStrip.Size = New System.Drawing.Size(497, 25)
        Me.MainToolStrip.TabIndex = 0
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'cmdClose
        '
        Me.cmdClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.cmdClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(23, 22)
        Me.cmdClose.Text = "Close"
        '
        'cmdMax
        '
        Me.cmdMax.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.cmdMax.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdMax.Image = CType(resources.GetObject("cmdMax.Image"), System.Drawing.Image)
        Me.cmdMax.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMax.Name = "cmdMax"
        Me.cmdMax.Size = New System.Drawing.Size(23, 22)
        Me.cmdMax.Text = "Maximize"
        '
        'cmdMin
        '
        Me.cmdMin.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.cmdMin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdMin.Image = CType(resources.GetObject("cmdMin.Image"), System.Drawing.Image)
        Me.cmdMin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMin.Name = "cmdMin"
        Me.cmdMin.Size = New System.Drawing.Size(23, 22)
        Me.cmdMin.Text = "Minimize"
        '
        'butSelectTheme
        '
        Me.butSelectTheme.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.butSelectTheme.Image = CType(resources.GetObject("butSelectTheme.Image"), System.Drawing.Image)
        Me.butSelectTheme.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.butSelectTheme.Margin = New System.Windows.Forms.Padding(0)
        Me.butSelectTheme.Name = "butSelectTheme"
        Me.butSelectTheme.Size = New System.Drawing.Size(23, 25)
        Me.butSelectTheme.Text = "Date"
        Me.butSelectTheme.ToolTipText = "Select Theme"
        '
        'img
        '
        Me.img.ImageStream = CType(resources.GetObject("img.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img.TransparentColor = System.Drawing.Color.Transparent
        Me.img.Images.SetKeyName(0, "date_calender-64.png")
        Me.img.Images.SetKeyName(1, "window-64.png")
        Me.img.Images.SetKeyName(2, "tick-circle-frame-2-64.png")
        Me.img.Images.SetKeyName(3, "exit-sign-64.png")
        Me.img.Images.SetKeyName(4, "copy-3-64.png")
        '
        'ucTopPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TopPanel)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ucTopPanel"
        Me.Size = New System.Drawing.Size(497, 53)
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents lblcaption As System.Windows.Forms.Label
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMax As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMin As System.Windows.Forms.ToolStripButton
    Friend WithEvents butSelectTheme As System.Windows.Forms.ToolStripButton
    Friend WithEvents img As System.Windows.Forms.ImageList

End Class
End Namespace
