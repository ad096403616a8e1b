Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreateDepartment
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
        Me.components = New System.ComponentModel.Container()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtMYOBJob = New System.Windows.Forms.TextBox()
        Me.btnTextColour = New System.Windows.Forms.Button()
        Me.btnBGColour = New System.Windows.Forms.Button()
        Me.clrPick = New System.Windows.Forms.ColorDialog()
        Me.cboXeroTrack = New System.Windows.Forms.ComboBox()
        Me.lblMaxText = New System.Windows.Forms.Label()
        Me.lblRatio = New System.Windows.Forms.Label()
        Me.updRatio = New System.Windows.Forms.NumericUpDown()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lblParallelTitle = New System.Windows.Forms.Label()
        Me.cboXeroTrackParallel = New System.Windows.Forms.ComboBox()
        Me.txtMYOBJobParallel = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMaxHours = New System.Windows.Forms.Panel()
        Me.lblMaxHours = New System.Windows.Forms.Label()
        Me.txtMaxHours = New System.Windows.Forms.TextBox()
        CType(Me.updRatio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlMaxHours.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(283, 192)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(202, 192)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(34, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(119, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Department Name :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(159, 5)
        Me.txtName.MaxLength = 14
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(98, 20)
        Me.txtName.TabIndex = 4
        '
        'lblTitle
        '
        Me.lblTitle.Location = New System.Drawing.Point(3, 11)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(149, 17)
        Me.lblTitle.TabIndex = 9
        Me.lblTitle.Text = "MYOB Job Code (7 max) :"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtMYOBJob
        '
        Me.txtMYOBJob.Location = New System.Drawing.Point(157, 9)
        Me.txtMYOBJob.MaxLength = 0
        Me.txtMYOBJob.Name = "txtMYOBJob"
        Me.txtMYOBJob.Size = New System.Drawing.Size(169, 20)
        Me.txtMYOBJob.TabIndex = 8
        '
        'btnTextColour
        '
        Me.btnTextColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTextColour.Location = New System.Drawing.Point(242, 163)
        Me.btnTextColour.Name = "btnTextColour"
        Me.btnTextColour.Size = New System.Drawing.Size(116, 23)
        Me.btnTextColour.TabIndex = 10
        Me.btnTextColour.Text = "Set text Colour"
        Me.ToolTip1.SetToolTip(Me.btnTextColour, StringTable.StringTable.GetMessageText(325902))
        Me.btnTextColour.UseVisualStyleBackColor = True
        '
        'btnBGColour
        '
        Me.btnBGColour.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBGColour.Location = New System.Drawing.Point(120, 163)
        Me.btnBGColour.Name = "btnBGColour"
        Me.btnBGColour.Size = New System.Drawing.Size(116, 23)
        Me.btnBGColour.TabIndex = 11
        Me.btnBGColour.Text = "Set background Colour"
        Me.ToolTip1.SetToolTip(Me.btnBGColour, StringTable.StringTable.GetMessageText(325902))
        Me.btnBGColour.UseVisualStyleBackColor = True
        '
        'clrPick
        '
        '
        'cboXeroTrack
        '
        Me.cboXeroTrack.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXeroTrack.FormattingEnabled = True
        Me.cboXeroTrack.Location = New System.Drawing.Point(159, 7)
        Me.cboXeroTrack.Name = "cboXeroTrack"
        Me.cboXeroTrack.Size = New System.Drawing.Size(170, 21)
        Me.cboXeroTrack.TabIndex = 146
        Me.cboXeroTrack.Visible = False
        '
        'lblMaxText
        '
        Me.lblMaxText.AutoSize = True
        Me.lblMaxText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMaxText.Location = New System.Drawing.Point(263, 9)
        Me.lblMaxText.Name = "lblMaxText"
        Me.lblMaxText.Size = New System.Drawing.Size(74, 13)
        Me.lblMaxText.TabIndex = 147
        Me.lblMaxText.Text = "(1 to 1000)"
        '
        'lblRatio
        '
        Me.lblRatio.Location = New System.Drawing.Point(34, 8)
        Me.lblRatio.Name = "lblRatio"
        Me.lblRatio.Size = New System.Drawing.Size(119, 16)
        Me.lblRatio.TabIndex = 149
        Me.lblRatio.Text = "Dept Ratio :"
        Me.lblRatio.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblRatio.Visible = False
        '
        'updRatio
        '
        Me.updRatio.Location = New System.Drawing.Point(160, 6)
        Me.updRatio.Name = "updRatio"
        Me.updRatio.Size = New System.Drawing.Size(98, 20)
        Me.updRatio.TabIndex = 150
        Me.updRatio.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlMaxHours)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(358, 154)
        Me.Panel1.TabIndex = 151
        '
        'Panel4
        '
        Me.Panel4.AutoSize = True
        Me.Panel4.Controls.Add(Me.updRatio)
        Me.Panel4.Controls.Add(Me.lblRatio)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 92)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(358, 29)
        Me.Panel4.TabIndex = 153
        '
        'Panel5
        '
        Me.Panel5.AutoSize = True
        Me.Panel5.Controls.Add(Me.lblParallelTitle)
        Me.Panel5.Controls.Add(Me.cboXeroTrackParallel)
        Me.Panel5.Controls.Add(Me.txtMYOBJobParallel)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 60)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(358, 32)
        Me.Panel5.TabIndex = 154
        Me.Panel5.Visible = False
        '
        'lblParallelTitle
        '
        Me.lblParallelTitle.Location = New System.Drawing.Point(3, 11)
        Me.lblParallelTitle.Name = "lblParallelTitle"
        Me.lblParallelTitle.Size = New System.Drawing.Size(149, 17)
        Me.lblParallelTitle.TabIndex = 9
        Me.lblParallelTitle.Text = "MYOB Job Code (7 max) :"
        Me.lblParallelTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblParallelTitle.Visible = False
        '
        'cboXeroTrackParallel
        '
        Me.cboXeroTrackParallel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboXeroTrackParallel.FormattingEnabled = True
        Me.cboXeroTrackParallel.Location = New System.Drawing.Point(159, 7)
        Me.cboXeroTrackParallel.Name = "cboXeroTrackParallel"
        Me.cboXeroTrackParallel.Size = New System.Drawing.Size(170, 21)
        Me.cboXeroTrackParallel.TabIndex = 146
        Me.cboXeroTrackParallel.Visible = False
        '
        'txtMYOBJobParallel
        '
        Me.txtMYOBJobParallel.Location = New System.Drawing.Point(157, 9)
        Me.txtMYOBJobParallel.MaxLength = 0
        Me.txtMYOBJobParallel.Name = "txtMYOBJobParallel"
        Me.txtMYOBJobParallel.Size = New System.Drawing.Size(169, 20)
        Me.txtMYOBJobParallel.TabIndex = 8
        Me.txtMYOBJobParallel.Visible = False
        '
        'Panel3
        '
        Me.Panel3.AutoSize = True
        Me.Panel3.Controls.Add(Me.lblTitle)
        Me.Panel3.Controls.Add(Me.cboXeroTrack)
        Me.Panel3.Controls.Add(Me.txtMYOBJob)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 28)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(358, 32)
        Me.Panel3.TabIndex = 152
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.txtName)
        Me.Panel2.Controls.Add(Me.lblMaxText)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(358, 28)
        Me.Panel2.TabIndex = 152
        '
        'pnlMaxHours
        '
        Me.pnlMaxHours.AutoSize = True
        Me.pnlMaxHours.Controls.Add(Me.txtMaxHours)
        Me.pnlMaxHours.Controls.Add(Me.lblMaxHours)
        Me.pnlMaxHours.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMaxHours.Location = New System.Drawing.Point(0, 121)
        Me.pnlMaxHours.Name = "pnlMaxHours"
        Me.pnlMaxHours.Size = New System.Drawing.Size(358, 26)
        Me.pnlMaxHours.TabIndex = 155
        '
        'lblMaxHours
        '
        Me.lblMaxHours.Location = New System.Drawing.Point(33, 7)
        Me.lblMaxHours.Name = "lblMaxHours"
        Me.lblMaxHours.Size = New System.Drawing.Size(119, 16)
        Me.lblMaxHours.TabIndex = 149
        Me.lblMaxHours.Text = "Max Hours :"
        Me.lblMaxHours.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblMaxHours.Visible = False
        '
        'txtMaxHours
        '
        Me.txtMaxHours.Location = New System.Drawing.Point(159, 3)
        Me.txtMaxHours.MaxLength = 14
        Me.txtMaxHours.Name = "txtMaxHours"
        Me.txtMaxHours.Size = New System.Drawing.Size(98, 20)
        Me.txtMaxHours.TabIndex = 150
        '
        'frmCreateDepartment
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(366, 223)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnBGColour)
        Me.Controls.Add(Me.btnTextColour)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreateDepartment"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Department"
        CType(Me.updRatio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlMaxHours.ResumeLayout(False)
        Me.pnlMaxHours.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents txtMYOBJob As System.Windows.Forms.TextBox
    Public WithEvents btnTextColour As System.Windows.Forms.Button
    Public WithEvents btnBGColour As System.Windows.Forms.Button
    Public WithEvents clrPick As System.Windows.Forms.ColorDialog
    Public WithEvents cboXeroTrack As System.Windows.Forms.ComboBox
    Public WithEvents lblMaxText As System.Windows.Forms.Label
    Public WithEvents lblRatio As System.Windows.Forms.Label
    Public WithEvents updRatio As System.Windows.Forms.NumericUpDown
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents Panel4 As System.Windows.Forms.Panel
    Public WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Panel5 As Panel
    Public WithEvents lblParallelTitle As Label
    Public WithEvents cboXeroTrackParallel As ComboBox
    Public WithEvents txtMYOBJobParallel As TextBox
    Public WithEvents pnlMaxHours As Panel
    Public WithEvents txtMaxHours As TextBox
    Public WithEvents lblMaxHours As Label
End Class
End Namespace
