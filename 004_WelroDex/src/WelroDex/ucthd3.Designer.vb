Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucthd3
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucthd3))
        Me.lhspanel = New System.Windows.Forms.Panel()
        Me.lhsPB = New System.Windows.Forms.PictureBox()
        Me.lhsHEader = New System.Windows.Forms.Panel()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.rhsPanel = New System.Windows.Forms.Panel()
        Me.pbapple = New System.Windows.Forms.PictureBox()
        Me.lblPubHols = New System.Windows.Forms.Label()
        Me.pbgoogleplay = New System.Windows.Forms.PictureBox()
        Me.lblno2 = New System.Windows.Forms.Label()
        Me.lblno1 = New System.Windows.Forms.Label()
        Me.pnlContact = New System.Windows.Forms.Panel()
        Me.pbstaffportal = New System.Windows.Forms.PictureBox()
        Me.pbfb = New System.Windows.Forms.PictureBox()
        Me.pbpweb = New System.Windows.Forms.PictureBox()
        Me.pbemail = New System.Windows.Forms.PictureBox()
        Me.lblHDStatus = New System.Windows.Forms.Label()
        Me.pnlholder = New System.Windows.Forms.Panel()
        Me.ImagesToUse = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrStatus = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lhspanel.SuspendLayout()
        CType(Me.lhsPB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.lhsHEader.SuspendLayout()
        Me.rhsPanel.SuspendLayout()
        CType(Me.pbapple, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbgoogleplay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlContact.SuspendLayout()
        CType(Me.pbstaffportal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbfb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbpweb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbemail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlholder.SuspendLayout()
        Me.SuspendLayout()
        '
        'lhspanel
        '
        Me.lhspanel.AutoScroll = True
        Me.lhspanel.Controls.Add(Me.lhsPB)
        Me.lhspanel.Controls.Add(Me.lhsHEader)
        Me.lhspanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.lhspanel.Location = New System.Drawing.Point(0, 0)
        Me.lhspanel.Name = "lhspanel"
        Me.lhspanel.Size = New System.Drawing.Size(99, 167)
        Me.lhspanel.TabIndex = 0
        '
        'lhsPB
        '
        Me.lhsPB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lhsPB.Image = CType(resources.GetObject("lhsPB.Image"), System.Drawing.Image)
        Me.lhsPB.Location = New System.Drawing.Point(0, 0)
        Me.lhsPB.Name = "lhsPB"
        Me.lhsPB.Size = New System.Drawing.Size(99, 131)
        Me.lhsPB.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.lhsPB.TabIndex = 1
        Me.lhsPB.TabStop = False
        '
        'lhsHEader
        '
        Me.lhsHEader.Controls.Add(Me.lblHeader)
        Me.lhsHEader.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lhsHEader.Location = New System.Drawing.Point(0, 131)
        Me.lhsHEader.Name = "lhsHEader"
        Me.lhsHEader.Size = New System.Drawing.Size(99, 36)
        Me.lhsHEader.TabIndex = 0
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(4, 4)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(74, 21)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "Help Desk"
        '
        'rhsPanel
        '
        Me.rhsPanel.Controls.Add(Me.pbapple)
        Me.rhsPanel.Controls.Add(Me.lblPubHols)
        Me.rhsPanel.Controls.Add(Me.pbgoogleplay)
        Me.rhsPanel.Controls.Add(Me.lblno2)
        Me.rhsPanel.Controls.Add(Me.lblno1)
        Me.rhsPanel.Controls.Add(Me.pnlContact)
        Me.rhsPanel.Controls.Add(Me.lblHDStatus)
        Me.rhsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rhsPanel.Location = New System.Drawing.Point(0, 0)
        Me.rhsPanel.Name = "rhsPanel"
        Me.rhsPanel.Size = New System.Drawing.Size(406, 167)
        Me.rhsPanel.TabIndex = 1
        '
        'pbapple
        '
        Me.pbapple.BackColor = System.Drawing.Color.Transparent
        Me.pbapple.Image = CType(resources.GetObject("pbapple.Image"), System.Drawing.Image)
        Me.pbapple.Location = New System.Drawing.Point(326, 53)
        Me.pbapple.Name = "pbapple"
        Me.pbapple.Size = New System.Drawing.Size(77, 42)
        Me.pbapple.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbapple.TabIndex = 5
        Me.pbapple.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbapple, "Click to open the app in the App Store")
        '
        'lblPubHols
        '
        Me.lblPubHols.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPubHols.ForeColor = System.Drawing.Color.White
        Me.lblPubHols.Location = New System.Drawing.Point(12, 88)
        Me.lblPubHols.Name = "lblPubHols"
        Me.lblPubHols.Size = New System.Drawing.Size(308, 28)
        Me.lblPubHols.TabIndex = 154
        Me.lblPubHols.Text = "Closed on public holidays"
        Me.lblPubHols.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbgoogleplay
        '
        Me.pbgoogleplay.BackColor = System.Drawing.Color.Transparent
        Me.pbgoogleplay.Image = CType(resources.GetObject("pbgoogleplay.Image"), System.Drawing.Image)
        Me.pbgoogleplay.Location = New System.Drawing.Point(326, 5)
        Me.pbgoogleplay.Name = "pbgoogleplay"
        Me.pbgoogleplay.Size = New System.Drawing.Size(77, 42)
        Me.pbgoogleplay.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbgoogleplay.TabIndex = 4
        Me.pbgoogleplay.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbgoogleplay, "Click to open the app in Google Play")
        '
        'lblno2
        '
        Me.lblno2.AutoSize = True
        Me.lblno2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblno2.Location = New System.Drawing.Point(11, 64)
        Me.lblno2.Name = "lblno2"
        Me.lblno2.Size = New System.Drawing.Size(79, 13)
        Me.lblno2.TabIndex = 153
        Me.lblno2.Tag = ""
        Me.lblno2.Text = "555-0100100"
        '
        'lblno1
        '
        Me.lblno1.AutoSize = True
        Me.lblno1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblno1.Location = New System.Drawing.Point(11, 38)
        Me.lblno1.Name = "lblno1"
        Me.lblno1.Size = New System.Drawing.Size(79, 13)
        Me.lblno1.TabIndex = 152
        Me.lblno1.Tag = ""
        Me.lblno1.Text = "555-0100100"
        '
        'pnlContact
        '
        Me.pnlContact.BackColor = System.Drawing.Color.Transparent
        Me.pnlContact.Controls.Add(Me.pbstaffportal)
        Me.pnlContact.Controls.Add(Me.pbfb)
        Me.pnlContact.Controls.Add(Me.pbpweb)
        Me.pnlContact.Controls.Add(Me.pbemail)
        Me.pnlContact.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlContact.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlContact.Location = New System.Drawing.Point(0, 119)
        Me.pnlContact.Name = "pnlContact"
        Me.pnlContact.Size = New System.Drawing.Size(406, 48)
        Me.pnlContact.TabIndex = 151
        '
        'pbstaffportal
        '
        Me.pbstaffportal.BackColor = System.Drawing.Color.Transparent
        Me.pbstaffportal.Image = CType(resources.GetObject("pbstaffportal.Image"), System.Drawing.Image)
        Me.pbstaffportal.InitialImage = CType(resources.GetObject("pbstaffportal.InitialImage"), System.Drawing.Image)
        Me.pbstaffportal.Location = New System.Drawing.Point(120, 3)
        Me.pbstaffportal.Name = "pbstaffportal"
        Me.pbstaffportal.Size = New System.Drawing.Size(54, 42)
        Me.pbstaffportal.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbstaffportal.TabIndex = 3
        Me.pbstaffportal.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbstaffportal, "Click to enter the staff portal")
        '
        'pbfb
        '
        Me.pbfb.BackColor = System.Drawing.Color.Transparent
        Me.pbfb.Image = CType(resources.GetObject("pbfb.Image"), System.Drawing.Image)
        Me.pbfb.InitialImage = CType(resources.GetObject("pbfb.InitialImage"), System.Drawing.Image)
        Me.pbfb.Location = New System.Drawing.Point(60, 3)
        Me.pbfb.Name = "pbfb"
        Me.pbfb.Size = New System.Drawing.Size(54, 42)
        Me.pbfb.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbfb.TabIndex = 2
        Me.pbfb.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbfb, "Click to open our Facebook page")
        '
        'pbpweb
        '
        Me.pbpweb.BackColor = System.Drawing.Color.Transparent
        Me.pbpweb.Image = CType(resources.GetObject("pbpweb.Image"), System.Drawing.Image)
        Me.pbpweb.InitialImage = CType(resources.GetObject("pbpweb.InitialImage"), System.Drawing.Image)
        Me.pbpweb.Location = New System.Drawing.Point(180, 3)
        Me.pbpweb.Name = "pbpweb"
        Me.pbpweb.Size = New System.Drawing.Size(54, 42)
        Me.pbpweb.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbpweb.TabIndex = 1
        Me.pbpweb.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbpweb, "Click to access the website")
        '
        'pbemail
        '
        Me.pbemail.BackColor = System.Drawing.Color.Transparent
        Me.pbemail.Image = CType(resources.GetObject("pbemail.Image"), System.Drawing.Image)
        Me.pbemail.Location = New System.Drawing.Point(3, 3)
        Me.pbemail.Name = "pbemail"
        Me.pbemail.Size = New System.Drawing.Size(54, 42)
        Me.pbemail.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbemail.TabIndex = 0
        Me.pbemail.TabStop = False
        Me.ToolTip1.SetToolTip(Me.pbemail, "Click to open your default email client")
        '
        'lblHDStatus
        '
        Me.lblHDStatus.AutoSize = True
        Me.lblHDStatus.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHDStatus.Location = New System.Drawing.Point(7, 5)
        Me.lblHDStatus.Name = "lblHDStatus"
        Me.lblHDStatus.Size = New System.Drawing.Size(284, 25)
        Me.lblHDStatus.TabIndex = 150
        Me.lblHDStatus.Tag = "status"
        Me.lblHDStatus.Text = "The Help Desk is now Closed"
        '
        'pnlholder
        '
        Me.pnlholder.Controls.Add(Me.rhsPanel)
        Me.pnlholder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlholder.Location = New System.Drawing.Point(99, 0)
        Me.pnlholder.Name = "pnlholder"
        Me.pnlholder.Size = New System.Drawing.Size(406, 167)
        Me.pnlholder.TabIndex = 2
        '
        'ImagesToUse
        '
        Me.ImagesToUse.ImageStream = CType(resources.GetObject("ImagesToUse.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImagesToUse.TransparentColor = System.Drawing.Color.Transparent
        Me.ImagesToUse.Images.SetKeyName(0, "fb.png")
        '
        'tmrStatus
        '
        Me.tmrStatus.Enabled = True
        '
        'ucthd3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlholder)
        Me.Controls.Add(Me.lhspanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumSize = New System.Drawing.Size(444, 167)
        Me.Name = "ucthd3"
        Me.Size = New System.Drawing.Size(505, 167)
        Me.lhspanel.ResumeLayout(False)
        CType(Me.lhsPB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.lhsHEader.ResumeLayout(False)
        Me.lhsHEader.PerformLayout()
        Me.rhsPanel.ResumeLayout(False)
        Me.rhsPanel.PerformLayout()
        CType(Me.pbapple, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbgoogleplay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlContact.ResumeLayout(False)
        CType(Me.pbstaffportal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbfb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbpweb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbemail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlholder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents lhspanel As System.Windows.Forms.Panel
    Public WithEvents lhsPB As System.Windows.Forms.PictureBox
    Public WithEvents lhsHEader As System.Windows.Forms.Panel
    Public WithEvents rhsPanel As System.Windows.Forms.Panel
    Public WithEvents lblHeader As System.Windows.Forms.Label
    Public WithEvents pnlholder As System.Windows.Forms.Panel
    Public WithEvents ImagesToUse As System.Windows.Forms.ImageList
    Friend WithEvents lblPubHols As System.Windows.Forms.Label
    Friend WithEvents lblno2 As System.Windows.Forms.Label
    Friend WithEvents lblno1 As System.Windows.Forms.Label
    Friend WithEvents pnlContact As System.Windows.Forms.Panel
    Friend WithEvents pbfb As System.Windows.Forms.PictureBox
    Friend WithEvents pbpweb As System.Windows.Forms.PictureBox
    Friend WithEvents pbemail As System.Windows.Forms.PictureBox
    Friend WithEvents lblHDStatus As System.Windows.Forms.Label
    Friend WithEvents tmrStatus As System.Windows.Forms.Timer
    Friend WithEvents pbstaffportal As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents pbgoogleplay As System.Windows.Forms.PictureBox
    Friend WithEvents pbapple As System.Windows.Forms.PictureBox
End Class
End Namespace
