Namespace WelroDex
Partial Class frmNewLookImportAccruals
    Inherits frmImportAccruals

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookImportAccruals))
        Me.NewTitleBar1 = New NewTitleBar()
        Me.nssMain = New ClientControls.ButtonListPanel()
        Me.nbtPrevious = New NewButton()
        Me.nbtNext = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.nlpnlImport = New System.Windows.Forms.Panel()
        Me.nlgrdStats = New NewFlexGrid()
        Me.nlchkShowImportRowsOnly = New NewCheckBox()
        Me.nlGridConverted = New NewuctGrid()
        Me.nlchkCheckAll = New NewCheckBox()
        Me.nlpnlFormat = New System.Windows.Forms.Panel()
        Me.nlbtnDefineImportFormat = New NewButton()
        Me.nlgrpFileDetails = New System.Windows.Forms.GroupBox()
        Me.nllblSelectFile = New NewLabel()
        Me.nlbtnImport = New NewButton()
        Me.nltxtSelectFile = New NewTextBox()
        Me.nlcboFormat = New NewCombo()
        Me.nllblFormat = New NewLabel()
        Me.nlProgress = New NewProgressBar()
        Me.pnlWizardOne.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.pnlWizardTwo.SuspendLayout()
        Me.grpDelim.SuspendLayout()
        Me.grpFileDetails.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlDiags.SuspendLayout()
        CType(Me.grdstats, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpnlImport.SuspendLayout()
        CType(Me.nlgrdStats, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nlpnlFormat.SuspendLayout()
        Me.nlgrpFileDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'UctGridConvertedData
        '
        Me.UctGridConvertedData.Dock = System.Windows.Forms.DockStyle.None
        Me.UctGridConvertedData.Location = New System.Drawing.Point(100, 100)
        Me.UctGridConvertedData.Size = New System.Drawing.Size(0, 0)
        Me.UctGridConvertedData.usrAdvanced = StringTable.StringTable.GetMessageText(331154)
        '
        'pnlWizardOne
        '
        Me.pnlWizardOne.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlWizardOne.Location = New System.Drawing.Point(100, 100)
        Me.pnlWizardOne.Size = New System.Drawing.Size(0, 0)
        '
        'lblDataFormat
        '
        Me.lblDataFormat.Location = New System.Drawing.Point(100, 100)
        '
        'cboDataFormat
        '
        Me.cboDataFormat.Location = New System.Drawing.Point(100, 100)
        Me.cboDataFormat.Size = New System.Drawing.Size(0, 21)
        '
        'rdoTabDelimitation
        '
        Me.rdoTabDelimitation.Location = New System.Drawing.Point(100, 100)
        '
        'txtOtherDelimitation
        '
        Me.txtOtherDelimitation.Location = New System.Drawing.Point(100, 100)
        Me.txtOtherDelimitation.Size = New System.Drawing.Size(0, 22)
        '
        'rdoSemicolonDelimitation
        '
        Me.rdoSemicolonDelimitation.Location = New System.Drawing.Point(100, 100)
        '
        'rdoOtherDelimitation
        '
        Me.rdoOtherDelimitation.Location = New System.Drawing.Point(100, 100)
        '
        'rdoCommaDelimitation
        '
        Me.rdoCommaDelimitation.Location = New System.Drawing.Point(100, 100)
        '
        'lblFileToImport
        '
        Me.lblFileToImport.Location = New System.Drawing.Point(100, 100)
        '
        'rdoSpaceDelimitation
        '
        Me.rdoSpaceDelimitation.Location = New System.Drawing.Point(100, 100)
        '
        'btnFileToImportBrowse
        '
        Me.btnFileToImportBrowse.Location = New System.Drawing.Point(100, 100)
        Me.btnFileToImportBrowse.Size = New System.Drawing.Size(0, 0)
        '
        'txtFileToImport
        '
        Me.txtFileToImport.Location = New System.Drawing.Point(100, 100)
        Me.txtFileToImport.Size = New System.Drawing.Size(0, 21)
        '
        'pnlBottom
        '
        Me.pnlBottom.Location = New System.Drawing.Point(3, 725)
        Me.pnlBottom.Size = New System.Drawing.Size(1018, 0)
        '
        'pbrXero
        '
        Me.pbrXero.Location = New System.Drawing.Point(100, 100)
        Me.pbrXero.Size = New System.Drawing.Size(0, 0)
        '
        'btnCancelWizard
        '
        Me.btnCancelWizard.Location = New System.Drawing.Point(6914, 90)
        Me.btnCancelWizard.Size = New System.Drawing.Size(0, 0)
        '
        'btnPreviousStep
        '
        Me.btnPreviousStep.Location = New System.Drawing.Point(6914, 90)
        Me.btnPreviousStep.Size = New System.Drawing.Size(0, 0)
        '
        'btnNextStep
        '
        Me.btnNextStep.Location = New System.Drawing.Point(6914, 90)
        Me.btnNextStep.Size = New System.Drawing.Size(0, 0)
        '
        'pnlWizardTwo
        '
        Me.pnlWizardTwo.Location = New System.Drawing.Point(100, 100)
        Me.pnlWizardTwo.Size = New System.Drawing.Size(0, 0)
        '
        'lblInstruct
        '
        Me.lblInstruct.Location = New System.Drawing.Point(3, 99)
        Me.lblInstruct.Size = New System.Drawing.Size(1018, 0)
        '
        'chkCheckUncheckAll
        '
        Me.chkCheckUncheckAll.Location = New System.Drawing.Point(100, 100)
        '
        'grpDelim
        '
        Me.grpDelim.Location = New System.Drawing.Point(100, 100)
        Me.grpDelim.Size = New System.Drawing.Size(0, 0)
        '
        'btnDefineImportFormat
        '
        Me.btnDefineImportFormat.Location = New System.Drawing.Point(100, 100)
        Me.btnDefineImportFormat.Size = New System.Drawing.Size(0, 0)
        '
        'grpFileDetails
        '
        Me.grpFileDetails.Location = New System.Drawing.Point(100, 100)
        Me.grpFileDetails.Size = New System.Drawing.Size(0, 0)
        '
        'Panel1
        '
        Me.Panel1.Size = New System.Drawing.Size(0, 0)
        '
        'pnlDiags
        '
        Me.pnlDiags.Location = New System.Drawing.Point(0, 0)
        Me.pnlDiags.Size = New System.Drawing.Size(0, 0)
        '
        'grdstats
        '
        Me.grdstats.Rows.Count = 3
        Me.grdstats.Rows.DefaultSize = 19
        '
        'chkHideUnticked
        '
        Me.chkHideUnticked.Location = New System.Drawing.Point(100, 100)
        '
        'NewTitleBar1
        '
        Me.NewTitleBar1.BackColor = System.Drawing.Color.White
        Me.NewTitleBar1.ButtonHoverBackground = System.Drawing.Color.FromArgb(63, 63, 65)
        Me.NewTitleBar1.ControlBoxImageColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.NewTitleBar1.HighlightColor = System.Drawing.Color.DarkGray
        Me.NewTitleBar1.HighlightOnClick = True
        Me.NewTitleBar1.Icon = CType(resources.GetObject(StringTable.StringTable.GetMessageText(443266)), System.Drawing.Image)
        Me.NewTitleBar1.IconStyle = NewTitleBar.ICON_STYLE.FarLeft
        Me.NewTitleBar1.IconVisible = NewTitleBar.ICON_VISIBLE.No
        Me.NewTitleBar1.Location = New System.Drawing.Point(3, 3)
        Me.NewTitleBar1.Name = StringTable.StringTable.GetMessageText(443304)
        Me.NewTitleBar1.Resizable = False
        Me.NewTitleBar1.RoundedCorners = True
        Me.NewTitleBar1.Size = New System.Drawing.Size(1018, 96)
        Me.NewTitleBar1.TabIndex = 72
        Me.NewTitleBar1.Text = StringTable.StringTable.GetMessageText(870146)
        Me.NewTitleBar1.TextStyle = NewTitleBar.TEXT_STYLE.LeftCorner
        Me.NewTitleBar1.TitleVisible = True
        '
        'nssMain
        '
        Me.nssMain.SetAllowWrap(False)
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.SetGapSize(3)
        Me.nssMain.SetButtonWidthValue(130)
        Me.nssMain.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nssMain.SetSearchText(Nothing)
        Me.nssMain.Items = CType(resources.GetObject(StringTable.StringTable.GetMessageText(856690)), System.Collections.Generic.List(Of String))
        Me.nssMain.Location = New System.Drawing.Point(23, 107)
        Me.nssMain.Margin = New System.Windows.Forms.Padding(4)
        Me.nssMain.MaximumSize = New System.Drawing.Size(3840, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(375, 40)
        Me.nssMain.Name = StringTable.StringTable.GetMessageText(856720)
        Me.nssMain.SetFontSize(9.749999!)
        Me.nssMain.SetButtonWidth(130)
        Me.nssMain.SelectedIndex = 0
        Me.nssMain.Size = New System.Drawing.Size(981, 40)
        Me.nssMain.TabIndex = 282
        '
        'nbtPrevious
        '
        Me.nbtPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrevious.FlatAppearance.BorderSize = 0
        Me.nbtPrevious.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrevious.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrevious.Highlight = True
        Me.nbtPrevious.InvertBorder = True
        Me.nbtPrevious.Location = New System.Drawing.Point(757, 668)
        Me.nbtPrevious.Name = StringTable.StringTable.GetMessageText(870180)
        Me.nbtPrevious.OverrideButtonColours = False
        Me.nbtPrevious.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrevious.Size = New System.Drawing.Size(115, 33)
        Me.nbtPrevious.Style = NewButton.NewButtonStyle.BACK
        Me.nbtPrevious.TabIndex = 285
        Me.nbtPrevious.Text = StringTable.StringTable.GetMessageText(870206)
        Me.nbtPrevious.UseVisualStyleBackColor = False
        Me.nbtPrevious.VeryRound = False
        '
        'nbtNext
        '
        Me.nbtNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtNext.FlatAppearance.BorderSize = 0
        Me.nbtNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtNext.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtNext.Highlight = True
        Me.nbtNext.InvertBorder = True
        Me.nbtNext.Location = New System.Drawing.Point(878, 668)
        Me.nbtNext.Name = StringTable.StringTable.GetMessageText(870226)
        Me.nbtNext.OverrideButtonColours = False
        Me.nbtNext.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtNext.Size = New System.Drawing.Size(115, 33)
        Me.nbtNext.Style = NewButton.NewButtonStyle.FORWARD
        Me.nbtNext.TabIndex = 284
        Me.nbtNext.Text = StringTable.StringTable.GetMessageText(229556)
        Me.nbtNext.UseVisualStyleBackColor = False
        Me.nbtNext.VeryRound = False
        '
        'nbtCancel
        '
        Me.nbtCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCancel.FlatAppearance.BorderSize = 0
        Me.nbtCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCancel.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCancel.Highlight = False
        Me.nbtCancel.InvertBorder = True
        Me.nbtCancel.Location = New System.Drawing.Point(636, 668)
        Me.nbtCancel.Name = StringTable.StringTable.GetMessageText(634660)
        Me.nbtCancel.OverrideButtonColours = False
        Me.nbtCancel.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCancel.Size = New System.Drawing.Size(115, 33)
        Me.nbtCancel.Style = NewButton.NewButtonStyle.CANCEL
        Me.nbtCancel.TabIndex = 283
        Me.nbtCancel.Text = StringTable.StringTable.GetMessageText(35348)
        Me.nbtCancel.UseVisualStyleBackColor = False
        Me.nbtCancel.VeryRound = False
        '
        'nlpnlImport
        '
        Me.nlpnlImport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpnlImport.Controls.Add(Me.nlgrdStats)
        Me.nlpnlImport.Controls.Add(Me.nlchkShowImportRowsOnly)
        Me.nlpnlImport.Controls.Add(Me.nlGridConverted)
        Me.nlpnlImport.Controls.Add(Me.nlchkCheckAll)
        Me.nlpnlImport.Location = New System.Drawing.Point(24, 159)
        Me.nlpnlImport.Name = StringTable.StringTable.GetMessageText(870244)
        Me.nlpnlImport.Size = New System.Drawing.Size(981, 493)
        Me.nlpnlImport.TabIndex = 286
        '
        'nlgrdStats
        '
        Me.nlgrdStats.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlgrdStats.BackColor = System.Drawing.Color.White
        Me.nlgrdStats.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.nlgrdStats.ColumnInfo = StringTable.StringTable.GetMessageText(443526)
        Me.nlgrdStats.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlgrdStats.Location = New System.Drawing.Point(21, 357)
        Me.nlgrdStats.Name = StringTable.StringTable.GetMessageText(870270)
        Me.nlgrdStats.Rows.DefaultSize = 22
        Me.nlgrdStats.Rows.MinSize = 35
        Me.nlgrdStats.Size = New System.Drawing.Size(949, 133)
        Me.nlgrdStats.StyleInfo = resources.GetString(StringTable.StringTable.GetMessageText(870294))
        Me.nlgrdStats.TabIndex = 9
        Me.nlgrdStats.Tree.LineColor = System.Drawing.Color.Empty
        Me.nlgrdStats.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.nlgrdStats.Visible = False
        '
        'nlchkShowImportRowsOnly
        '
        Me.nlchkShowImportRowsOnly.AutoSize = True
        Me.nlchkShowImportRowsOnly.BackColor = System.Drawing.Color.Transparent
        Me.nlchkShowImportRowsOnly.Checked = True
        Me.nlchkShowImportRowsOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkShowImportRowsOnly.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkShowImportRowsOnly.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkShowImportRowsOnly.Highlight = False
        Me.nlchkShowImportRowsOnly.Location = New System.Drawing.Point(243, 7)
        Me.nlchkShowImportRowsOnly.Name = StringTable.StringTable.GetMessageText(870338)
        Me.nlchkShowImportRowsOnly.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkShowImportRowsOnly.Size = New System.Drawing.Size(231, 33)
        Me.nlchkShowImportRowsOnly.TabIndex = 7
        Me.nlchkShowImportRowsOnly.Text = StringTable.StringTable.GetMessageText(332726)
        Me.nlchkShowImportRowsOnly.UseVisualStyleBackColor = False
        '
        'nlGridConverted
        '
        Me.nlGridConverted.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlGridConverted.AutoResizeColumns = False
        Me.nlGridConverted.BackColor = System.Drawing.Color.White
        Me.nlGridConverted.FontForDisplay = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 10.0!, System.Drawing.FontStyle.Bold)
        Me.nlGridConverted.ForeColor = System.Drawing.Color.Black
        Me.nlGridConverted.Location = New System.Drawing.Point(21, 46)
        Me.nlGridConverted.Name = StringTable.StringTable.GetMessageText(870388)
        Me.nlGridConverted.Size = New System.Drawing.Size(949, 442)
        Me.nlGridConverted.TabIndex = 6
        Me.nlGridConverted.usrAdvanced = ""
        Me.nlGridConverted.usrAllowColumnSort = False
        Me.nlGridConverted.usrAllowMultiSelect = False
        Me.nlGridConverted.usrAllowRowDrag = False
        Me.nlGridConverted.usrColHeaderHeight = 35
        Me.nlGridConverted.usrColWidthIsPercentage = True
        Me.nlGridConverted.usrFrozenColumnCount = 0
        Me.nlGridConverted.usrIncludeCommasInNumericValues = False
        Me.nlGridConverted.usrRowHeaderWidth = 20
        Me.nlGridConverted.usrRowHeight = 35
        Me.nlGridConverted.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.nlGridConverted.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'nlchkCheckAll
        '
        Me.nlchkCheckAll.AutoSize = True
        Me.nlchkCheckAll.BackColor = System.Drawing.Color.Transparent
        Me.nlchkCheckAll.Checked = True
        Me.nlchkCheckAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nlchkCheckAll.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkCheckAll.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkCheckAll.Highlight = False
        Me.nlchkCheckAll.Location = New System.Drawing.Point(14, 10)
        Me.nlchkCheckAll.Name = StringTable.StringTable.GetMessageText(870422)
        Me.nlchkCheckAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkCheckAll.Size = New System.Drawing.Size(185, 33)
        Me.nlchkCheckAll.TabIndex = 5
        Me.nlchkCheckAll.Text = StringTable.StringTable.GetMessageText(870452)
        Me.nlchkCheckAll.UseVisualStyleBackColor = False
        '
        'nlpnlFormat
        '
        Me.nlpnlFormat.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpnlFormat.Controls.Add(Me.nlbtnDefineImportFormat)
        Me.nlpnlFormat.Controls.Add(Me.nlgrpFileDetails)
        Me.nlpnlFormat.Controls.Add(Me.nlcboFormat)
        Me.nlpnlFormat.Controls.Add(Me.nllblFormat)
        Me.nlpnlFormat.Location = New System.Drawing.Point(25, 158)
        Me.nlpnlFormat.Name = StringTable.StringTable.GetMessageText(870494)
        Me.nlpnlFormat.Size = New System.Drawing.Size(980, 492)
        Me.nlpnlFormat.TabIndex = 287
        '
        'nlbtnDefineImportFormat
        '
        Me.nlbtnDefineImportFormat.FlatAppearance.BorderSize = 0
        Me.nlbtnDefineImportFormat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnDefineImportFormat.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnDefineImportFormat.Highlight = False
        Me.nlbtnDefineImportFormat.InvertBorder = False
        Me.nlbtnDefineImportFormat.Location = New System.Drawing.Point(456, 48)
        Me.nlbtnDefineImportFormat.Name = StringTable.StringTable.GetMessageText(870520)
        Me.nlbtnDefineImportFormat.OverrideButtonColours = False
        Me.nlbtnDefineImportFormat.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnDefineImportFormat.Size = New System.Drawing.Size(115, 36)
        Me.nlbtnDefineImportFormat.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnDefineImportFormat.TabIndex = 6
        Me.nlbtnDefineImportFormat.Text = StringTable.StringTable.GetMessageText(870570)
        Me.nlbtnDefineImportFormat.UseVisualStyleBackColor = False
        Me.nlbtnDefineImportFormat.VeryRound = False
        '
        'nlgrpFileDetails
        '
        Me.nlgrpFileDetails.Controls.Add(Me.nllblSelectFile)
        Me.nlgrpFileDetails.Controls.Add(Me.nlbtnImport)
        Me.nlgrpFileDetails.Controls.Add(Me.nltxtSelectFile)
        Me.nlgrpFileDetails.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlgrpFileDetails.Location = New System.Drawing.Point(120, 96)
        Me.nlgrpFileDetails.Name = StringTable.StringTable.GetMessageText(870598)
        Me.nlgrpFileDetails.Size = New System.Drawing.Size(518, 151)
        Me.nlgrpFileDetails.TabIndex = 5
        Me.nlgrpFileDetails.TabStop = False
        Me.nlgrpFileDetails.Text = StringTable.StringTable.GetMessageText(331450)
        Me.nlgrpFileDetails.Visible = False
        '
        'nllblSelectFile
        '
        Me.nllblSelectFile.AutoSize = True
        Me.nllblSelectFile.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblSelectFile.Location = New System.Drawing.Point(30, 34)
        Me.nllblSelectFile.Name = StringTable.StringTable.GetMessageText(870634)
        Me.nllblSelectFile.Size = New System.Drawing.Size(97, 18)
        Me.nllblSelectFile.TabIndex = 4
        Me.nllblSelectFile.Text = StringTable.StringTable.GetMessageText(870668)
        '
        'nlbtnImport
        '
        Me.nlbtnImport.FlatAppearance.BorderSize = 0
        Me.nlbtnImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnImport.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnImport.Highlight = False
        Me.nlbtnImport.InvertBorder = False
        Me.nlbtnImport.Location = New System.Drawing.Point(384, 26)
        Me.nlbtnImport.Name = StringTable.StringTable.GetMessageText(870704)
        Me.nlbtnImport.OverrideButtonColours = False
        Me.nlbtnImport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnImport.Size = New System.Drawing.Size(42, 33)
        Me.nlbtnImport.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnImport.TabIndex = 2
        Me.nlbtnImport.Text = StringTable.StringTable.GetMessageText(870730)
        Me.nlbtnImport.UseVisualStyleBackColor = False
        Me.nlbtnImport.VeryRound = False
        '
        'nltxtSelectFile
        '
        Me.nltxtSelectFile.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtSelectFile.EditMaskActual = Nothing
        Me.nltxtSelectFile.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtSelectFile.HintText = ""
        Me.nltxtSelectFile.Location = New System.Drawing.Point(142, 26)
        Me.nltxtSelectFile.Multiline = True
        Me.nltxtSelectFile.MultilineNewLook = False
        Me.nltxtSelectFile.Name = StringTable.StringTable.GetMessageText(870744)
        Me.nltxtSelectFile.ReadOnly = True
        Me.nltxtSelectFile.ReadOnlyNewLook = False
        Me.nltxtSelectFile.Size = New System.Drawing.Size(235, 33)
        Me.nltxtSelectFile.TabIndex = 3
        Me.nltxtSelectFile.TabStop = False
        Me.nltxtSelectFile.UsePasswordChar = False
        '
        'nlcboFormat
        '
        Me.nlcboFormat.CheckBoxes = False
        Me.nlcboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcboFormat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcboFormat.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlcboFormat.ForceAtLeastOneCheck = False
        Me.nlcboFormat.ForceRounded = False
        Me.nlcboFormat.FormattingEnabled = True
        Me.nlcboFormat.Highlight = False
        Me.nlcboFormat.InvertBorder = False
        Me.nlcboFormat.Location = New System.Drawing.Point(191, 51)
        Me.nlcboFormat.Name = StringTable.StringTable.GetMessageText(870778)
        Me.nlcboFormat.PopupThreshold = 0
        Me.nlcboFormat.Size = New System.Drawing.Size(235, 30)
        Me.nlcboFormat.Style = NewCombo.NewComboStyle.NORMAL
        Me.nlcboFormat.TabIndex = 1
        Me.nlcboFormat.TextDisplayPrefix = ""
        '
        'nllblFormat
        '
        Me.nllblFormat.AutoSize = True
        Me.nllblFormat.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nllblFormat.Location = New System.Drawing.Point(117, 58)
        Me.nllblFormat.Name = StringTable.StringTable.GetMessageText(870804)
        Me.nllblFormat.Size = New System.Drawing.Size(59, 18)
        Me.nllblFormat.TabIndex = 0
        Me.nllblFormat.Text = StringTable.StringTable.GetMessageText(870830)
        '
        'nlProgress
        '
        Me.nlProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.nlProgress.Location = New System.Drawing.Point(119, 668)
        Me.nlProgress.Name = StringTable.StringTable.GetMessageText(870846)
        Me.nlProgress.Size = New System.Drawing.Size(365, 33)
        Me.nlProgress.TabIndex = 288
        Me.nlProgress.Visible = False
        '
        'frmNewLookImportAccruals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1024, 728)
        Me.ControlBox = True
        Me.Controls.Add(Me.nlProgress)
        Me.Controls.Add(Me.nbtPrevious)
        Me.Controls.Add(Me.nbtNext)
        Me.Controls.Add(Me.nbtCancel)
        Me.Controls.Add(Me.nssMain)
        Me.Controls.Add(Me.NewTitleBar1)
        Me.Controls.Add(Me.nlpnlFormat)
        Me.Controls.Add(Me.nlpnlImport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MaximumSize = New System.Drawing.Size(1920, 1040)
        Me.MinimumSize = New System.Drawing.Size(200, 146)
        Me.Name = StringTable.StringTable.GetMessageText(870870)
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.Text = StringTable.StringTable.GetMessageText(870922)
        Me.Controls.SetChildIndex(Me.nlpnlImport, 0)
        Me.Controls.SetChildIndex(Me.nlpnlFormat, 0)
        Me.Controls.SetChildIndex(Me.NewTitleBar1, 0)
        Me.Controls.SetChildIndex(Me.nssMain, 0)
        Me.Controls.SetChildIndex(Me.nbtCancel, 0)
        Me.Controls.SetChildIndex(Me.nbtNext, 0)
        Me.Controls.SetChildIndex(Me.nbtPrevious, 0)
        Me.Controls.SetChildIndex(Me.nlProgress, 0)
        Me.Controls.SetChildIndex(Me.pnlWizardOne, 0)
        Me.Controls.SetChildIndex(Me.pnlBottom, 0)
        Me.Controls.SetChildIndex(Me.lblInstruct, 0)
        Me.Controls.SetChildIndex(Me.pnlWizardTwo, 0)
        Me.pnlWizardOne.ResumeLayout(False)
        Me.pnlWizardOne.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlWizardTwo.ResumeLayout(False)
        Me.grpDelim.ResumeLayout(False)
        Me.grpDelim.PerformLayout()
        Me.grpFileDetails.ResumeLayout(False)
        Me.grpFileDetails.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlDiags.ResumeLayout(False)
        CType(Me.grdstats, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpnlImport.ResumeLayout(False)
        Me.nlpnlImport.PerformLayout()
        CType(Me.nlgrdStats, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nlpnlFormat.ResumeLayout(False)
        Me.nlpnlFormat.PerformLayout()
        Me.nlgrpFileDetails.ResumeLayout(False)
        Me.nlgrpFileDetails.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
