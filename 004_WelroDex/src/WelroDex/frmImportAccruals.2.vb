Option Explicit On
Imports System.IO

Namespace WelroDex
Partial Public Class frmImportAccruals
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportAccruals))
        Me.UctGridConvertedData = New uctGrid()
        Me.pnlWizardOne = New System.Windows.Forms.Panel()
        Me.grpFileDetails = New System.Windows.Forms.GroupBox()
        Me.txtFileToImport = New System.Windows.Forms.TextBox()
        Me.grpDelim = New System.Windows.Forms.GroupBox()
        Me.rdoOtherDelimitation = New System.Windows.Forms.RadioButton()
        Me.rdoSpaceDelimitation = New System.Windows.Forms.RadioButton()
        Me.rdoCommaDelimitation = New System.Windows.Forms.RadioButton()
        Me.rdoSemicolonDelimitation = New System.Windows.Forms.RadioButton()
        Me.txtOtherDelimitation = New System.Windows.Forms.TextBox()
        Me.rdoTabDelimitation = New System.Windows.Forms.RadioButton()
        Me.btnFileToImportBrowse = New System.Windows.Forms.Button()
        Me.lblFileToImport = New System.Windows.Forms.Label()
        Me.btnDefineImportFormat = New System.Windows.Forms.Button()
        Me.lblDataFormat = New System.Windows.Forms.Label()
        Me.cboDataFormat = New System.Windows.Forms.ComboBox()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.pbrXero = New System.Windows.Forms.ProgressBar()
        Me.btnCancelWizard = New System.Windows.Forms.Button()
        Me.btnPreviousStep = New System.Windows.Forms.Button()
        Me.btnNextStep = New System.Windows.Forms.Button()
        Me.pnlWizardTwo = New System.Windows.Forms.Panel()
        Me.pnlDiags = New System.Windows.Forms.Panel()
        Me.grdstats = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkHideUnticked = New System.Windows.Forms.CheckBox()
        Me.chkCheckUncheckAll = New System.Windows.Forms.CheckBox()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.pnlWizardOne.SuspendLayout()
        Me.grpFileDetails.SuspendLayout()
        Me.grpDelim.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlWizardTwo.SuspendLayout()
        Me.pnlDiags.SuspendLayout()
        CType(Me.grdstats, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'UctGridConvertedData
        '
        Me.UctGridConvertedData.AutoResizeColumns = False
        Me.UctGridConvertedData.BackColor = System.Drawing.SystemColors.Window
        Me.UctGridConvertedData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UctGridConvertedData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UctGridConvertedData.Location = New System.Drawing.Point(0, 22)
        Me.UctGridConvertedData.Margin = New System.Windows.Forms.Padding(4)
        Me.UctGridConvertedData.Name = "UctGridConvertedData"
        Me.UctGridConvertedData.Size = New System.Drawing.Size(702, 296)
        Me.UctGridConvertedData.TabIndex = 274
        Me.UctGridConvertedData.usrAdvanced = "10,0,0,0,0,85,Columns:"
        Me.UctGridConvertedData.usrAllowColumnSort = True
        Me.UctGridConvertedData.usrAllowMultiSelect = False
        Me.UctGridConvertedData.usrAllowRowDrag = False
        Me.UctGridConvertedData.usrColHeaderHeight = 40
        Me.UctGridConvertedData.usrColWidthIsPercentage = True
        Me.UctGridConvertedData.usrFrozenColumnCount = 0
        Me.UctGridConvertedData.usrIncludeCommasInNumericValues = False
        Me.UctGridConvertedData.usrRowHeaderWidth = 0
        Me.UctGridConvertedData.usrRowHeight = 22
        Me.UctGridConvertedData.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.UctGridConvertedData.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'pnlWizardOne
        '
        Me.pnlWizardOne.Controls.Add(Me.grpFileDetails)
        Me.pnlWizardOne.Controls.Add(Me.btnDefineImportFormat)
        Me.pnlWizardOne.Controls.Add(Me.lblDataFormat)
        Me.pnlWizardOne.Controls.Add(Me.cboDataFormat)
        Me.pnlWizardOne.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWizardOne.Location = New System.Drawing.Point(0, 51)
        Me.pnlWizardOne.Name = "pnlWizardOne"
        Me.pnlWizardOne.Size = New System.Drawing.Size(858, 404)
        Me.pnlWizardOne.TabIndex = 278
        '
        'grpFileDetails
        '
        Me.grpFileDetails.Controls.Add(Me.txtFileToImport)
        Me.grpFileDetails.Controls.Add(Me.grpDelim)
        Me.grpFileDetails.Controls.Add(Me.btnFileToImportBrowse)
        Me.grpFileDetails.Controls.Add(Me.lblFileToImport)
        Me.grpFileDetails.Font = New System.Drawing.Font("Verdana", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFileDetails.Location = New System.Drawing.Point(44, 114)
        Me.grpFileDetails.Name = "grpFileDetails"
        Me.grpFileDetails.Size = New System.Drawing.Size(561, 100)
        Me.grpFileDetails.TabIndex = 57
        Me.grpFileDetails.TabStop = False
        Me.grpFileDetails.Text = "2. Review the file:"
        '
        'txtFileToImport
        '
        Me.txtFileToImport.Location = New System.Drawing.Point(102, 29)
        Me.txtFileToImport.Name = "txtFileToImport"
        Me.txtFileToImport.Size = New System.Drawing.Size(363, 21)
        Me.txtFileToImport.TabIndex = 49
        '
        'grpDelim
        '
        Me.grpDelim.Controls.Add(Me.rdoOtherDelimitation)
        Me.grpDelim.Controls.Add(Me.rdoSpaceDelimitation)
        Me.grpDelim.Controls.Add(Me.rdoCommaDelimitation)
        Me.grpDelim.Controls.Add(Me.rdoSemicolonDelimitation)
        Me.grpDelim.Controls.Add(Me.txtOtherDelimitation)
        Me.grpDelim.Controls.Add(Me.rdoTabDelimitation)
        Me.grpDelim.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDelim.Location = New System.Drawing.Point(0, 87)
        Me.grpDelim.Name = "grpDelim"
        Me.grpDelim.Size = New System.Drawing.Size(494, 61)
        Me.grpDelim.TabIndex = 56
        Me.grpDelim.TabStop = False
        Me.grpDelim.Text = "3. Select the delimitation:"
        Me.grpDelim.Visible = False
        '
        'rdoOtherDelimitation
        '
        Me.rdoOtherDelimitation.AutoSize = True
        Me.rdoOtherDelimitation.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoOtherDelimitation.Location = New System.Drawing.Point(332, 19)
        Me.rdoOtherDelimitation.Name = "rdoOtherDelimitation"
        Me.rdoOtherDelimitation.Size = New System.Drawing.Size(58, 20)
        Me.rdoOtherDelimitation.TabIndex = 52
        Me.rdoOtherDelimitation.TabStop = True
        Me.rdoOtherDelimitation.Text = "Other:"
        Me.rdoOtherDelimitation.UseVisualStyleBackColor = True
        '
        'rdoSpaceDelimitation
        '
        Me.rdoSpaceDelimitation.AutoSize = True
        Me.rdoSpaceDelimitation.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoSpaceDelimitation.Location = New System.Drawing.Point(263, 19)
        Me.rdoSpaceDelimitation.Name = "rdoSpaceDelimitation"
        Me.rdoSpaceDelimitation.Size = New System.Drawing.Size(66, 20)
        Me.rdoSpaceDelimitation.TabIndex = 48
        Me.rdoSpaceDelimitation.TabStop = True
        Me.rdoSpaceDelimitation.Text = "Space (' ')"
        Me.rdoSpaceDelimitation.UseVisualStyleBackColor = True
        '
        'rdoCommaDelimitation
        '
        Me.rdoCommaDelimitation.AutoSize = True
        Me.rdoCommaDelimitation.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoCommaDelimitation.Location = New System.Drawing.Point(173, 19)
        Me.rdoCommaDelimitation.Name = "rdoCommaDelimitation"
        Me.rdoCommaDelimitation.Size = New System.Drawing.Size(84, 20)
        Me.rdoCommaDelimitation.TabIndex = 47
        Me.rdoCommaDelimitation.TabStop = True
        Me.rdoCommaDelimitation.Text = "Comma"
        Me.rdoCommaDelimitation.UseVisualStyleBackColor = True
        '
        'rdoSemicolonDelimitation
        '
        Me.rdoSemicolonDelimitation.AutoSize = True
        Me.rdoSemicolonDelimitation.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoSemicolonDelimitation.Location = New System.Drawing.Point(77, 19)
        Me.rdoSemicolonDelimitation.Name = "rdoSemicolonDelimitation"
        Me.rdoSemicolonDelimitation.Size = New System.Drawing.Size(90, 20)
        Me.rdoSemicolonDelimitation.TabIndex = 46
        Me.rdoSemicolonDelimitation.TabStop = True
        Me.rdoSemicolonDelimitation.Text = "';'"
        Me.rdoSemicolonDelimitation.UseVisualStyleBackColor = True
        '
        'txtOtherDelimitation
        '
        Me.txtOtherDelimitation.Location = New System.Drawing.Point(396, 20)
        Me.txtOtherDelimitation.MaxLength = 1
        Me.txtOtherDelimitation.Name = "txtOtherDelimitation"
        Me.txtOtherDelimitation.Size = New System.Drawing.Size(32, 22)
        Me.txtOtherDelimitation.TabIndex = 53
        '
        'rdoTabDelimitation
        '
        Me.rdoTabDelimitation.AutoSize = True
        Me.rdoTabDelimitation.Checked = True
        Me.rdoTabDelimitation.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoTabDelimitation.Location = New System.Drawing.Point(20, 19)
        Me.rdoTabDelimitation.Name = "rdoTabDelimitation"
        Me.rdoTabDelimitation.Size = New System.Drawing.Size(51, 20)
        Me.rdoTabDelimitation.TabIndex = 45
        Me.rdoTabDelimitation.TabStop = True
        Me.rdoTabDelimitation.Text = "Tab"
        Me.rdoTabDelimitation.UseVisualStyleBackColor = True
        '
        'btnFileToImportBrowse
        '
        Me.btnFileToImportBrowse.Location = New System.Drawing.Point(471, 27)
        Me.btnFileToImportBrowse.Name = "btnFileToImportBrowse"
        Me.btnFileToImportBrowse.Size = New System.Drawing.Size(32, 23)
        Me.btnFileToImportBrowse.TabIndex = 50
        Me.btnFileToImportBrowse.Text = "..."
        Me.btnFileToImportBrowse.UseVisualStyleBackColor = True
        '
        'lblFileToImport
        '
        Me.lblFileToImport.AutoSize = True
        Me.lblFileToImport.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileToImport.Location = New System.Drawing.Point(6, 30)
        Me.lblFileToImport.Name = "lblFileToImport"
        Me.lblFileToImport.Size = New System.Drawing.Size(90, 16)
        Me.lblFileToImport.TabIndex = 51
        Me.lblFileToImport.Text = "File to Import:"
        '
        'btnDefineImportFormat
        '
        Me.btnDefineImportFormat.Location = New System.Drawing.Point(509, 75)
        Me.btnDefineImportFormat.Name = "btnDefineImportFormat"
        Me.btnDefineImportFormat.Size = New System.Drawing.Size(96, 23)
        Me.btnDefineImportFormat.TabIndex = 55
        Me.btnDefineImportFormat.Text = "Define Format"
        Me.btnDefineImportFormat.UseVisualStyleBackColor = True
        '
        'lblDataFormat
        '
        Me.lblDataFormat.AutoSize = True
        Me.lblDataFormat.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataFormat.Location = New System.Drawing.Point(41, 75)
        Me.lblDataFormat.Name = "lblDataFormat"
        Me.lblDataFormat.Size = New System.Drawing.Size(83, 16)
        Me.lblDataFormat.TabIndex = 44
        Me.lblDataFormat.Text = ""
        '
        'cboDataFormat
        '
        Me.cboDataFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDataFormat.FormattingEnabled = True
        Me.cboDataFormat.Location = New System.Drawing.Point(130, 74)
        Me.cboDataFormat.Name = "cboDataFormat"
        Me.cboDataFormat.Size = New System.Drawing.Size(373, 21)
        Me.cboDataFormat.TabIndex = 43
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.pbrXero)
        Me.pnlBottom.Controls.Add(Me.btnCancelWizard)
        Me.pnlBottom.Controls.Add(Me.btnPreviousStep)
        Me.pnlBottom.Controls.Add(Me.btnNextStep)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 455)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(858, 41)
        Me.pnlBottom.TabIndex = 279
        '
        'pbrXero
        '
        Me.pbrXero.Location = New System.Drawing.Point(144, 8)
        Me.pbrXero.Name = "pbrXero"
        Me.pbrXero.Size = New System.Drawing.Size(214, 23)
        Me.pbrXero.TabIndex = 3
        Me.pbrXero.Visible = False
        '
        'btnCancelWizard
        '
        Me.btnCancelWizard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelWizard.Location = New System.Drawing.Point(773, 8)
        Me.btnCancelWizard.Name = "btnCancelWizard"
        Me.btnCancelWizard.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelWizard.TabIndex = 2
        Me.btnCancelWizard.Text = "Close"
        Me.btnCancelWizard.UseVisualStyleBackColor = True
        '
        'btnPreviousStep
        '
        Me.btnPreviousStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreviousStep.Location = New System.Drawing.Point(593, 8)
        Me.btnPreviousStep.Name = "btnPreviousStep"
        Me.btnPreviousStep.Size = New System.Drawing.Size(75, 23)
        Me.btnPreviousStep.TabIndex = 1
        Me.btnPreviousStep.Text = "< Back"
        Me.btnPreviousStep.UseVisualStyleBackColor = True
        '
        'btnNextStep
        '
        Me.btnNextStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNextStep.Location = New System.Drawing.Point(669, 8)
        Me.btnNextStep.Name = "btnNextStep"
        Me.btnNextStep.Size = New System.Drawing.Size(75, 23)
        Me.btnNextStep.TabIndex = 0
        Me.btnNextStep.Text = "Next >"
        Me.btnNextStep.UseVisualStyleBackColor = True
        '
        'pnlWizardTwo
        '
        Me.pnlWizardTwo.Controls.Add(Me.UctGridConvertedData)
        Me.pnlWizardTwo.Controls.Add(Me.pnlDiags)
        Me.pnlWizardTwo.Controls.Add(Me.Panel1)
        Me.pnlWizardTwo.Location = New System.Drawing.Point(0, 51)
        Me.pnlWizardTwo.Name = "pnlWizardTwo"
        Me.pnlWizardTwo.Size = New System.Drawing.Size(702, 404)
        Me.pnlWizardTwo.TabIndex = 280
        '
        'pnlDiags
        '
        Me.pnlDiags.Controls.Add(Me.grdstats)
        Me.pnlDiags.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlDiags.Location = New System.Drawing.Point(0, 318)
        Me.pnlDiags.Name = "pnlDiags"
        Me.pnlDiags.Size = New System.Drawing.Size(702, 86)
        Me.pnlDiags.TabIndex = 290
        Me.pnlDiags.Visible = False
        '
        'grdstats
        '
        Me.grdstats.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.grdstats.Location = New System.Drawing.Point(3, 7)
        Me.grdstats.Name = "grdstats"
        Me.grdstats.Rows.Count = 3
        Me.grdstats.Rows.DefaultSize = 19
        Me.grdstats.Size = New System.Drawing.Size(580, 72)
        Me.grdstats.TabIndex = 292
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkHideUnticked)
        Me.Panel1.Controls.Add(Me.chkCheckUncheckAll)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(702, 22)
        Me.Panel1.TabIndex = 291
        '
        'chkHideUnticked
        '
        Me.chkHideUnticked.AutoSize = True
        Me.chkHideUnticked.Checked = True
        Me.chkHideUnticked.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHideUnticked.Location = New System.Drawing.Point(148, 3)
        Me.chkHideUnticked.Name = "chkHideUnticked"
        Me.chkHideUnticked.Size = New System.Drawing.Size(151, 17)
        Me.chkHideUnticked.TabIndex = 284
        Me.chkHideUnticked.Text = "Hide Unticked"
        Me.chkHideUnticked.UseVisualStyleBackColor = True
        '
        'chkCheckUncheckAll
        '
        Me.chkCheckUncheckAll.AutoSize = True
        Me.chkCheckUncheckAll.Checked = True
        Me.chkCheckUncheckAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCheckUncheckAll.Location = New System.Drawing.Point(12, 3)
        Me.chkCheckUncheckAll.Name = "chkCheckUncheckAll"
        Me.chkCheckUncheckAll.Size = New System.Drawing.Size(119, 17)
        Me.chkCheckUncheckAll.TabIndex = 282
        Me.chkCheckUncheckAll.Text = "Check/Uncheck All"
        Me.chkCheckUncheckAll.UseVisualStyleBackColor = True
        '
        'lblInstruct
        '
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInstruct.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(858, 51)
        Me.lblInstruct.TabIndex = 281
        Me.lblInstruct.Text = "Import Staff Accruals Wizard"
        '
        'frmImportAccruals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(858, 496)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlWizardOne)
        Me.Controls.Add(Me.pnlWizardTwo)
        Me.Controls.Add(Me.lblInstruct)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportAccruals"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import Roster Accruals Wizard"
        Me.pnlWizardOne.ResumeLayout(False)
        Me.pnlWizardOne.PerformLayout()
        Me.grpFileDetails.ResumeLayout(False)
        Me.grpFileDetails.PerformLayout()
        Me.grpDelim.ResumeLayout(False)
        Me.grpDelim.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlWizardTwo.ResumeLayout(False)
        Me.pnlDiags.ResumeLayout(False)
        CType(Me.grdstats, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
