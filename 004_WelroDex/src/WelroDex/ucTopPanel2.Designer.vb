Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTopPanel2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucTopPanel2))
        Me._pnltop = New System.Windows.Forms.Panel()
        Me.pbholdmax2 = New System.Windows.Forms.PictureBox()
        Me.pbholdmax1 = New System.Windows.Forms.PictureBox()
        Me.lblcaption = New System.Windows.Forms.Label()
        Me.pnlctl = New System.Windows.Forms.Panel()
        Me.picTheme = New System.Windows.Forms.PictureBox()
        Me.picMinimize = New System.Windows.Forms.PictureBox()
        Me.picClose = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.img = New System.Windows.Forms.ImageList(Me.components)
        Me.picMaximise = New System.Windows.Forms.PictureBox()
        Me._pnltop.SuspendLayout()
        CType(Me.pbholdmax2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbholdmax1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlctl.SuspendLayout()
        CType(Me.picTheme, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMinimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMaximise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_pnltop
        '
        Me._pnltop.BackColor = System.Drawing.Color.Maroon
        Me._pnltop.Controls.Add(Me.pbholdmax2)
        Me._pnltop.Controls.Add(Me.pbholdmax1)
        Me._pnltop.Controls.Add(Me.lblcaption)
        Me._pnltop.Controls.Add(Me.pnlctl)
        Me._pnltop.Dock = System.Windows.Forms.DockStyle.Fill
        Me._pnltop.Location = New System.Drawing.Point(0, 0)
        Me._pnltop.Margin = New System.Windows.Forms.Padding(0)
        Me._pnltop.Name = "_pnltop"
        Me._pnltop.Size = New System.Drawing.Size(497, 53)
        Me._pnltop.TabIndex = 1
        '
        'pbholdmax2
        '
        Me.pbholdmax2.Dock = System.Windows.Forms.DockStyle.Right
        Me.pbholdmax2.Image = CType(resources.GetObject("pbholdmax2.Image"), System.Drawing.Image)
        Me.pbholdmax2.Location = New System.Drawing.Point(457, 20)
        Me.pbholdmax2.Name = "pbholdmax2"
        Me.pbholdmax2.Size = New System.Drawing.Size(20, 33)
        Me.pbholdmax2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbholdmax2.TabIndex = 15
        Me.pbholdmax2.TabStop = False
        Me.pbholdmax2.Visible = False
        '
        'pbholdmax1
        '
        Me.pbholdmax1.Dock = System.Windows.Forms.DockStyle.Right
        Me.pbholdmax1.Image = CType(resources.GetObject("pbholdmax1.Image"), System.Drawing.Image)
        Me.pbholdmax1.Location = New System.Drawing.Point(477, 20)
        Me.pbholdmax1.Name = "pbholdmax1"
        Me.pbholdmax1.Size = New System.Drawing.Size(20, 33)
        Me.pbholdmax1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pbholdmax1.TabIndex = 14
        Me.pbholdmax1.TabStop = False
        Me.pbholdmax1.Visible = False
        '
        'lblcaption
        '
        Me.lblcaption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblcaption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblcaption.Location = New System.Drawing.Point(0, 20)
        Me.lblcaption.Margin = New System.Windows.Forms.Padding(0)
        Me.lblcaption.Name = "lblcaption"
        Me.lblcaption.Size = New System.Drawing.Size(497, 33)
        Me.lblcaption.TabIndex = 0
        Me.lblcaption.Text = ""
        '
        'pnlctl
        '
        Me.pnlctl.Controls.Add(Me.picTheme)
        Me.pnlctl.Controls.Add(Me.picMinimize)
        Me.pnlctl.Controls.Add(Me.picMaximise)
        Me.pnlctl.Controls.Add(Me.picClose)
        Me.pnlctl.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlctl.Location = New System.Drawing.Point(0, 0)
        Me.pnlctl.Name = "pnlctl"
        Me.pnlctl.Size = New System.Drawing.Size(497, 20)
        Me.pnlctl.TabIndex = 1
        '
        'picTheme
        '
        Me.picTheme.Dock = System.Windows.Forms.DockStyle.Left
        Me.picTheme.Image = CType(resources.GetObject("picTheme.Image"), System.Drawing.Image)
        Me.picTheme.Location = New System.Drawing.Point(0, 0)
        Me.picTheme.Name = "picTheme"
        Me.picTheme.Size = New System.Drawing.Size(20, 20)
        Me.picTheme.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picTheme.TabIndex = 15
        Me.picTheme.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picTheme, "")
        '
        'picMinimize
        '
        Me.picMinimize.Dock = System.Windows.Forms.DockStyle.Right
        Me.picMinimize.Image = CType(resources.GetObject("picMinimize.Image"), System.Drawing.Image)
        Me.picMinimize.Location = New System.Drawing.Point(437, 0)
        Me.picMinimize.Name = "picMinimize"
        Me.picMinimize.Size = New System.Drawing.Size(20, 20)
        Me.picMinimize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMinimize.TabIndex = 14
        Me.picMinimize.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picMinimize, "")
        '
        'picClose
        '
        Me.picClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.picClose.Image = CType(resources.GetObject("picClose.Image"), System.Drawing.Image)
        Me.picClose.Location = New System.Drawing.Point(477, 0)
        Me.picClose.Name = "picClose"
        Me.picClose.Size = New System.Drawing.Size(20, 20)
        Me.picClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picClose.TabIndex = 12
        Me.picClose.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picClose, "")
        '
        'img
        '
        Me.img.ImageStream = CType(resources.GetObject("img.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img.TransparentColor = System.Drawing.Color.Transparent
        Me.img.Images.SetKeyName(0, "ucTopPanel.bmp")
        Me.img.Images.SetKeyName(1, "newmaximize.png")
        Me.img.Images.SetKeyName(2, "twomax.png")
        Me.img.Images.SetKeyName(3, "close.bmp")
        Me.img.Images.SetKeyName(4, "closehighlite.bmp")
        '
        'picMaximise
        '
        Me.picMaximise.Dock = System.Windows.Forms.DockStyle.Right
        Me.picMaximise.Image = CType(resources.GetObject("picMaximise.Image"), System.Drawing.Image)
        Me.picMaximise.Location = New System.Drawing.Point(457, 0)
        Me.picMaximise.Name = "picMaximise"
        Me.picMaximise.Size = New System.Drawing.Size(20, 20)
        Me.picMaximise.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMaximise.TabIndex = 16
        Me.picMaximise.TabStop = False
        Me.picMaximise.Visible = False
        '
        'ucTopPanel2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._pnltop)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ucTopPanel2"
        Me.Size = New System.Drawing.Size(497, 53)
        Me._pnltop.ResumeLayout(False)
        CType(Me.pbholdmax2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbholdmax1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlctl.ResumeLayout(False)
        CType(Me.picTheme, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMinimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMaximise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents _pnltop As System.Windows.Forms.Panel
    Friend WithEvents lblcaption As System.Windows.Forms.Label
    Friend WithEvents pnlctl As System.Windows.Forms.Panel
    Friend WithEvents picMinimize As System.Windows.Forms.PictureBox
    Friend WithEvents picClose As System.Windows.Forms.PictureBox
    Friend WithEvents picTheme As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents img As System.Windows.Forms.ImageList
    Friend WithEvents pbholdmax2 As System.Windows.Forms.PictureBox
    Friend WithEvents pbholdmax1 As System.Windows.Forms.PictureBox
    Friend WithEvents picMaximise As System.Windows.Forms.PictureBox

End Class
End Namespace
