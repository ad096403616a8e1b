Namespace RosterDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class CreateRosterForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.txtTemplate = New System.Windows.Forms.TextBox()
        Me.calStartDate = New System.Windows.Forms.MonthCalendar()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.radRotating = New System.Windows.Forms.RadioButton()
        Me.radTemplate = New System.Windows.Forms.RadioButton()
        Me.grpTemplate = New System.Windows.Forms.GroupBox()
        Me.lstTemplates = New System.Windows.Forms.ListBox()
        Me.chkCopyNames = New System.Windows.Forms.CheckBox()
        Me.radPrevious = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpPrevious = New System.Windows.Forms.GroupBox()
        Me.lstRosters = New System.Windows.Forms.ListBox()
        Me.radBlank = New System.Windows.Forms.RadioButton()
        Me.pnlNavigate = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.grpTemplate.SuspendLayout()
        Me.grpPrevious.SuspendLayout()
        Me.pnlNavigate.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.lblInstruct)
        Me.pnlStep1.Controls.Add(Me.lblTemplate)
        Me.pnlStep1.Controls.Add(Me.txtTemplate)
        Me.pnlStep1.Controls.Add(Me.calStartDate)
        Me.pnlStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(499, 363)
        Me.pnlStep1.TabIndex = 27
        '
        'lblInstruct
        '
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInstruct.Font = New System.Drawing.Font("", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(499, 51)
        Me.lblInstruct.TabIndex = 19
        Me.lblInstruct.Text = ""
        '
        'lblTemplate
        '
        Me.lblTemplate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTemplate.Location = New System.Drawing.Point(146, 170)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(119, 13)
        Me.lblTemplate.TabIndex = 23
        Me.lblTemplate.Text = ""
        Me.lblTemplate.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblTemplate.Visible = False
        '
        'txtTemplate
        '
        Me.txtTemplate.Location = New System.Drawing.Point(271, 167)
        Me.txtTemplate.MaxLength = 14
        Me.txtTemplate.Name = "txtTemplate"
        Me.txtTemplate.Size = New System.Drawing.Size(112, 20)
        Me.txtTemplate.TabIndex = 22
        Me.txtTemplate.Visible = False
        '
        'calStartDate
        '
        Me.calStartDate.Location = New System.Drawing.Point(151, 102)
        Me.calStartDate.MaxSelectionCount = 1
        Me.calStartDate.Name = "calStartDate"
        Me.calStartDate.TabIndex = 21
        Me.calStartDate.Visible = False
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.radRotating)
        Me.pnlStep2.Controls.Add(Me.radTemplate)
        Me.pnlStep2.Controls.Add(Me.grpTemplate)
        Me.pnlStep2.Controls.Add(Me.chkCopyNames)
        Me.pnlStep2.Controls.Add(Me.radPrevious)
        Me.pnlStep2.Controls.Add(Me.Label4)
        Me.pnlStep2.Controls.Add(Me.grpPrevious)
        Me.pnlStep2.Controls.Add(Me.radBlank)
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(499, 363)
        Me.pnlStep2.TabIndex = 28
        Me.pnlStep2.Visible = False
        '
        'radRotating
        '
        Me.radRotating.Font = New System.Drawing.Font("", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radRotating.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radRotating.Location = New System.Drawing.Point(271, 52)
        Me.radRotating.Name = "radRotating"
        Me.radRotating.Size = New System.Drawing.Size(194, 47)
        Me.radRotating.TabIndex = 1
        Me.radRotating.Text = ""
        Me.radRotating.UseVisualStyleBackColor = True
        '
        'radTemplate
        '
        Me.radTemplate.Font = New System.Drawing.Font("", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radTemplate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radTemplate.Location = New System.Drawing.Point(271, 104)
        Me.radTemplate.Name = "radTemplate"
        Me.radTemplate.Size = New System.Drawing.Size(200, 38)
        Me.radTemplate.TabIndex = 4
        Me.radTemplate.Text = ""
        Me.radTemplate.UseVisualStyleBackColor = True
        '
        'grpTemplate
        '
        Me.grpTemplate.Controls.Add(Me.lstTemplates)
        Me.grpTemplate.Enabled = False
        Me.grpTemplate.Location = New System.Drawing.Point(256, 115)
        Me.grpTemplate.Name = "grpTemplate"
        Me.grpTemplate.Size = New System.Drawing.Size(237, 164)
        Me.grpTemplate.TabIndex = 21
        Me.grpTemplate.TabStop = False
        '
        'lstTemplates
        '
        Me.lstTemplates.Font = New System.Drawing.Font("", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstTemplates.FormattingEnabled = True
        Me.lstTemplates.ItemHeight = 16
        Me.lstTemplates.Location = New System.Drawing.Point(15, 33)
        Me.lstTemplates.Name = "lstTemplates"
        Me.lstTemplates.Size = New System.Drawing.Size(194, 116)
        Me.lstTemplates.TabIndex = 5
        '
        'chkCopyNames
        '
        Me.chkCopyNames.AutoSize = True
        Me.chkCopyNames.Enabled = False
        Me.chkCopyNames.Font = New System.Drawing.Font("", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCopyNames.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkCopyNames.Location = New System.Drawing.Point(151, 285)
        Me.chkCopyNames.Name = "chkCopyNames"
        Me.chkCopyNames.Size = New System.Drawing.Size(174, 20)
        Me.chkCopyNames.TabIndex = 6
        Me.chkCopyNames.Text = ""
        Me.chkCopyNames.UseVisualStyleBackColor = True
        '
        'radPrevious
        '
        Me.radPrevious.Font = New System.Drawing.Font("", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radPrevious.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radPrevious.Location = New System.Drawing.Point(28, 103)
        Me.radPrevious.Name = "radPrevious"
        Me.radPrevious.Size = New System.Drawing.Size(216, 38)
        Me.radPrevious.TabIndex = 2
        Me.radPrevious.Text = ""
        Me.radPrevious.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = New System.Drawing.Font("", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(499, 51)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = ""
        '
        'grpPrevious
        '
        Me.grpPrevious.Controls.Add(Me.lstRosters)
        Me.grpPrevious.Enabled = False
        Me.grpPrevious.Location = New System.Drawing.Point(13, 114)
        Me.grpPrevious.Name = "grpPrevious"
        Me.grpPrevious.Size = New System.Drawing.Size(237, 164)
        Me.grpPrevious.TabIndex = 3
        Me.grpPrevious.TabStop = False
        '
        'lstRosters
        '
        Me.lstRosters.Font = New System.Drawing.Font("", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstRosters.FormattingEnabled = True
        Me.lstRosters.ItemHeight = 16
        Me.lstRosters.Location = New System.Drawing.Point(15, 33)
        Me.lstRosters.Name = "lstRosters"
        Me.lstRosters.Size = New System.Drawing.Size(194, 116)
        Me.lstRosters.TabIndex = 3
        '
        'radBlank
        '
        Me.radBlank.AutoSize = True
        Me.radBlank.Checked = True
        Me.radBlank.Font = New System.Drawing.Font("", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radBlank.ForeColor = System.Drawing.SystemColors.ControlText
        Me.radBlank.Location = New System.Drawing.Point(28, 65)
        Me.radBlank.Name = "radBlank"
        Me.radBlank.Size = New System.Drawing.Size(170, 20)
        Me.radBlank.TabIndex = 0
        Me.radBlank.TabStop = True
        Me.radBlank.Text = ""
        Me.radBlank.UseVisualStyleBackColor = True
        '
        'pnlNavigate
        '
        Me.pnlNavigate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlNavigate.Controls.Add(Me.btnCancel)
        Me.pnlNavigate.Controls.Add(Me.btnNext)
        Me.pnlNavigate.Controls.Add(Me.btnCreate)
        Me.pnlNavigate.Controls.Add(Me.btnPrev)
        Me.pnlNavigate.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNavigate.Location = New System.Drawing.Point(0, 309)
        Me.pnlNavigate.Name = "pnlNavigate"
        Me.pnlNavigate.Size = New System.Drawing.Size(499, 54)
        Me.pnlNavigate.TabIndex = 30
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(410, 14)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.Location = New System.Drawing.Point(248, 14)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 8
        Me.btnNext.Text = ""
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreate.Enabled = False
        Me.btnCreate.Location = New System.Drawing.Point(329, 14)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 9
        Me.btnCreate.Text = ""
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnPrev
        '
        Me.btnPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrev.Enabled = False
        Me.btnPrev.Location = New System.Drawing.Point(167, 14)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(75, 23)
        Me.btnPrev.TabIndex = 7
        Me.btnPrev.Text = ""
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'CreateRosterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(499, 363)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlNavigate)
        Me.Controls.Add(Me.pnlStep1)
        Me.Controls.Add(Me.pnlStep2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateRosterForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep2.PerformLayout()
        Me.grpTemplate.ResumeLayout(False)
        Me.grpPrevious.ResumeLayout(False)
        Me.pnlNavigate.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents pnlStep1 As System.Windows.Forms.Panel
    Public WithEvents calStartDate As System.Windows.Forms.MonthCalendar
    Public WithEvents lblInstruct As System.Windows.Forms.Label
    Public WithEvents pnlStep2 As System.Windows.Forms.Panel
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents grpPrevious As System.Windows.Forms.GroupBox
    Public WithEvents chkCopyNames As System.Windows.Forms.CheckBox
    Public WithEvents lstRosters As System.Windows.Forms.ListBox
    Public WithEvents radPrevious As System.Windows.Forms.RadioButton
    Public WithEvents radBlank As System.Windows.Forms.RadioButton
    Public WithEvents pnlNavigate As System.Windows.Forms.Panel
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnNext As System.Windows.Forms.Button
    Public WithEvents btnCreate As System.Windows.Forms.Button
    Public WithEvents btnPrev As System.Windows.Forms.Button
    Public WithEvents radTemplate As System.Windows.Forms.RadioButton
    Public WithEvents grpTemplate As System.Windows.Forms.GroupBox
    Public WithEvents lstTemplates As System.Windows.Forms.ListBox
    Public WithEvents radRotating As System.Windows.Forms.RadioButton
    Public WithEvents lblTemplate As System.Windows.Forms.Label
    Public WithEvents txtTemplate As System.Windows.Forms.TextBox
End Class
End Namespace
