Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucfwrapper
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _pnltop As System.Windows.Forms.Panel
    Friend WithEvents lblcaption As System.Windows.Forms.Label
    Friend WithEvents _ts As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdMax As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdMin As System.Windows.Forms.ToolStripButton
    Friend WithEvents _pnlBody As System.Windows.Forms.Panel
    Friend WithEvents _rtnr As System.Windows.Forms.Timer
    Friend WithEvents cmdClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents _movetmr As System.Windows.Forms.Timer
    Friend WithEvents _pnlfoot As System.Windows.Forms.Panel
    Friend WithEvents Grip As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucfwrapper))
        Me._pnltop = New System.Windows.Forms.Panel()
        Me.lblcaption = New System.Windows.Forms.Label()
        Me._ts = New System.Windows.Forms.ToolStrip()
        Me._pnlBody = New System.Windows.Forms.Panel()
        Me._pnlfoot = New System.Windows.Forms.Panel()
        Me._rtnr = New System.Windows.Forms.Timer(Me.components)
        Me._movetmr = New System.Windows.Forms.Timer(Me.components)
        Me.Grip = New System.Windows.Forms.PictureBox()
        Me.cmdClose = New System.Windows.Forms.ToolStripButton()
        Me.cmdMax = New System.Windows.Forms.ToolStripButton()
        Me.cmdMin = New System.Windows.Forms.ToolStripButton()
        Me._pnltop.SuspendLayout()
        Me._ts.SuspendLayout()
        Me._pnlBody.SuspendLayout()
        Me._pnlfoot.SuspendLayout()
        CType(Me.Grip, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_pnltop
        '
        Me._pnltop.BackColor = System.Drawing.Color.Transparent
        Me._pnltop.Controls.Add(Me.lblcaption)
        Me._pnltop.Controls.Add(Me._ts)
        Me._pnltop.Dock = System.Windows.Forms.DockStyle.Top
        Me._pnltop.Location = New System.Drawing.Point(0, 0)
        Me._pnltop.Name = "_pnltop"
        Me._pnltop.Size = New System.Drawing.Size(592, 30)
        Me._pnltop.TabIndex = 0
        '
        'lblcaption
        '
        Me.lblcaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblcaption.Location = New System.Drawing.Point(0, 25)
        Me.lblcaption.Name = "lblcaption"
        Me.lblcaption.Size = New System.Drawing.Size(592, 5)
        Me.lblcaption.TabIndex = 0
        Me.lblcaption.Text = "Transparent Area"
        '
        '_ts
        '
        Me._ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me._ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdClose, Me.cmdMax, Me.cmdMin})
        Me._ts.Location = New System.Drawing.Point(0, 0)
        Me._ts.Name = "_ts"
        Me._ts.Size = New System.Drawing.Size(592, 25)
        Me._ts.TabIndex = 0
        Me._ts.Text = "ToolStrip1"
        '
        '_pnlBody
        '
        Me._pnlBody.AutoScroll = True
        Me._pnlBody.Controls.Add(Me._pnlfoot)
        Me._pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pnlBody.Location = New System.Drawing.Point(0, 30)
        Me._pnlBody.Name = "_pnlBody"
        Me._pnlBody.Size = New System.Drawing.Size(592, 313)
        Me._pnlBody.TabIndex = 2
        '
        '_pnlfoot
        '
        Me._pnlfoot.Controls.Add(Me.Grip)
        Me._pnlfoot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._pnlfoot.Location = New System.Drawing.Point(0, 289)
        Me._pnlfoot.Name = "_pnlfoot"
        Me._pnlfoot.Size = New System.Drawing.Size(592, 24)
        Me._pnlfoot.TabIndex = 0
        '
        '_rtnr
        '
        Me._rtnr.Interval = 1
        '
        'Grip
        '
        Me.Grip.Dock = System.Windows.Forms.DockStyle.Right
        Me.Grip.Image = CType(resources.GetObject("Grip.Image"), System.Drawing.Image)
        Me.Grip.Location = New System.Drawing.Point(568, 0)
        Me.Grip.Name = "Grip"
        Me.Grip.Size = New System.Drawing.Size(24, 24)
        Me.Grip.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Grip.TabIndex = 0
        Me.Grip.TabStop = False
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
        Me.cmdMax.Text = "Maximize This Form"
        '
        'cmdMin
        '
        Me.cmdMin.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.cmdMin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.cmdMin.Image = CType(resources.GetObject("cmdMin.Image"), System.Drawing.Image)
        Me.cmdMin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdMin.Name = "cmdMin"
        Me.cmdMin.Size = New System.Drawing.Size(23, 22)
        Me.cmdMin.Text = "Minimize This Form"
        '
        'ucfwrapper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._pnlBody)
        Me.Controls.Add(Me._pnltop)
        Me.Name = "ucfwrapper"
        Me.Size = New System.Drawing.Size(592, 343)
        Me._pnltop.ResumeLayout(False)
        Me._pnltop.PerformLayout()
        Me._ts.ResumeLayout(False)
        Me._ts.PerformLayout()
        Me._pnlBody.ResumeLayout(False)
        Me._pnlfoot.ResumeLayout(False)
        Me._pnlfoot.PerformLayout()
        CType(Me.Grip, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
