Namespace WelroDex
Partial Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookTimesheet_API_Faster))
        Me.pnlCalc = New System.Windows.Forms.Panel()
        Me.NewLabel5 = New WelroDex.NewLabel()
        Me.npbCalc = New WelroDex.NewProgressBar()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.nckHideEmptyCols = New WelroDex.NewCheckBox()
        Me.nckHideEmptyRows = New WelroDex.NewCheckBox()
        Me.nbtPrint = New WelroDex.NewButton()
        Me.nbtAdjustments = New WelroDex.NewButton()
        Me.nbtViewCalcs = New WelroDex.NewButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.nbtSavePreSub = New WelroDex.NewButton()
        Me.nlbBack = New WelroDex.NewButton()
        Me.nbtSubmit = New WelroDex.NewButton()
        Me.nbtMarkAlreadySent = New WelroDex.NewButton()
        Me.pnlPreSubmit = New System.Windows.Forms.Panel()
        Me.ngrSubmit = New WelroDex.NewDataGridView()
        Me.pnlEndOfDay = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.pnlSales = New System.Windows.Forms.Panel()
        Me.nlbtnReloadSales = New WelroDex.NewButton()
        Me.nlbSales = New WelroDex.NewLabel()
        Me.ndgSales = New WelroDex.NewDataGridView()
        Me.pnlAccruals = New System.Windows.Forms.Panel()
        Me.NewLabel7 = New WelroDex.NewLabel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.nllblAccrual = New WelroDex.NewLabel()
        Me.pnlNotes = New System.Windows.Forms.Panel()
        Me.NewLabel3 = New WelroDex.NewLabel()
        Me.ntbNotes = New WelroDex.NewTextBox()
        Me.lblPublished = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.nlbAllVC = New WelroDex.NewButton()
        Me.nlchkShowCostPerShift = New WelroDex.NewCheckBox()
        Me.nbtPreSubmit = New WelroDex.NewButton()
        Me.nlbClose = New WelroDex.NewButton()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.nlbFinaliseAll = New WelroDex.NewButton()
        Me.nlbWagePcntTxt = New WelroDex.NewLabel()
        Me.nlblWageSalesPcnt = New WelroDex.NewLabel()
        Me.NewLabel1 = New WelroDex.NewLabel()
        Me.nlbFinalise = New WelroDex.NewButton()
        Me.nbtReset = New WelroDex.NewButton()
        Me.pnlBelowTop = New System.Windows.Forms.Panel()
        Me.nltxtSearch = New WelroDex.NewTextBox()
        Me.nckFlipTimes = New WelroDex.NewCheckBox()
        Me.nraShowAll = New WelroDex.NewRadioButton()
        Me.nraHideUnpaid = New WelroDex.NewRadioButton()
        Me.nraOnlyShowExceptions = New WelroDex.NewRadioButton()
        Me.nlcboSort = New WelroDex.NewCombo()
        Me.NewLabel2 = New WelroDex.NewLabel()
        Me.nlbTotalHours = New WelroDex.NewLabel()
        Me.nlbTotalCost = New WelroDex.NewLabel()
        Me.nbtLockDay = New WelroDex.NewButton()
        Me.scrDays = New Global.ClientControls.ButtonListPanel()
        Me.nckHideManualCols = New WelroDex.NewCheckBox()
        Me.pnlCalc.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlPreSubmit.SuspendLayout()
        CType(Me.ngrSubmit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.pnlSales.SuspendLayout()
        CType(Me.ndgSales, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAccruals.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlNotes.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBelowTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCalc
        '
        Me.pnlCalc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCalc.Controls.Add(Me.NewLabel5)
        Me.pnlCalc.Controls.Add(Me.npbCalc)
        Me.pnlCalc.Location = New System.Drawing.Point(0, 123)
        Me.pnlCalc.Name = "pnlCalc"
        Me.pnlCalc.Size = New System.Drawing.Size(997, 346)
        Me.pnlCalc.TabIndex = 270
        '
        'NewLabel5
        '
        Me.NewLabel5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.NewLabel5.AutoSize = True
        Me.NewLabel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold)
        Me.NewLabel5.ForeColor = System.Drawing.Color.White
        Me.NewLabel5.Location = New System.Drawing.Point(421, 131)
        Me.NewLabel5.Name = "NewLabel5"
        Me.NewLabel5.Size = New System.Drawing.Size(155, 29)
        Me.NewLabel5.TabIndex = 2
        Me.NewLabel5.Text = "CALCULATING"
        '
        'npbCalc
        '
        Me.npbCalc.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.npbCalc.Location = New System.Drawing.Point(379, 85)
        Me.npbCalc.Name = "npbCalc"
        Me.npbCalc.Size = New System.Drawing.Size(238, 40)
        Me.npbCalc.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Panel2.Controls.Add(Me.nckHideManualCols)
        Me.Panel2.Controls.Add(Me.nckHideEmptyCols)
        Me.Panel2.Controls.Add(Me.nckHideEmptyRows)
        Me.Panel2.Controls.Add(Me.nbtPrint)
        Me.Panel2.Controls.Add(Me.nbtAdjustments)
        Me.Panel2.Controls.Add(Me.nbtViewCalcs)
        Me.Panel2.Location = New System.Drawing.Point(2, 70)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(994, 51)
        Me.Panel2.TabIndex = 0
        '
        'nckHideEmptyCols
        '
        Me.nckHideEmptyCols.AutoSize = True
        Me.nckHideEmptyCols.BackColor = System.Drawing.Color.Transparent
        Me.nckHideEmptyCols.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckHideEmptyCols.ForeColor = System.Drawing.Color.Transparent
        Me.nckHideEmptyCols.Highlight = False
        Me.nckHideEmptyCols.Location = New System.Drawing.Point(477, 9)
        Me.nckHideEmptyCols.Name = "nckHideEmptyCols"
        Me.nckHideEmptyCols.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckHideEmptyCols.Size = New System.Drawing.Size(207, 33)
        Me.nckHideEmptyCols.TabIndex = 14
        Me.nckHideEmptyCols.Text = "HIDE COLUMNS 0 HRS"
        Me.nckHideEmptyCols.UseVisualStyleBackColor = False
        '
        'nckHideEmptyRows
        '
        Me.nckHideEmptyRows.AutoSize = True
        Me.nckHideEmptyRows.BackColor = System.Drawing.Color.Transparent
        Me.nckHideEmptyRows.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckHideEmptyRows.ForeColor = System.Drawing.Color.Transparent
        Me.nckHideEmptyRows.Highlight = False
        Me.nckHideEmptyRows.Location = New System.Drawing.Point(291, 9)
        Me.nckHideEmptyRows.Name = "nckHideEmptyRows"
        Me.nckHideEmptyRows.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckHideEmptyRows.Size = New System.Drawing.Size(180, 33)
        Me.nckHideEmptyRows.TabIndex = 12
        Me.nckHideEmptyRows.Text = "HIDE ROWS 0 HRS"
        Me.nckHideEmptyRows.UseVisualStyleBackColor = False
        '
        'nbtPrint
        '
        Me.nbtPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPrint.FlatAppearance.BorderSize = 0
        Me.nbtPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPrint.Highlight = False
        Me.nbtPrint.InvertBorder = False
        Me.nbtPrint.Location = New System.Drawing.Point(948, 6)
        Me.nbtPrint.Name = "nbtPrint"
        Me.nbtPrint.OverrideButtonColours = False
        Me.nbtPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPrint.Size = New System.Drawing.Size(40, 40)
        Me.nbtPrint.Style = WelroDex.NewButton.NewButtonStyle.PRINT
        Me.nbtPrint.TabIndex = 11
        Me.nbtPrint.UseVisualStyleBackColor = False
        Me.nbtPrint.VeryRound = False
        '
        'nbtAdjustments
        '
        Me.nbtAdjustments.FlatAppearance.BorderSize = 0
        Me.nbtAdjustments.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtAdjustments.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtAdjustments.Highlight = False
        Me.nbtAdjustments.InvertBorder = False
        Me.nbtAdjustments.Location = New System.Drawing.Point(153, 9)
        Me.nbtAdjustments.Name = "nbtAdjustments"
        Me.nbtAdjustments.OverrideButtonColours = False
        Me.nbtAdjustments.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtAdjustments.Size = New System.Drawing.Size(115, 33)
        Me.nbtAdjustments.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtAdjustments.TabIndex = 10
        Me.nbtAdjustments.Text = "Adjustments / Payments"
        Me.nbtAdjustments.UseVisualStyleBackColor = False
        Me.nbtAdjustments.VeryRound = False
        '
        'nbtViewCalcs
        '
        Me.nbtViewCalcs.FlatAppearance.BorderSize = 0
        Me.nbtViewCalcs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtViewCalcs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtViewCalcs.Highlight = False
        Me.nbtViewCalcs.InvertBorder = False
        Me.nbtViewCalcs.Location = New System.Drawing.Point(13, 9)
        Me.nbtViewCalcs.Name = "nbtViewCalcs"
        Me.nbtViewCalcs.OverrideButtonColours = False
        Me.nbtViewCalcs.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtViewCalcs.Size = New System.Drawing.Size(115, 33)
        Me.nbtViewCalcs.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtViewCalcs.TabIndex = 9
        Me.nbtViewCalcs.Text = "CALCULATIONS"
        Me.nbtViewCalcs.UseVisualStyleBackColor = False
        Me.nbtViewCalcs.VeryRound = False
        Me.nbtViewCalcs.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.Panel1.Controls.Add(Me.nbtSavePreSub)
        Me.Panel1.Controls.Add(Me.nlbBack)
        Me.Panel1.Controls.Add(Me.nbtSubmit)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.nbtMarkAlreadySent)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(997, 124)
        Me.Panel1.TabIndex = 7
        '
        'nbtSavePreSub
        '
        Me.nbtSavePreSub.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtSavePreSub.FlatAppearance.BorderSize = 0
        Me.nbtSavePreSub.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSavePreSub.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSavePreSub.Highlight = True
        Me.nbtSavePreSub.InvertBorder = False
        Me.nbtSavePreSub.Location = New System.Drawing.Point(506, 17)
        Me.nbtSavePreSub.Name = "nbtSavePreSub"
        Me.nbtSavePreSub.OverrideButtonColours = False
        Me.nbtSavePreSub.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSavePreSub.Size = New System.Drawing.Size(115, 33)
        Me.nbtSavePreSub.Style = WelroDex.NewButton.NewButtonStyle.SAVE
        Me.nbtSavePreSub.TabIndex = 33
        Me.nbtSavePreSub.Text = "SAVE"
        Me.nbtSavePreSub.UseVisualStyleBackColor = False
        Me.nbtSavePreSub.VeryRound = False
        '
        'nlbBack
        '
        Me.nlbBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbBack.FlatAppearance.BorderSize = 0
        Me.nlbBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbBack.Highlight = True
        Me.nlbBack.InvertBorder = False
        Me.nlbBack.Location = New System.Drawing.Point(748, 19)
        Me.nlbBack.Name = "nlbBack"
        Me.nlbBack.OverrideButtonColours = False
        Me.nlbBack.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbBack.Size = New System.Drawing.Size(115, 33)
        Me.nlbBack.Style = WelroDex.NewButton.NewButtonStyle.BACK
        Me.nlbBack.TabIndex = 32
        Me.nlbBack.Text = "BACK"
        Me.nlbBack.UseVisualStyleBackColor = False
        Me.nlbBack.VeryRound = False
        '
        'nbtSubmit
        '
        Me.nbtSubmit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtSubmit.FlatAppearance.BorderSize = 0
        Me.nbtSubmit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtSubmit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtSubmit.Highlight = False
        Me.nbtSubmit.InvertBorder = True
        Me.nbtSubmit.Location = New System.Drawing.Point(869, 19)
        Me.nbtSubmit.Name = "nbtSubmit"
        Me.nbtSubmit.OverrideButtonColours = False
        Me.nbtSubmit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtSubmit.Size = New System.Drawing.Size(115, 33)
        Me.nbtSubmit.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtSubmit.TabIndex = 9
        Me.nbtSubmit.Text = "SUBMIT"
        Me.nbtSubmit.UseVisualStyleBackColor = False
        Me.nbtSubmit.VeryRound = False
        '
        'nbtMarkAlreadySent
        '
        Me.nbtMarkAlreadySent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtMarkAlreadySent.FlatAppearance.BorderSize = 0
        Me.nbtMarkAlreadySent.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtMarkAlreadySent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtMarkAlreadySent.Highlight = False
        Me.nbtMarkAlreadySent.InvertBorder = False
        Me.nbtMarkAlreadySent.Location = New System.Drawing.Point(627, 19)
        Me.nbtMarkAlreadySent.Name = "nbtMarkAlreadySent"
        Me.nbtMarkAlreadySent.OverrideButtonColours = False
        Me.nbtMarkAlreadySent.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtMarkAlreadySent.Size = New System.Drawing.Size(115, 33)
        Me.nbtMarkAlreadySent.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtMarkAlreadySent.TabIndex = 8
        Me.nbtMarkAlreadySent.Text = "MARK AS SENT"
        Me.nbtMarkAlreadySent.UseVisualStyleBackColor = False
        Me.nbtMarkAlreadySent.VeryRound = False
        '
        'pnlPreSubmit
        '
        Me.pnlPreSubmit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPreSubmit.Controls.Add(Me.Panel1)
        Me.pnlPreSubmit.Controls.Add(Me.pnlCalc)
        Me.pnlPreSubmit.Controls.Add(Me.ngrSubmit)
        Me.pnlPreSubmit.Location = New System.Drawing.Point(14, 16)
        Me.pnlPreSubmit.Name = "pnlPreSubmit"
        Me.pnlPreSubmit.Size = New System.Drawing.Size(997, 469)
        Me.pnlPreSubmit.TabIndex = 265
        Me.pnlPreSubmit.Visible = False
        '
        'ngrSubmit
        '
        Me.ngrSubmit.AllowUserToAddRows = False
        Me.ngrSubmit.AllowUserToDeleteRows = False
        Me.ngrSubmit.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(251, Byte), Integer))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        Me.ngrSubmit.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.ngrSubmit.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ngrSubmit.BackgroundColor = System.Drawing.Color.White
        Me.ngrSubmit.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ngrSubmit.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.ngrSubmit.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ngrSubmit.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.ngrSubmit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ngrSubmit.DefaultCellStyle = DataGridViewCellStyle3
        Me.ngrSubmit.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ngrSubmit.EnableHeadersVisualStyles = False
        Me.ngrSubmit.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ngrSubmit.GridColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.ngrSubmit.Location = New System.Drawing.Point(0, 123)
        Me.ngrSubmit.Name = "ngrSubmit"
        Me.ngrSubmit.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.ngrSubmit.RowHeadersVisible = False
        Me.ngrSubmit.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.LightBlue
        Me.ngrSubmit.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.ngrSubmit.RowTemplate.Height = 35
        Me.ngrSubmit.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.ngrSubmit.ShowCellErrors = False
        Me.ngrSubmit.ShowCellToolTips = False
        Me.ngrSubmit.ShowEditingIcon = False
        Me.ngrSubmit.ShowRowErrors = False
        Me.ngrSubmit.Size = New System.Drawing.Size(997, 346)
        Me.ngrSubmit.TabIndex = 8
        '
        'pnlEndOfDay
        '
        Me.pnlEndOfDay.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEndOfDay.AutoScrollMargin = New System.Drawing.Size(0, 5)
        Me.pnlEndOfDay.BackColor = System.Drawing.Color.White
        Me.pnlEndOfDay.Location = New System.Drawing.Point(15, 176)
        Me.pnlEndOfDay.Name = "pnlEndOfDay"
        Me.pnlEndOfDay.Size = New System.Drawing.Size(969, 178)
        Me.pnlEndOfDay.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.5!, System.Drawing.FontStyle.Bold)
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(891, 156)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 17)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "SHIFT NOTE"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.pnlSales)
        Me.Panel5.Controls.Add(Me.pnlAccruals)
        Me.Panel5.Controls.Add(Me.pnlNotes)
        Me.Panel5.Controls.Add(Me.lblPublished)
        Me.Panel5.Controls.Add(Me.Panel4)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 358)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(997, 111)
        Me.Panel5.TabIndex = 7
        '
        'pnlSales
        '
        Me.pnlSales.Controls.Add(Me.nlbtnReloadSales)
        Me.pnlSales.Controls.Add(Me.nlbSales)
        Me.pnlSales.Controls.Add(Me.ndgSales)
        Me.pnlSales.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSales.Location = New System.Drawing.Point(457, 0)
        Me.pnlSales.Name = "pnlSales"
        Me.pnlSales.Size = New System.Drawing.Size(283, 111)
        Me.pnlSales.TabIndex = 40
        '
        'nlbtnReloadSales
        '
        Me.nlbtnReloadSales.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbtnReloadSales.FlatAppearance.BorderSize = 0
        Me.nlbtnReloadSales.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnReloadSales.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnReloadSales.Highlight = False
        Me.nlbtnReloadSales.InvertBorder = False
        Me.nlbtnReloadSales.Location = New System.Drawing.Point(160, 68)
        Me.nlbtnReloadSales.Name = "nlbtnReloadSales"
        Me.nlbtnReloadSales.OverrideButtonColours = False
        Me.nlbtnReloadSales.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnReloadSales.Size = New System.Drawing.Size(115, 33)
        Me.nlbtnReloadSales.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbtnReloadSales.TabIndex = 37
        Me.nlbtnReloadSales.Text = "RELOAD"
        Me.nlbtnReloadSales.UseVisualStyleBackColor = False
        Me.nlbtnReloadSales.VeryRound = False
        Me.nlbtnReloadSales.Visible = False
        '
        'nlbSales
        '
        Me.nlbSales.AutoSize = True
        Me.nlbSales.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbSales.Location = New System.Drawing.Point(3, 4)
        Me.nlbSales.Name = "nlbSales"
        Me.nlbSales.Size = New System.Drawing.Size(43, 18)
        Me.nlbSales.TabIndex = 27
        Me.nlbSales.Text = "SALES"
        '
        'ndgSales
        '
        Me.ndgSales.AllowUserToAddRows = False
        Me.ndgSales.AllowUserToDeleteRows = False
        Me.ndgSales.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.ndgSales.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.ndgSales.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ndgSales.BackgroundColor = System.Drawing.Color.White
        Me.ndgSales.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ndgSales.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.ndgSales.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ndgSales.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.ndgSales.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ndgSales.DefaultCellStyle = DataGridViewCellStyle7
        Me.ndgSales.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.ndgSales.EnableHeadersVisualStyles = False
        Me.ndgSales.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ndgSales.GridColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.ndgSales.Location = New System.Drawing.Point(3, 28)
        Me.ndgSales.Name = "ndgSales"
        Me.ndgSales.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.ndgSales.RowHeadersVisible = False
        Me.ndgSales.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.Color.LightBlue
        Me.ndgSales.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.ndgSales.RowTemplate.Height = 35
        Me.ndgSales.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ndgSales.ShowCellErrors = False
        Me.ndgSales.ShowCellToolTips = False
        Me.ndgSales.ShowEditingIcon = False
        Me.ndgSales.ShowRowErrors = False
        Me.ndgSales.Size = New System.Drawing.Size(151, 71)
        Me.ndgSales.TabIndex = 25
        '
        'pnlAccruals
        '
        Me.pnlAccruals.Controls.Add(Me.NewLabel7)
        Me.pnlAccruals.Controls.Add(Me.Panel3)
        Me.pnlAccruals.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlAccruals.Location = New System.Drawing.Point(236, 0)
        Me.pnlAccruals.Name = "pnlAccruals"
        Me.pnlAccruals.Size = New System.Drawing.Size(221, 111)
        Me.pnlAccruals.TabIndex = 39
        '
        'NewLabel7
        '
        Me.NewLabel7.AutoSize = True
        Me.NewLabel7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel7.Location = New System.Drawing.Point(6, 4)
        Me.NewLabel7.Name = "NewLabel7"
        Me.NewLabel7.Size = New System.Drawing.Size(61, 18)
        Me.NewLabel7.TabIndex = 33
        Me.NewLabel7.Text = "ACCRUALS"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.nllblAccrual)
        Me.Panel3.Location = New System.Drawing.Point(5, 28)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(208, 72)
        Me.Panel3.TabIndex = 32
        '
        'nllblAccrual
        '
        Me.nllblAccrual.AutoSize = True
        Me.nllblAccrual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.249999!, System.Drawing.FontStyle.Bold)
        Me.nllblAccrual.Location = New System.Drawing.Point(5, 5)
        Me.nllblAccrual.Name = "nllblAccrual"
        Me.nllblAccrual.Size = New System.Drawing.Size(0, 15)
        Me.nllblAccrual.TabIndex = 0
        '
        'pnlNotes
        '
        Me.pnlNotes.Controls.Add(Me.NewLabel3)
        Me.pnlNotes.Controls.Add(Me.ntbNotes)
        Me.pnlNotes.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlNotes.Location = New System.Drawing.Point(0, 0)
        Me.pnlNotes.Name = "pnlNotes"
        Me.pnlNotes.Size = New System.Drawing.Size(236, 111)
        Me.pnlNotes.TabIndex = 38
        '
        'NewLabel3
        '
        Me.NewLabel3.AutoSize = True
        Me.NewLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.NewLabel3.Location = New System.Drawing.Point(6, 4)
        Me.NewLabel3.Name = "NewLabel3"
        Me.NewLabel3.Size = New System.Drawing.Size(88, 18)
        Me.NewLabel3.TabIndex = 26
        Me.NewLabel3.Text = "SHIFT NOTES"
        '
        'ntbNotes
        '
        Me.ntbNotes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ntbNotes.EditMaskActual = Nothing
        Me.ntbNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ntbNotes.HintText = "Notes"
        Me.ntbNotes.Location = New System.Drawing.Point(6, 27)
        Me.ntbNotes.Multiline = True
        Me.ntbNotes.MultilineNewLook = True
        Me.ntbNotes.Name = "ntbNotes"
        Me.ntbNotes.ReadOnly = True
        Me.ntbNotes.ReadOnlyNewLook = False
        Me.ntbNotes.Size = New System.Drawing.Size(221, 72)
        Me.ntbNotes.TabIndex = 28
        Me.ntbNotes.TabStop = False
        Me.ntbNotes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ntbNotes.UsePasswordChar = False
        '
        'lblPublished
        '
        Me.lblPublished.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPublished.AutoSize = True
        Me.lblPublished.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPublished.ForeColor = System.Drawing.Color.White
        Me.lblPublished.Location = New System.Drawing.Point(420, 90)
        Me.lblPublished.Name = "lblPublished"
        Me.lblPublished.Size = New System.Drawing.Size(180, 13)
        Me.lblPublished.TabIndex = 24
        Me.lblPublished.Text = "$ 150.00"
        Me.lblPublished.Visible = False
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.nlbAllVC)
        Me.Panel4.Controls.Add(Me.nlchkShowCostPerShift)
        Me.Panel4.Controls.Add(Me.nbtPreSubmit)
        Me.Panel4.Controls.Add(Me.nlbClose)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(740, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(257, 111)
        Me.Panel4.TabIndex = 41
        '
        'nlbAllVC
        '
        Me.nlbAllVC.FlatAppearance.BorderSize = 0
        Me.nlbAllVC.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbAllVC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbAllVC.Highlight = False
        Me.nlbAllVC.InvertBorder = False
        Me.nlbAllVC.Location = New System.Drawing.Point(8, 33)
        Me.nlbAllVC.Name = "nlbAllVC"
        Me.nlbAllVC.OverrideButtonColours = False
        Me.nlbAllVC.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbAllVC.Size = New System.Drawing.Size(168, 33)
        Me.nlbAllVC.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbAllVC.TabIndex = 38
        Me.nlbAllVC.Text = "CALCULATIONS"
        Me.nlbAllVC.UseVisualStyleBackColor = False
        Me.nlbAllVC.VeryRound = False
        '
        'nlchkShowCostPerShift
        '
        Me.nlchkShowCostPerShift.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlchkShowCostPerShift.AutoSize = True
        Me.nlchkShowCostPerShift.BackColor = System.Drawing.Color.Transparent
        Me.nlchkShowCostPerShift.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkShowCostPerShift.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkShowCostPerShift.Highlight = False
        Me.nlchkShowCostPerShift.Location = New System.Drawing.Point(3, 0)
        Me.nlchkShowCostPerShift.Name = "nlchkShowCostPerShift"
        Me.nlchkShowCostPerShift.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nlchkShowCostPerShift.Size = New System.Drawing.Size(217, 33)
        Me.nlchkShowCostPerShift.TabIndex = 37
        Me.nlchkShowCostPerShift.Text = "Hours / Cost Per Shift"
        Me.nlchkShowCostPerShift.UseVisualStyleBackColor = False
        '
        'nbtPreSubmit
        '
        Me.nbtPreSubmit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtPreSubmit.FlatAppearance.BorderSize = 0
        Me.nbtPreSubmit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtPreSubmit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtPreSubmit.Highlight = False
        Me.nbtPreSubmit.InvertBorder = False
        Me.nbtPreSubmit.Location = New System.Drawing.Point(8, 68)
        Me.nbtPreSubmit.Name = "nbtPreSubmit"
        Me.nbtPreSubmit.OverrideButtonColours = False
        Me.nbtPreSubmit.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtPreSubmit.Size = New System.Drawing.Size(115, 33)
        Me.nbtPreSubmit.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtPreSubmit.TabIndex = 29
        Me.nbtPreSubmit.Text = "REVIEW"
        Me.nbtPreSubmit.UseVisualStyleBackColor = False
        Me.nbtPreSubmit.VeryRound = False
        '
        'nlbClose
        '
        Me.nlbClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbClose.FlatAppearance.BorderSize = 0
        Me.nlbClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbClose.Highlight = True
        Me.nlbClose.InvertBorder = False
        Me.nlbClose.Location = New System.Drawing.Point(129, 68)
        Me.nlbClose.Name = "nlbClose"
        Me.nlbClose.OverrideButtonColours = False
        Me.nlbClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbClose.Size = New System.Drawing.Size(115, 33)
        Me.nlbClose.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbClose.TabIndex = 30
        Me.nlbClose.Text = "CLOSE"
        Me.nlbClose.UseVisualStyleBackColor = False
        Me.nlbClose.VeryRound = False
        '
        'pnlMain
        '
        Me.pnlMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Controls.Add(Me.scrDays)
        Me.pnlMain.Controls.Add(Me.Label6)
        Me.pnlMain.Controls.Add(Me.Panel5)
        Me.pnlMain.Controls.Add(Me.pnlEndOfDay)
        Me.pnlMain.Location = New System.Drawing.Point(14, 16)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(997, 469)
        Me.pnlMain.TabIndex = 264
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.nlbFinaliseAll)
        Me.pnlTop.Controls.Add(Me.nlbWagePcntTxt)
        Me.pnlTop.Controls.Add(Me.nlblWageSalesPcnt)
        Me.pnlTop.Controls.Add(Me.NewLabel1)
        Me.pnlTop.Controls.Add(Me.nlbFinalise)
        Me.pnlTop.Controls.Add(Me.nbtReset)
        Me.pnlTop.Controls.Add(Me.pnlBelowTop)
        Me.pnlTop.Controls.Add(Me.NewLabel2)
        Me.pnlTop.Controls.Add(Me.nlbTotalHours)
        Me.pnlTop.Controls.Add(Me.nlbTotalCost)
        Me.pnlTop.Controls.Add(Me.nbtLockDay)
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(997, 112)
        Me.pnlTop.TabIndex = 6
        '
        'nlbFinaliseAll
        '
        Me.nlbFinaliseAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbFinaliseAll.FlatAppearance.BorderSize = 0
        Me.nlbFinaliseAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbFinaliseAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbFinaliseAll.Highlight = False
        Me.nlbFinaliseAll.InvertBorder = True
        Me.nlbFinaliseAll.Location = New System.Drawing.Point(754, 17)
        Me.nlbFinaliseAll.Name = "nlbFinaliseAll"
        Me.nlbFinaliseAll.OverrideButtonColours = False
        Me.nlbFinaliseAll.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbFinaliseAll.Size = New System.Drawing.Size(115, 33)
        Me.nlbFinaliseAll.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbFinaliseAll.TabIndex = 266
        Me.nlbFinaliseAll.Text = "FINALISE ALL TS"
        Me.nlbFinaliseAll.UseVisualStyleBackColor = False
        Me.nlbFinaliseAll.VeryRound = False
        '
        'nlbWagePcntTxt
        '
        Me.nlbWagePcntTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nlbWagePcntTxt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.nlbWagePcntTxt.Location = New System.Drawing.Point(713, 10)
        Me.nlbWagePcntTxt.Name = "nlbWagePcntTxt"
        Me.nlbWagePcntTxt.Size = New System.Drawing.Size(73, 44)
        Me.nlbWagePcntTxt.TabIndex = 269
        Me.nlbWagePcntTxt.Text = "WAGE / SALES % :"
        '
        'nlblWageSalesPcnt
        '
        Me.nlblWageSalesPcnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Bold)
        Me.nlblWageSalesPcnt.ForeColor = System.Drawing.Color.White
        Me.nlblWageSalesPcnt.Location = New System.Drawing.Point(547, 3)
        Me.nlblWageSalesPcnt.Name = "nlblWageSalesPcnt"
        Me.nlblWageSalesPcnt.Size = New System.Drawing.Size(170, 52)
        Me.nlblWageSalesPcnt.TabIndex = 270
        Me.nlblWageSalesPcnt.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.NewLabel1.Location = New System.Drawing.Point(139, 10)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.Size = New System.Drawing.Size(105, 44)
        Me.NewLabel1.TabIndex = 263
        Me.NewLabel1.Text = "JB SYSTEMS"
        '
        'nlbFinalise
        '
        Me.nlbFinalise.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbFinalise.FlatAppearance.BorderSize = 0
        Me.nlbFinalise.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbFinalise.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbFinalise.Highlight = False
        Me.nlbFinalise.InvertBorder = True
        Me.nlbFinalise.Location = New System.Drawing.Point(875, 17)
        Me.nlbFinalise.Name = "nlbFinalise"
        Me.nlbFinalise.OverrideButtonColours = False
        Me.nlbFinalise.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbFinalise.Size = New System.Drawing.Size(115, 33)
        Me.nlbFinalise.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nlbFinalise.TabIndex = 8
        Me.nlbFinalise.Text = "FINALISE TS"
        Me.nlbFinalise.UseVisualStyleBackColor = False
        Me.nlbFinalise.VeryRound = False
        '
        'nbtReset
        '
        Me.nbtReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtReset.FlatAppearance.BorderSize = 0
        Me.nbtReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtReset.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtReset.Highlight = False
        Me.nbtReset.InvertBorder = False
        Me.nbtReset.Location = New System.Drawing.Point(633, 17)
        Me.nbtReset.Name = "nbtReset"
        Me.nbtReset.OverrideButtonColours = False
        Me.nbtReset.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtReset.Size = New System.Drawing.Size(115, 33)
        Me.nbtReset.Style = WelroDex.NewButton.NewButtonStyle.CANCEL
        Me.nbtReset.TabIndex = 6
        Me.nbtReset.Text = "RESET"
        Me.nbtReset.UseVisualStyleBackColor = False
        Me.nbtReset.VeryRound = False
        '
        'pnlBelowTop
        '
        Me.pnlBelowTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBelowTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.pnlBelowTop.Controls.Add(Me.nltxtSearch)
        Me.pnlBelowTop.Controls.Add(Me.nckFlipTimes)
        Me.pnlBelowTop.Controls.Add(Me.nraShowAll)
        Me.pnlBelowTop.Controls.Add(Me.nraHideUnpaid)
        Me.pnlBelowTop.Controls.Add(Me.nraOnlyShowExceptions)
        Me.pnlBelowTop.Controls.Add(Me.nlcboSort)
        Me.pnlBelowTop.Location = New System.Drawing.Point(2, 61)
        Me.pnlBelowTop.Name = "pnlBelowTop"
        Me.pnlBelowTop.Size = New System.Drawing.Size(994, 51)
        Me.pnlBelowTop.TabIndex = 0
        '
        'nltxtSearch
        '
        Me.nltxtSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nltxtSearch.EditMaskActual = Nothing
        Me.nltxtSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nltxtSearch.HintText = "Search"
        Me.nltxtSearch.Location = New System.Drawing.Point(7, 9)
        Me.nltxtSearch.Multiline = True
        Me.nltxtSearch.MultilineNewLook = False
        Me.nltxtSearch.Name = "nltxtSearch"
        Me.nltxtSearch.ReadOnly = True
        Me.nltxtSearch.ReadOnlyNewLook = False
        Me.nltxtSearch.Size = New System.Drawing.Size(129, 33)
        Me.nltxtSearch.TabIndex = 12
        Me.nltxtSearch.TabStop = False
        Me.nltxtSearch.UsePasswordChar = False
        '
        'nckFlipTimes
        '
        Me.nckFlipTimes.AutoSize = True
        Me.nckFlipTimes.BackColor = System.Drawing.Color.Transparent
        Me.nckFlipTimes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckFlipTimes.ForeColor = System.Drawing.Color.Transparent
        Me.nckFlipTimes.Highlight = False
        Me.nckFlipTimes.Location = New System.Drawing.Point(808, 9)
        Me.nckFlipTimes.Name = "nckFlipTimes"
        Me.nckFlipTimes.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckFlipTimes.Size = New System.Drawing.Size(174, 33)
        Me.nckFlipTimes.TabIndex = 11
        Me.nckFlipTimes.Text = "FLIP TIMES"
        Me.nckFlipTimes.UseVisualStyleBackColor = False
        '
        'nraShowAll
        '
        Me.nraShowAll.AutoSize = True
        Me.nraShowAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraShowAll.Highlight = False
        Me.nraShowAll.Location = New System.Drawing.Point(686, 9)
        Me.nraShowAll.Name = "nraShowAll"
        Me.nraShowAll.Size = New System.Drawing.Size(120, 33)
        Me.nraShowAll.TabIndex = 10
        Me.nraShowAll.Text = "ALL LINES"
        Me.nraShowAll.UseVisualStyleBackColor = False
        '
        'nraHideUnpaid
        '
        Me.nraHideUnpaid.AutoSize = True
        Me.nraHideUnpaid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraHideUnpaid.Highlight = False
        Me.nraHideUnpaid.Location = New System.Drawing.Point(545, 9)
        Me.nraHideUnpaid.Name = "nraHideUnpaid"
        Me.nraHideUnpaid.Size = New System.Drawing.Size(139, 33)
        Me.nraHideUnpaid.TabIndex = 9
        Me.nraHideUnpaid.Text = "HIDE UNPAID"
        Me.nraHideUnpaid.UseVisualStyleBackColor = False
        '
        'nraOnlyShowExceptions
        '
        Me.nraOnlyShowExceptions.AutoSize = True
        Me.nraOnlyShowExceptions.Checked = True
        Me.nraOnlyShowExceptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nraOnlyShowExceptions.Highlight = False
        Me.nraOnlyShowExceptions.Location = New System.Drawing.Point(315, 9)
        Me.nraOnlyShowExceptions.Name = "nraOnlyShowExceptions"
        Me.nraOnlyShowExceptions.Size = New System.Drawing.Size(227, 33)
        Me.nraOnlyShowExceptions.TabIndex = 8
        Me.nraOnlyShowExceptions.TabStop = True
        Me.nraOnlyShowExceptions.Text = "ONLY EXCEPTIONS"
        Me.nraOnlyShowExceptions.UseVisualStyleBackColor = False
        '
        'nlcboSort
        '
        Me.nlcboSort.CheckBoxes = False
        Me.nlcboSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.nlcboSort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlcboSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold)
        Me.nlcboSort.ForceAtLeastOneCheck = False
        Me.nlcboSort.ForceRounded = False
        Me.nlcboSort.FormattingEnabled = True
        Me.nlcboSort.Highlight = False
        Me.nlcboSort.InvertBorder = False
        Me.nlcboSort.Location = New System.Drawing.Point(142, 12)
        Me.nlcboSort.Name = "nlcboSort"
        Me.nlcboSort.PopupThreshold = 0
        Me.nlcboSort.Size = New System.Drawing.Size(167, 28)
        Me.nlcboSort.Style = WelroDex.NewCombo.NewComboStyle.NORMAL
        Me.nlcboSort.TabIndex = 3
        Me.nlcboSort.TextDisplayPrefix = ""
        '
        'NewLabel2
        '
        Me.NewLabel2.AutoSize = True
        Me.NewLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.NewLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.NewLabel2.Location = New System.Drawing.Point(460, 10)
        Me.NewLabel2.Name = "NewLabel2"
        Me.NewLabel2.Size = New System.Drawing.Size(91, 44)
        Me.NewLabel2.TabIndex = 264
        Me.NewLabel2.Text = "User Created Adjustments / Payments"
        '
        'nlbTotalHours
        '
        Me.nlbTotalHours.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Bold)
        Me.nlbTotalHours.ForeColor = System.Drawing.Color.White
        Me.nlbTotalHours.Location = New System.Drawing.Point(3, 3)
        Me.nlbTotalHours.Name = "nlbTotalHours"
        Me.nlbTotalHours.Size = New System.Drawing.Size(140, 52)
        Me.nlbTotalHours.TabIndex = 265
        Me.nlbTotalHours.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nlbTotalCost
        '
        Me.nlbTotalCost.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Bold)
        Me.nlbTotalCost.ForeColor = System.Drawing.Color.White
        Me.nlbTotalCost.Location = New System.Drawing.Point(249, 2)
        Me.nlbTotalCost.Name = "nlbTotalCost"
        Me.nlbTotalCost.Size = New System.Drawing.Size(220, 52)
        Me.nlbTotalCost.TabIndex = 266
        Me.nlbTotalCost.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nbtLockDay
        '
        Me.nbtLockDay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtLockDay.FlatAppearance.BorderSize = 0
        Me.nbtLockDay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtLockDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtLockDay.Highlight = True
        Me.nbtLockDay.InvertBorder = False
        Me.nbtLockDay.Location = New System.Drawing.Point(754, 17)
        Me.nbtLockDay.Name = "nbtLockDay"
        Me.nbtLockDay.OverrideButtonColours = False
        Me.nbtLockDay.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtLockDay.Size = New System.Drawing.Size(115, 33)
        Me.nbtLockDay.Style = WelroDex.NewButton.NewButtonStyle.NORMAL
        Me.nbtLockDay.TabIndex = 7
        Me.nbtLockDay.Text = "LOCK DAY"
        Me.nbtLockDay.UseVisualStyleBackColor = False
        Me.nbtLockDay.VeryRound = False
        '
        'scrDays
        '
        Me.scrDays.SetAllowWrap(False)
        Me.scrDays.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scrDays.BackColor = System.Drawing.Color.White
        Me.scrDays.SetGapSize(3)
        Me.scrDays.SetButtonWidthValue(115)
        Me.scrDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.scrDays.SetSearchText("8")
        Me.scrDays.Items = CType(resources.GetObject("scrDays.Items"), System.Collections.Generic.List(Of String))
        Me.scrDays.Location = New System.Drawing.Point(1, 116)
        Me.scrDays.Margin = New System.Windows.Forms.Padding(4)
        Me.scrDays.MaximumSize = New System.Drawing.Size(2560, 40)
        Me.scrDays.MinimumSize = New System.Drawing.Size(600, 40)
        Me.scrDays.Name = "scrDays"
        Me.scrDays.SetFontSize(9.749999!)
        Me.scrDays.SetButtonWidth(115)
        Me.scrDays.SelectedIndex = 0
        Me.scrDays.Size = New System.Drawing.Size(994, 40)
        Me.scrDays.TabIndex = 17
        '
        'nckHideManualCols
        '
        Me.nckHideManualCols.AutoSize = True
        Me.nckHideManualCols.BackColor = System.Drawing.Color.Transparent
        Me.nckHideManualCols.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckHideManualCols.ForeColor = System.Drawing.Color.Transparent
        Me.nckHideManualCols.Highlight = False
        Me.nckHideManualCols.Location = New System.Drawing.Point(686, 9)
        Me.nckHideManualCols.Name = "nckHideManualCols"
        Me.nckHideManualCols.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckHideManualCols.Size = New System.Drawing.Size(221, 33)
        Me.nckHideManualCols.TabIndex = 16
        Me.nckHideManualCols.Text = "MANUAL"
        Me.nckHideManualCols.UseVisualStyleBackColor = False
        '
        'frmNewLookTimesheet_API_Faster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1024, 500)
        Me.Controls.Add(Me.pnlPreSubmit)
        Me.Controls.Add(Me.pnlMain)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimumSize = New System.Drawing.Size(1024, 500)
        Me.Name = "frmNewLookTimesheet_API_Faster"
        Me.Text = "frmNewLookTimesheet_API_Faster"
        Me.pnlCalc.ResumeLayout(False)
        Me.pnlCalc.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.pnlPreSubmit.ResumeLayout(False)
        CType(Me.ngrSubmit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.pnlSales.ResumeLayout(False)
        Me.pnlSales.PerformLayout()
        CType(Me.ndgSales, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAccruals.ResumeLayout(False)
        Me.pnlAccruals.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlNotes.ResumeLayout(False)
        Me.pnlNotes.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBelowTop.ResumeLayout(False)
        Me.pnlBelowTop.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlCalc As System.Windows.Forms.Panel
    Friend WithEvents NewLabel5 As WelroDex.NewLabel
    Friend WithEvents npbCalc As WelroDex.NewProgressBar
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents nckHideEmptyCols As WelroDex.NewCheckBox
    Friend WithEvents nckHideEmptyRows As WelroDex.NewCheckBox
    Friend WithEvents nbtPrint As WelroDex.NewButton
    Friend WithEvents nbtAdjustments As WelroDex.NewButton
    Friend WithEvents nbtViewCalcs As WelroDex.NewButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents nbtSavePreSub As WelroDex.NewButton
    Friend WithEvents nlbBack As WelroDex.NewButton
    Friend WithEvents nbtSubmit As WelroDex.NewButton
    Friend WithEvents nbtMarkAlreadySent As WelroDex.NewButton
    Friend WithEvents pnlPreSubmit As System.Windows.Forms.Panel
    Friend WithEvents ngrSubmit As WelroDex.NewDataGridView
    Friend WithEvents pnlEndOfDay As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents pnlSales As System.Windows.Forms.Panel
    Friend WithEvents nlbtnReloadSales As WelroDex.NewButton
    Friend WithEvents nlbSales As WelroDex.NewLabel
    Friend WithEvents ndgSales As WelroDex.NewDataGridView
    Friend WithEvents pnlAccruals As System.Windows.Forms.Panel
    Friend WithEvents NewLabel7 As WelroDex.NewLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents nllblAccrual As WelroDex.NewLabel
    Friend WithEvents pnlNotes As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents ntbNotes As WelroDex.NewTextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents nlbAllVC As WelroDex.NewButton
    Friend WithEvents nlchkShowCostPerShift As WelroDex.NewCheckBox
    Friend WithEvents nbtPreSubmit As WelroDex.NewButton
    Friend WithEvents nlbClose As WelroDex.NewButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents nlbFinaliseAll As WelroDex.NewButton
    Friend WithEvents nlbWagePcntTxt As WelroDex.NewLabel
    Friend WithEvents nlblWageSalesPcnt As WelroDex.NewLabel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlbFinalise As WelroDex.NewButton
    Friend WithEvents nbtReset As WelroDex.NewButton
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents nltxtSearch As WelroDex.NewTextBox
    Friend WithEvents nckFlipTimes As WelroDex.NewCheckBox
    Friend WithEvents nraShowAll As WelroDex.NewRadioButton
    Friend WithEvents nraHideUnpaid As WelroDex.NewRadioButton
    Friend WithEvents nraOnlyShowExceptions As WelroDex.NewRadioButton
    Friend WithEvents nlcboSort As WelroDex.NewCombo
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents nlbTotalHours As WelroDex.NewLabel
    Friend WithEvents nlbTotalCost As WelroDex.NewLabel
    Friend WithEvents nbtLockDay As WelroDex.NewButton
    Friend WithEvents scrDays As Global.ClientControls.ButtonListPanel
    Friend WithEvents nckHideManualCols As WelroDex.NewCheckBox

End Class
End Namespace
