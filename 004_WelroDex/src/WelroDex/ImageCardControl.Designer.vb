Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageCardControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImageCardControl))
        Me.lhspanel = New System.Windows.Forms.Panel()
        Me.lhsHEader = New System.Windows.Forms.Panel()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.lhsPB = New System.Windows.Forms.PictureBox()
        Me.rhsPanel = New System.Windows.Forms.Panel()
        Me.pnlholder = New System.Windows.Forms.Panel()
        Me.ImagesToUse = New System.Windows.Forms.ImageList(Me.components)
        Me.lhspanel.SuspendLayout()
        Me.lhsHEader.SuspendLayout()
        CType(Me.lhsPB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlholder.SuspendLayout()
        Me.SuspendLayout()
        '
        'lhspanel
        '
        Me.lhspanel.AutoScroll = True
        Me.lhspanel.Controls.Add(Me.lhsHEader)
        Me.lhspanel.Controls.Add(Me.lhsPB)
        Me.lhspanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.lhspanel.Location = New System.Drawing.Point(0, 0)
        Me.lhspanel.Name = "lhspanel"
        Me.lhspanel.Size = New System.Drawing.Size(99, 128)
        Me.lhspanel.TabIndex = 0
        '
        'lhsHEader
        '
        Me.lhsHEader.BackColor = System.Drawing.Color.Transparent
        Me.lhsHEader.Controls.Add(Me.lblHeader)
        Me.lhsHEader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lhsHEader.Location = New System.Drawing.Point(0, 92)
        Me.lhsHEader.Name = "lhsHEader"
        Me.lhsHEader.Size = New System.Drawing.Size(99, 36)
        Me.lhsHEader.TabIndex = 0
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Location = New System.Drawing.Point(4, 4)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(39, 13)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "Header"
        '
        'lhsPB
        '
        Me.lhsPB.BackColor = System.Drawing.Color.Transparent
        Me.lhsPB.Dock = System.Windows.Forms.DockStyle.Top
        Me.lhsPB.Image = CType(resources.GetObject("lhsPB.Image"), System.Drawing.Image)
        Me.lhsPB.Location = New System.Drawing.Point(0, 0)
        Me.lhsPB.Name = "lhsPB"
        Me.lhsPB.Size = New System.Drawing.Size(99, 92)
        Me.lhsPB.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.lhsPB.TabIndex = 1
        Me.lhsPB.TabStop = False
        '
        'rhsPanel
        '
        Me.rhsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rhsPanel.Location = New System.Drawing.Point(0, 0)
        Me.rhsPanel.Name = "rhsPanel"
        Me.rhsPanel.Size = New System.Drawing.Size(155, 128)
        Me.rhsPanel.TabIndex = 1
        '
        'pnlholder
        '
        Me.pnlholder.BackColor = System.Drawing.Color.Transparent
        Me.pnlholder.Controls.Add(Me.rhsPanel)
        Me.pnlholder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlholder.Location = New System.Drawing.Point(99, 0)
        Me.pnlholder.Name = "pnlholder"
        Me.pnlholder.Size = New System.Drawing.Size(155, 128)
        Me.pnlholder.TabIndex = 2
        '
        'ImagesToUse
        '
        Me.ImagesToUse.ImageStream = CType(resources.GetObject("ImagesToUse.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImagesToUse.TransparentColor = System.Drawing.Color.Transparent
        Me.ImagesToUse.Images.SetKeyName(0, "")
        Me.ImagesToUse.Images.SetKeyName(1, "sc_uparrow.bmp")
        Me.ImagesToUse.Images.SetKeyName(2, "bluesort.jpg")
        Me.ImagesToUse.Images.SetKeyName(3, "bluesortdown.jpg")
        Me.ImagesToUse.Images.SetKeyName(4, "ico_arrowright.gif")
        Me.ImagesToUse.Images.SetKeyName(5, "ico_arrowdown.bmp")
        Me.ImagesToUse.Images.SetKeyName(6, "ArrowDown.jpg")
        Me.ImagesToUse.Images.SetKeyName(7, "downarrow.bmp")
        Me.ImagesToUse.Images.SetKeyName(8, "plusbutton.jpg")
        Me.ImagesToUse.Images.SetKeyName(9, "minusnew.jpg")
        Me.ImagesToUse.Images.SetKeyName(10, "webicon.jpg")
        Me.ImagesToUse.Images.SetKeyName(11, "PrintCollated.png")
        Me.ImagesToUse.Images.SetKeyName(12, "pdficon.jpg")
        Me.ImagesToUse.Images.SetKeyName(13, "excel_032_2160809_16x16x32.png")
        Me.ImagesToUse.Images.SetKeyName(14, "90891.gif")
        Me.ImagesToUse.Images.SetKeyName(15, "quickreport.jpg")
        Me.ImagesToUse.Images.SetKeyName(16, "batchdata.gif")
        Me.ImagesToUse.Images.SetKeyName(17, "progressX.jpg")
        Me.ImagesToUse.Images.SetKeyName(18, "progress.jpg")
        Me.ImagesToUse.Images.SetKeyName(19, "download-button.png")
        Me.ImagesToUse.Images.SetKeyName(20, "email.jpg")
        '
        'ImageCardControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlholder)
        Me.Controls.Add(Me.lhspanel)
        Me.Name = "ucpnlGB"
        Me.Size = New System.Drawing.Size(254, 128)
        Me.lhspanel.ResumeLayout(False)
        Me.lhsHEader.ResumeLayout(False)
        Me.lhsHEader.PerformLayout()
        CType(Me.lhsPB, System.ComponentModel.ISupportInitialize).EndInit()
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

End Class
End Namespace
