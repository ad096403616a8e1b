Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSurveyAnswerPanel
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucSurveyAnswerPanel))
        Me.pnlQtextHolder = New System.Windows.Forms.Panel
        Me.lblQno = New System.Windows.Forms.Label
        Me.pnlPbHolder = New System.Windows.Forms.Panel
        Me.pbQStatus = New System.Windows.Forms.PictureBox
        Me.pnlFreeText = New System.Windows.Forms.Panel
        Me.txtAnswerBox = New System.Windows.Forms.TextBox
        Me.pnlMultiChoice = New System.Windows.Forms.Panel
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.pbError = New System.Windows.Forms.PictureBox
        Me.pbok = New System.Windows.Forms.PictureBox
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblProgress = New System.Windows.Forms.Label
        Me.imgQStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlQtextHolder.SuspendLayout()
        Me.pnlPbHolder.SuspendLayout()
        CType(Me.pbQStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFreeText.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.pbError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlQtextHolder
        '
        Me.pnlQtextHolder.Controls.Add(Me.lblQno)
        Me.pnlQtextHolder.Controls.Add(Me.pnlPbHolder)
        Me.pnlQtextHolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlQtextHolder.Location = New System.Drawing.Point(0, 46)
        Me.pnlQtextHolder.Name = "pnlQtextHolder"
        Me.pnlQtextHolder.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
        Me.pnlQtextHolder.Size = New System.Drawing.Size(600, 53)
        Me.pnlQtextHolder.TabIndex = 0
        '
        'lblQno
        '
        Me.lblQno.Location = New System.Drawing.Point(3, 3)
        Me.lblQno.Name = "lblQno"
        Me.lblQno.Size = New System.Drawing.Size(70, 13)
        Me.lblQno.TabIndex = 0
        Me.lblQno.Text = ""
        '
        'pnlPbHolder
        '
        Me.pnlPbHolder.Controls.Add(Me.pbQStatus)
        Me.pnlPbHolder.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlPbHolder.Location = New System.Drawing.Point(552, 5)
        Me.pnlPbHolder.Name = "pnlPbHolder"
        Me.pnlPbHolder.Size = New System.Drawing.Size(48, 48)
        Me.pnlPbHolder.TabIndex = 2
        '
        'pbQStatus
        '
        Me.pbQStatus.Dock = System.Windows.Forms.DockStyle.Top
        Me.pbQStatus.Location = New System.Drawing.Point(0, 0)
        Me.pbQStatus.Name = "pbQStatus"
        Me.pbQStatus.Size = New System.Drawing.Size(48, 26)
        Me.pbQStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbQStatus.TabIndex = 1
        Me.pbQStatus.TabStop = False
        '
        'pnlFreeText
        '
        Me.pnlFreeText.Controls.Add(Me.txtAnswerBox)
        Me.pnlFreeText.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFreeText.Location = New System.Drawing.Point(0, 99)
        Me.pnlFreeText.Name = "pnlFreeText"
        Me.pnlFreeText.Size = New System.Drawing.Size(600, 36)
        Me.pnlFreeText.TabIndex = 1
        '
        'txtAnswerBox
        '
        Me.txtAnswerBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAnswerBox.Location = New System.Drawing.Point(4, 7)
        Me.txtAnswerBox.Multiline = True
        Me.txtAnswerBox.Name = "txtAnswerBox"
        Me.txtAnswerBox.Size = New System.Drawing.Size(581, 20)
        Me.txtAnswerBox.TabIndex = 0
        '
        'pnlMultiChoice
        '
        Me.pnlMultiChoice.AutoScroll = True
        Me.pnlMultiChoice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMultiChoice.Location = New System.Drawing.Point(0, 135)
        Me.pnlMultiChoice.Name = "pnlMultiChoice"
        Me.pnlMultiChoice.Size = New System.Drawing.Size(600, 236)
        Me.pnlMultiChoice.TabIndex = 2
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.pbError)
        Me.pnlButtons.Controls.Add(Me.pbok)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 302)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(600, 69)
        Me.pnlButtons.TabIndex = 3
        '
        'pbError
        '
        Me.pbError.Image = CType(resources.GetObject("pbError.Image"), System.Drawing.Image)
        Me.pbError.Location = New System.Drawing.Point(65, 6)
        Me.pbError.Name = "pbError"
        Me.pbError.Size = New System.Drawing.Size(50, 44)
        Me.pbError.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbError.TabIndex = 5
        Me.pbError.TabStop = False
        Me.pbError.Visible = False
        '
        'pbok
        '
        Me.pbok.Image = CType(resources.GetObject("pbok.Image"), System.Drawing.Image)
        Me.pbok.Location = New System.Drawing.Point(9, 6)
        Me.pbok.Name = "pbok"
        Me.pbok.Size = New System.Drawing.Size(50, 44)
        Me.pbok.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbok.TabIndex = 4
        Me.pbok.TabStop = False
        Me.pbok.Visible = False
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblProgress)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(600, 46)
        Me.pnlTop.TabIndex = 4
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(22, 16)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(69, 13)
        Me.lblProgress.TabIndex = 0
        Me.lblProgress.Text = ""
        '
        'imgQStatus
        '
        Me.imgQStatus.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgQStatus.ImageSize = New System.Drawing.Size(32, 32)
        Me.imgQStatus.TransparentColor = System.Drawing.Color.Transparent
        '
        'ucSurveyAnswerPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlMultiChoice)
        Me.Controls.Add(Me.pnlFreeText)
        Me.Controls.Add(Me.pnlQtextHolder)
        Me.Controls.Add(Me.pnlTop)
        Me.MaximumSize = New System.Drawing.Size(600, 500)
        Me.Name = "ucSurveyAnswerPanel"
        Me.Size = New System.Drawing.Size(600, 371)
        Me.pnlQtextHolder.ResumeLayout(False)
        Me.pnlPbHolder.ResumeLayout(False)
        CType(Me.pbQStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFreeText.ResumeLayout(False)
        Me.pnlFreeText.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        CType(Me.pbError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlQtextHolder As System.Windows.Forms.Panel
    Friend WithEvents lblQno As System.Windows.Forms.Label
    Friend WithEvents pnlFreeText As System.Windows.Forms.Panel
    Friend WithEvents txtAnswerBox As System.Windows.Forms.TextBox
    Friend WithEvents pnlMultiChoice As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents pbQStatus As System.Windows.Forms.PictureBox
    Friend WithEvents imgQStatus As System.Windows.Forms.ImageList
    Friend WithEvents pnlPbHolder As System.Windows.Forms.Panel
    Friend WithEvents pbError As System.Windows.Forms.PictureBox
    Friend WithEvents pbok As System.Windows.Forms.PictureBox

End Class
End Namespace
