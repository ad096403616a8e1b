Namespace WelroDex
Partial Class frmNewLookPayroll_API
    Inherits frmPayroll_API

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNewLookPayroll_API))
        Me.nlpMain = New System.Windows.Forms.Panel()
        Me.pbRefresh = New System.Windows.Forms.PictureBox()
        Me.chkNLEnableProcessing = New NewCheckBox()
        Me.ndtEnding = New NewDateTimePicker()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.nlpButtons1 = New System.Windows.Forms.Panel()
        Me.nbtUnprocess = New NewButton()
        Me.nbtnViewCalcs = New NewButton()
        Me.nlpProgress = New System.Windows.Forms.Panel()
        Me.nlbProcess = New NewLabel()
        Me.npbProgress = New NewProgressBar()
        Me.nbtReallocate = New NewButton()
        Me.nbtExport = New NewButton()
        Me.pnlBelowTop = New System.Windows.Forms.Panel()
        Me.nlpButtons2 = New System.Windows.Forms.Panel()
        Me.ncoPrint = New NewCombo()
        Me.nckSelectAll = New NewCheckBox()
        Me.nbtChangeOutputPath = New NewButton()
        Me.nbtCompare = New NewButton()
        Me.nbtRecalculate = New NewButton()
        Me.nbtExportPartPeriod = New NewButton()
        Me.nlpProcessed = New System.Windows.Forms.Panel()
        Me.nlvProcessed = New NewListView()
        Me.nlpReady = New System.Windows.Forms.Panel()
        Me.nlvReady = New NewListView()
        Me.nlpNotSubmitted = New System.Windows.Forms.Panel()
        Me.nlvNotSubmitted = New NewListView()
        Me.nssMain = New Global.ClientControls.ButtonListPanel()
        Me.nlbEnding = New NewLabel()
        Me.nlpMain.SuspendLayout()
        CType(Me.pbRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTop.SuspendLayout()
        Me.nlpButtons1.SuspendLayout()
        Me.nlpProgress.SuspendLayout()
        Me.pnlBelowTop.SuspendLayout()
        Me.nlpButtons2.SuspendLayout()
        Me.nlpProcessed.SuspendLayout()
        Me.nlpReady.SuspendLayout()
        Me.nlpNotSubmitted.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOutputPath
        '
        Me.btnOutputPath.Location = New System.Drawing.Point(100, 100)
        Me.btnOutputPath.Size = New System.Drawing.Size(10, 10)
        '
        'pnlProgress
        '
        Me.pnlProgress.Location = New System.Drawing.Point(100, 100)
        Me.pnlProgress.Size = New System.Drawing.Size(10, 10)
        '
        'pbrProgress
        '
        Me.pbrProgress.Location = New System.Drawing.Point(100, 100)
        Me.pbrProgress.Size = New System.Drawing.Size(10, 10)
        Me.pbrProgress.Visible = False
        '
        'lblProcess
        '
        Me.lblProcess.Location = New System.Drawing.Point(100, 100)
        Me.lblProcess.Size = New System.Drawing.Size(10, 10)
        Me.lblProcess.Visible = False
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(100, 100)
        Me.lblMessage.Size = New System.Drawing.Size(10, 10)
        Me.lblMessage.Visible = False
        '
        'btnExceptions
        '
        Me.btnExceptions.Location = New System.Drawing.Point(100, 100)
        Me.btnExceptions.Size = New System.Drawing.Size(10, 10)
        Me.btnExceptions.Visible = False
        '
        'btnCompareMYOB
        '
        Me.btnCompareMYOB.Location = New System.Drawing.Point(100, 100)
        Me.btnCompareMYOB.Size = New System.Drawing.Size(10, 10)
        Me.btnCompareMYOB.Visible = False
        '
        'btnPrintRealloc
        '
        Me.btnPrintRealloc.Location = New System.Drawing.Point(100, 100)
        Me.btnPrintRealloc.Size = New System.Drawing.Size(10, 10)
        Me.btnPrintRealloc.Visible = False
        '
        'btnReallocate
        '
        Me.btnReallocate.Location = New System.Drawing.Point(100, 100)
        Me.btnReallocate.Size = New System.Drawing.Size(10, 10)
        Me.btnReallocate.Visible = False
        '
        'btnReprint
        '
        Me.btnReprint.Location = New System.Drawing.Point(100, 100)
        Me.btnReprint.Size = New System.Drawing.Size(10, 10)
        Me.btnReprint.Visible = False
        '
        'btnRecalc
        '
        Me.btnRecalc.Location = New System.Drawing.Point(100, 100)
        Me.btnRecalc.Size = New System.Drawing.Size(10, 10)
        Me.btnRecalc.Visible = False
        '
        'dtpEndingOn
        '
        Me.dtpEndingOn.Location = New System.Drawing.Point(100, 100)
        Me.dtpEndingOn.Size = New System.Drawing.Size(10, 20)
        Me.dtpEndingOn.Visible = False
        '
        'lblWeekFN
        '
        Me.lblWeekFN.Location = New System.Drawing.Point(100, 100)
        Me.lblWeekFN.Size = New System.Drawing.Size(10, 10)
        Me.lblWeekFN.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(100, 100)
        Me.btnClose.Size = New System.Drawing.Size(10, 10)
        Me.btnClose.Visible = False
        '
        'btnPrintStaffAccruals
        '
        Me.btnPrintStaffAccruals.Location = New System.Drawing.Point(100, 100)
        Me.btnPrintStaffAccruals.Size = New System.Drawing.Size(10, 10)
        '
        'pnlMain
        '
        Me.pnlMain.Location = New System.Drawing.Point(100, 100)
        Me.pnlMain.Size = New System.Drawing.Size(10, 10)
        Me.pnlMain.Visible = False
        '
        'btnGoPartPeriod
        '
        Me.btnGoPartPeriod.Location = New System.Drawing.Point(100, 100)
        Me.btnGoPartPeriod.Size = New System.Drawing.Size(10, 10)
        Me.btnGoPartPeriod.Visible = False
        '
        'grpStores_0
        '
        Me.grpStores_0.Location = New System.Drawing.Point(100, 100)
        Me.grpStores_0.Size = New System.Drawing.Size(10, 10)
        Me.grpStores_0.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(100, 100)
        Me.GroupBox1.Size = New System.Drawing.Size(10, 10)
        Me.GroupBox1.Visible = False
        '
        '_Label5
        '
        Me.Label5.Location = New System.Drawing.Point(100, 100)
        Me.Label5.Visible = False
        '
        '_Label3
        '
        Me.Label3.Location = New System.Drawing.Point(100, 100)
        Me.Label3.Visible = False
        '
        '_Label4
        '
        Me.Label4.Location = New System.Drawing.Point(100, 100)
        Me.Label4.Visible = False
        '
        'btnSelBlue
        '
        Me.btnSelBlue.Location = New System.Drawing.Point(100, 100)
        Me.btnSelBlue.Size = New System.Drawing.Size(10, 10)
        Me.btnSelBlue.Visible = False
        '
        'btnSelRed
        '
        Me.btnSelRed.Location = New System.Drawing.Point(100, 100)
        Me.btnSelRed.Size = New System.Drawing.Size(10, 10)
        Me.btnSelRed.Visible = False
        '
        'btnSelGreen
        '
        Me.btnSelGreen.Location = New System.Drawing.Point(100, 100)
        Me.btnSelGreen.Size = New System.Drawing.Size(10, 10)
        Me.btnSelGreen.Visible = False
        '
        'btnSelNone
        '
        Me.btnSelNone.Location = New System.Drawing.Point(100, 100)
        Me.btnSelNone.Size = New System.Drawing.Size(10, 10)
        Me.btnSelNone.Visible = False
        '
        'lvwStores
        '
        Me.lvwStores.Location = New System.Drawing.Point(100, 100)
        Me.lvwStores.Size = New System.Drawing.Size(10, 10)
        Me.lvwStores.Visible = False
        '
        'btnSelAll
        '
        Me.btnSelAll.Location = New System.Drawing.Point(100, 100)
        Me.btnSelAll.Size = New System.Drawing.Size(10, 10)
        Me.btnSelAll.Visible = False
        '
        'btnGO
        '
        Me.btnGO.Location = New System.Drawing.Point(100, 100)
        Me.btnGO.Size = New System.Drawing.Size(10, 10)
        Me.btnGO.Visible = False
        '
        'pnlMessage
        '
        Me.pnlMessage.Location = New System.Drawing.Point(100, 100)
        Me.pnlMessage.Size = New System.Drawing.Size(10, 10)
        Me.pnlMessage.Visible = False
        '
        'btnPrintOverlapHours
        '
        Me.btnPrintOverlapHours.Location = New System.Drawing.Point(100, 100)
        Me.btnPrintOverlapHours.Size = New System.Drawing.Size(10, 10)
        Me.btnPrintOverlapHours.Visible = False
        '
        'nlpMain
        '
        Me.nlpMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpMain.BackColor = System.Drawing.Color.White
        Me.nlpMain.Controls.Add(Me.pbRefresh)
        Me.nlpMain.Controls.Add(Me.chkNLEnableProcessing)
        Me.nlpMain.Controls.Add(Me.ndtEnding)
        Me.nlpMain.Controls.Add(Me.pnlTop)
        Me.nlpMain.Controls.Add(Me.nlpProcessed)
        Me.nlpMain.Controls.Add(Me.nlpReady)
        Me.nlpMain.Controls.Add(Me.nlpNotSubmitted)
        Me.nlpMain.Controls.Add(Me.nssMain)
        Me.nlpMain.Controls.Add(Me.nlbEnding)
        Me.nlpMain.Location = New System.Drawing.Point(14, 16)
        Me.nlpMain.Name = "nlpMain"
        Me.nlpMain.Size = New System.Drawing.Size(991, 563)
        Me.nlpMain.TabIndex = 264
        '
        'pbRefresh
        '
        Me.pbRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbRefresh.Image = CType(resources.GetObject("pbRefresh.Image"), System.Drawing.Image)
        Me.pbRefresh.Location = New System.Drawing.Point(671, 135)
        Me.pbRefresh.Name = "pbRefresh"
        Me.pbRefresh.Size = New System.Drawing.Size(24, 24)
        Me.pbRefresh.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbRefresh.TabIndex = 269
        Me.pbRefresh.TabStop = False
        '
        'chkNLEnableProcessing
        '
        Me.chkNLEnableProcessing.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkNLEnableProcessing.AutoSize = True
        Me.chkNLEnableProcessing.BackColor = System.Drawing.Color.Transparent
        Me.chkNLEnableProcessing.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.chkNLEnableProcessing.ForeColor = System.Drawing.Color.Transparent
        Me.chkNLEnableProcessing.Highlight = False
        Me.chkNLEnableProcessing.Location = New System.Drawing.Point(504, 128)
        Me.chkNLEnableProcessing.Margin = New System.Windows.Forms.Padding(2)
        Me.chkNLEnableProcessing.Name = "chkNLEnableProcessing"
        Me.chkNLEnableProcessing.Padding = New System.Windows.Forms.Padding(11, 0, 0, 0)
        Me.chkNLEnableProcessing.Size = New System.Drawing.Size(173, 33)
        Me.chkNLEnableProcessing.TabIndex = 267
        Me.chkNLEnableProcessing.Text = "Enable Processing"
        Me.chkNLEnableProcessing.UseVisualStyleBackColor = False
        '
        'ndtEnding
        '
        Me.ndtEnding.AllowBlank = False
        Me.ndtEnding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ndtEnding.AutoSize = True
        Me.ndtEnding.FirstDayOfWeek = System.Windows.Forms.Day.Default
        Me.ndtEnding.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ndtEnding.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ndtEnding.Location = New System.Drawing.Point(830, 130)
        Me.ndtEnding.MaximumSize = New System.Drawing.Size(145, 33)
        Me.ndtEnding.MinimumSize = New System.Drawing.Size(145, 33)
        Me.ndtEnding.Name = "ndtEnding"
        Me.ndtEnding.Width = 130
        Me.ndtEnding.Size = New System.Drawing.Size(145, 33)
        Me.ndtEnding.Style = NewDateTimePicker.PickerStyle.DATE
        Me.ndtEnding.TabIndex = 0
        Me.ndtEnding.TabStop = False
        Me.ndtEnding.UseExtendedDateFormat = False
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.nlpButtons1)
        Me.pnlTop.Controls.Add(Me.pnlBelowTop)
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(991, 124)
        Me.pnlTop.TabIndex = 6
        '
        'nlpButtons1
        '
        Me.nlpButtons1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpButtons1.Controls.Add(Me.nbtUnprocess)
        Me.nlpButtons1.Controls.Add(Me.nbtnViewCalcs)
        Me.nlpButtons1.Controls.Add(Me.nlpProgress)
        Me.nlpButtons1.Controls.Add(Me.nbtReallocate)
        Me.nlpButtons1.Controls.Add(Me.nbtExport)
        Me.nlpButtons1.Location = New System.Drawing.Point(0, 3)
        Me.nlpButtons1.Name = "nlpButtons1"
        Me.nlpButtons1.Size = New System.Drawing.Size(987, 67)
        Me.nlpButtons1.TabIndex = 11
        '
        'nbtUnprocess
        '
        Me.nbtUnprocess.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtUnprocess.FlatAppearance.BorderSize = 0
        Me.nbtUnprocess.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtUnprocess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtUnprocess.Highlight = False
        Me.nbtUnprocess.InvertBorder = True
        Me.nbtUnprocess.Location = New System.Drawing.Point(279, 15)
        Me.nbtUnprocess.Name = "nbtUnprocess"
        Me.nbtUnprocess.OverrideButtonColours = False
        Me.nbtUnprocess.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtUnprocess.Size = New System.Drawing.Size(170, 33)
        Me.nbtUnprocess.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtUnprocess.TabIndex = 14
        Me.nbtUnprocess.Text = "Unprocess"
        Me.nbtUnprocess.UseVisualStyleBackColor = False
        Me.nbtUnprocess.VeryRound = False
        Me.nbtUnprocess.Visible = False
        '
        'nbtnViewCalcs
        '
        Me.nbtnViewCalcs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtnViewCalcs.FlatAppearance.BorderSize = 0
        Me.nbtnViewCalcs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtnViewCalcs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtnViewCalcs.Highlight = False
        Me.nbtnViewCalcs.InvertBorder = True
        Me.nbtnViewCalcs.Location = New System.Drawing.Point(455, 15)
        Me.nbtnViewCalcs.Name = "nbtnViewCalcs"
        Me.nbtnViewCalcs.OverrideButtonColours = False
        Me.nbtnViewCalcs.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtnViewCalcs.Size = New System.Drawing.Size(170, 33)
        Me.nbtnViewCalcs.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtnViewCalcs.TabIndex = 13
        Me.nbtnViewCalcs.Text = "Staff Accrual Entitlements"
        Me.nbtnViewCalcs.UseVisualStyleBackColor = False
        Me.nbtnViewCalcs.VeryRound = False
        '
        'nlpProgress
        '
        Me.nlpProgress.Controls.Add(Me.nlbProcess)
        Me.nlpProgress.Controls.Add(Me.npbProgress)
        Me.nlpProgress.Location = New System.Drawing.Point(12, 3)
        Me.nlpProgress.Name = "nlpProgress"
        Me.nlpProgress.Size = New System.Drawing.Size(267, 61)
        Me.nlpProgress.TabIndex = 12
        Me.nlpProgress.Visible = False
        '
        'nlbProcess
        '
        Me.nlbProcess.AutoSize = True
        Me.nlbProcess.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbProcess.ForeColor = System.Drawing.Color.White
        Me.nlbProcess.Location = New System.Drawing.Point(4, 12)
        Me.nlbProcess.Name = "nlbProcess"
        Me.nlbProcess.Size = New System.Drawing.Size(0, 18)
        Me.nlbProcess.TabIndex = 0
        '
        'npbProgress
        '
        Me.npbProgress.Location = New System.Drawing.Point(7, 33)
        Me.npbProgress.Name = "npbProgress"
        Me.npbProgress.Size = New System.Drawing.Size(257, 20)
        Me.npbProgress.TabIndex = 11
        '
        'nbtReallocate
        '
        Me.nbtReallocate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtReallocate.FlatAppearance.BorderSize = 0
        Me.nbtReallocate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtReallocate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtReallocate.Highlight = False
        Me.nbtReallocate.InvertBorder = True
        Me.nbtReallocate.Location = New System.Drawing.Point(632, 15)
        Me.nbtReallocate.Name = "nbtReallocate"
        Me.nbtReallocate.OverrideButtonColours = False
        Me.nbtReallocate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtReallocate.Size = New System.Drawing.Size(170, 33)
        Me.nbtReallocate.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtReallocate.TabIndex = 10
        Me.nbtReallocate.Text = "Reallocated Hours to Restaurant"
        Me.nbtReallocate.UseVisualStyleBackColor = False
        Me.nbtReallocate.VeryRound = False
        '
        'nbtExport
        '
        Me.nbtExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtExport.FlatAppearance.BorderSize = 0
        Me.nbtExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtExport.Highlight = False
        Me.nbtExport.InvertBorder = True
        Me.nbtExport.Location = New System.Drawing.Point(808, 15)
        Me.nbtExport.Name = "nbtExport"
        Me.nbtExport.OverrideButtonColours = False
        Me.nbtExport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtExport.Size = New System.Drawing.Size(170, 33)
        Me.nbtExport.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtExport.TabIndex = 8
        Me.nbtExport.Text = "Download All Totals"
        Me.nbtExport.UseVisualStyleBackColor = False
        Me.nbtExport.VeryRound = False
        '
        'pnlBelowTop
        '
        Me.pnlBelowTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBelowTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(42, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.pnlBelowTop.Controls.Add(Me.nlpButtons2)
        Me.pnlBelowTop.Location = New System.Drawing.Point(2, 70)
        Me.pnlBelowTop.Name = "pnlBelowTop"
        Me.pnlBelowTop.Size = New System.Drawing.Size(988, 51)
        Me.pnlBelowTop.TabIndex = 0
        '
        'nlpButtons2
        '
        Me.nlpButtons2.Controls.Add(Me.ncoPrint)
        Me.nlpButtons2.Controls.Add(Me.nckSelectAll)
        Me.nlpButtons2.Controls.Add(Me.nbtChangeOutputPath)
        Me.nlpButtons2.Controls.Add(Me.nbtCompare)
        Me.nlpButtons2.Controls.Add(Me.nbtRecalculate)
        Me.nlpButtons2.Controls.Add(Me.nbtExportPartPeriod)
        Me.nlpButtons2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpButtons2.Location = New System.Drawing.Point(0, 0)
        Me.nlpButtons2.Name = "nlpButtons2"
        Me.nlpButtons2.Size = New System.Drawing.Size(988, 51)
        Me.nlpButtons2.TabIndex = 15
        '
        'ncoPrint
        '
        Me.ncoPrint.CheckBoxes = False
        Me.ncoPrint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ncoPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ncoPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.ncoPrint.ForceAtLeastOneCheck = False
        Me.ncoPrint.ForceRounded = False
        Me.ncoPrint.FormattingEnabled = True
        Me.ncoPrint.Highlight = False
        Me.ncoPrint.IntegralHeight = False
        Me.ncoPrint.Items.AddRange(New Object() {"FN", "FD", "PD", "No Period", ""})
        Me.ncoPrint.Location = New System.Drawing.Point(9, 8)
        Me.ncoPrint.Name = "ncoPrint"
        Me.ncoPrint.PopupThreshold = 0
        Me.ncoPrint.Size = New System.Drawing.Size(115, 33)
        Me.ncoPrint.Style = NewCombo.NewComboStyle.NORMAL
        Me.ncoPrint.TabIndex = 13
        Me.ncoPrint.TextDisplayPrefix = ""
        '
        'nckSelectAll
        '
        Me.nckSelectAll.AutoSize = True
        Me.nckSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.nckSelectAll.Checked = True
        Me.nckSelectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.nckSelectAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nckSelectAll.ForeColor = System.Drawing.Color.Transparent
        Me.nckSelectAll.Highlight = False
        Me.nckSelectAll.Location = New System.Drawing.Point(119, 8)
        Me.nckSelectAll.Name = "nckSelectAll"
        Me.nckSelectAll.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.nckSelectAll.Size = New System.Drawing.Size(159, 33)
        Me.nckSelectAll.TabIndex = 16
        Me.nckSelectAll.Text = ""
        Me.nckSelectAll.UseVisualStyleBackColor = False
        '
        'nbtChangeOutputPath
        '
        Me.nbtChangeOutputPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtChangeOutputPath.FlatAppearance.BorderSize = 0
        Me.nbtChangeOutputPath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtChangeOutputPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtChangeOutputPath.Highlight = False
        Me.nbtChangeOutputPath.InvertBorder = True
        Me.nbtChangeOutputPath.Location = New System.Drawing.Point(278, 8)
        Me.nbtChangeOutputPath.Name = "nbtChangeOutputPath"
        Me.nbtChangeOutputPath.OverrideButtonColours = False
        Me.nbtChangeOutputPath.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtChangeOutputPath.Size = New System.Drawing.Size(170, 33)
        Me.nbtChangeOutputPath.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtChangeOutputPath.TabIndex = 14
        Me.nbtChangeOutputPath.Text = "Change Output Path"
        Me.nbtChangeOutputPath.UseVisualStyleBackColor = False
        Me.nbtChangeOutputPath.VeryRound = False
        Me.nbtChangeOutputPath.Visible = False
        '
        'nbtCompare
        '
        Me.nbtCompare.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtCompare.FlatAppearance.BorderSize = 0
        Me.nbtCompare.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtCompare.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtCompare.Highlight = False
        Me.nbtCompare.InvertBorder = True
        Me.nbtCompare.Location = New System.Drawing.Point(454, 8)
        Me.nbtCompare.Name = "nbtCompare"
        Me.nbtCompare.OverrideButtonColours = False
        Me.nbtCompare.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtCompare.Size = New System.Drawing.Size(170, 33)
        Me.nbtCompare.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtCompare.TabIndex = 12
        Me.nbtCompare.Text = "Compare Hours"
        Me.nbtCompare.UseVisualStyleBackColor = False
        Me.nbtCompare.VeryRound = False
        '
        'nbtRecalculate
        '
        Me.nbtRecalculate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtRecalculate.FlatAppearance.BorderSize = 0
        Me.nbtRecalculate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtRecalculate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtRecalculate.Highlight = False
        Me.nbtRecalculate.InvertBorder = True
        Me.nbtRecalculate.Location = New System.Drawing.Point(630, 8)
        Me.nbtRecalculate.Name = "nbtRecalculate"
        Me.nbtRecalculate.OverrideButtonColours = False
        Me.nbtRecalculate.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtRecalculate.Size = New System.Drawing.Size(170, 33)
        Me.nbtRecalculate.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtRecalculate.TabIndex = 11
        Me.nbtRecalculate.Text = "Paste Timesheets"
        Me.nbtRecalculate.UseVisualStyleBackColor = False
        Me.nbtRecalculate.VeryRound = False
        '
        'nbtExportPartPeriod
        '
        Me.nbtExportPartPeriod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nbtExportPartPeriod.FlatAppearance.BorderSize = 0
        Me.nbtExportPartPeriod.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nbtExportPartPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nbtExportPartPeriod.Highlight = False
        Me.nbtExportPartPeriod.InvertBorder = True
        Me.nbtExportPartPeriod.Location = New System.Drawing.Point(806, 8)
        Me.nbtExportPartPeriod.Name = "nbtExportPartPeriod"
        Me.nbtExportPartPeriod.OverrideButtonColours = False
        Me.nbtExportPartPeriod.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nbtExportPartPeriod.Size = New System.Drawing.Size(170, 33)
        Me.nbtExportPartPeriod.Style = NewButton.NewButtonStyle.NORMAL
        Me.nbtExportPartPeriod.TabIndex = 9
        Me.nbtExportPartPeriod.Text = "Download Part Period Totals"
        Me.nbtExportPartPeriod.UseVisualStyleBackColor = False
        Me.nbtExportPartPeriod.VeryRound = False
        '
        'nlpProcessed
        '
        Me.nlpProcessed.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpProcessed.Controls.Add(Me.nlvProcessed)
        Me.nlpProcessed.Location = New System.Drawing.Point(3, 167)
        Me.nlpProcessed.Name = "nlpProcessed"
        Me.nlpProcessed.Size = New System.Drawing.Size(985, 393)
        Me.nlpProcessed.TabIndex = 265
        '
        'nlvProcessed
        '
        Me.nlvProcessed.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvProcessed.AutoSizeColumns = True
        Me.nlvProcessed.BackColor = System.Drawing.Color.White
        Me.nlvProcessed.BackgroundImage = CType(resources.GetObject("nlvProcessed.BackgroundImage"), System.Drawing.Image)
        Me.nlvProcessed.BackgroundImageTiled = True
        Me.nlvProcessed.BorderColor = Nothing
        Me.nlvProcessed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvProcessed.CheckBoxes = True
        Me.nlvProcessed.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvProcessed.FontPaddingPoints = 8.0!
        Me.nlvProcessed.ForceLeftAlign = False
        Me.nlvProcessed.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvProcessed.HideHeaders = True
        Me.nlvProcessed.HideSelection = False
        Me.nlvProcessed.Location = New System.Drawing.Point(13, 14)
        Me.nlvProcessed.MultiSelect = False
        Me.nlvProcessed.Name = "nlvProcessed"
        Me.nlvProcessed.RoundedBase = NewListView.RoundedBaseOptions.NONE
        Me.nlvProcessed.Size = New System.Drawing.Size(959, 364)
        Me.nlvProcessed.TabIndex = 1
        Me.nlvProcessed.TopBorderColor = Nothing
        Me.nlvProcessed.UseCompatibleStateImageBehavior = False
        Me.nlvProcessed.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvProcessed.UseLastCharOfSubItemAsCheckboxStatus = True
        '
        'nlpReady
        '
        Me.nlpReady.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpReady.Controls.Add(Me.nlvReady)
        Me.nlpReady.Location = New System.Drawing.Point(3, 167)
        Me.nlpReady.Name = "nlpReady"
        Me.nlpReady.Size = New System.Drawing.Size(985, 393)
        Me.nlpReady.TabIndex = 18
        '
        'nlvReady
        '
        Me.nlvReady.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvReady.AutoSizeColumns = True
        Me.nlvReady.BackColor = System.Drawing.Color.White
        Me.nlvReady.BackgroundImage = CType(resources.GetObject("nlvReady.BackgroundImage"), System.Drawing.Image)
        Me.nlvReady.BackgroundImageTiled = True
        Me.nlvReady.BorderColor = Nothing
        Me.nlvReady.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvReady.CheckBoxes = True
        Me.nlvReady.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvReady.FontPaddingPoints = 8.0!
        Me.nlvReady.ForceLeftAlign = False
        Me.nlvReady.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvReady.HideHeaders = True
        Me.nlvReady.HideSelection = False
        Me.nlvReady.Location = New System.Drawing.Point(13, 14)
        Me.nlvReady.MultiSelect = False
        Me.nlvReady.Name = "nlvReady"
        Me.nlvReady.RoundedBase = NewListView.RoundedBaseOptions.NONE
        Me.nlvReady.Size = New System.Drawing.Size(959, 364)
        Me.nlvReady.TabIndex = 0
        Me.nlvReady.TopBorderColor = Nothing
        Me.nlvReady.UseCompatibleStateImageBehavior = False
        Me.nlvReady.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvReady.UseLastCharOfSubItemAsCheckboxStatus = True
        '
        'nlpNotSubmitted
        '
        Me.nlpNotSubmitted.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlpNotSubmitted.Controls.Add(Me.nlvNotSubmitted)
        Me.nlpNotSubmitted.Location = New System.Drawing.Point(3, 167)
        Me.nlpNotSubmitted.Name = "nlpNotSubmitted"
        Me.nlpNotSubmitted.Size = New System.Drawing.Size(985, 393)
        Me.nlpNotSubmitted.TabIndex = 265
        '
        'nlvNotSubmitted
        '
        Me.nlvNotSubmitted.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlvNotSubmitted.AutoSizeColumns = True
        Me.nlvNotSubmitted.BackColor = System.Drawing.Color.White
        Me.nlvNotSubmitted.BackgroundImage = CType(resources.GetObject("nlvNotSubmitted.BackgroundImage"), System.Drawing.Image)
        Me.nlvNotSubmitted.BackgroundImageTiled = True
        Me.nlvNotSubmitted.BorderColor = Nothing
        Me.nlvNotSubmitted.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nlvNotSubmitted.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlvNotSubmitted.FontPaddingPoints = 8.0!
        Me.nlvNotSubmitted.ForceLeftAlign = True
        Me.nlvNotSubmitted.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nlvNotSubmitted.HideHeaders = True
        Me.nlvNotSubmitted.HideSelection = False
        Me.nlvNotSubmitted.Location = New System.Drawing.Point(13, 14)
        Me.nlvNotSubmitted.MultiSelect = False
        Me.nlvNotSubmitted.Name = "nlvNotSubmitted"
        Me.nlvNotSubmitted.RoundedBase = NewListView.RoundedBaseOptions.NONE
        Me.nlvNotSubmitted.Size = New System.Drawing.Size(959, 364)
        Me.nlvNotSubmitted.TabIndex = 1
        Me.nlvNotSubmitted.TopBorderColor = Nothing
        Me.nlvNotSubmitted.UseCompatibleStateImageBehavior = False
        Me.nlvNotSubmitted.UseLast2CharsOfSubItemAsImageIndex = False
        Me.nlvNotSubmitted.UseLastCharOfSubItemAsCheckboxStatus = False
        '
        'nssMain
        '
        Me.nssMain.SetAllowWrap(False)
        Me.nssMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nssMain.BackColor = System.Drawing.Color.White
        Me.nssMain.SetGapSize(3)
        Me.nssMain.SetButtonWidthValue(180)
        Me.nssMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nssMain.SetSearchText("")
        Me.nssMain.Items = CType(resources.GetObject("nssMain.Items"), System.Collections.Generic.List(Of String))
        Me.nssMain.Location = New System.Drawing.Point(2, 125)
        Me.nssMain.Margin = New System.Windows.Forms.Padding(4)
        Me.nssMain.MaximumSize = New System.Drawing.Size(2560, 40)
        Me.nssMain.MinimumSize = New System.Drawing.Size(600, 40)
        Me.nssMain.Name = "nssMain"
        Me.nssMain.SetFontSize(9.749999!)
        Me.nssMain.SetButtonWidth(180)
        Me.nssMain.SelectedIndex = 0
        Me.nssMain.Size = New System.Drawing.Size(689, 40)
        Me.nssMain.TabIndex = 268
        '
        'nlbEnding
        '
        Me.nlbEnding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nlbEnding.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbEnding.Location = New System.Drawing.Point(676, 137)
        Me.nlbEnding.Name = "nlbEnding"
        Me.nlbEnding.Size = New System.Drawing.Size(148, 23)
        Me.nlbEnding.TabIndex = 266
        Me.nlbEnding.Text = "Ending:"
        Me.nlbEnding.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmNewLookPayroll_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(129, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1018, 594)
        Me.Controls.Add(Me.grpStores_0)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pbrProgress)
        Me.Controls.Add(Me.lblProcess)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnExceptions)
        Me.Controls.Add(Me.btnCompareMYOB)
        Me.Controls.Add(Me.btnPrintRealloc)
        Me.Controls.Add(Me.btnReallocate)
        Me.Controls.Add(Me.btnReprint)
        Me.Controls.Add(Me.btnRecalc)
        Me.Controls.Add(Me.btnPrintStaffAccruals)
        Me.Controls.Add(Me.btnGoPartPeriod)
        Me.Controls.Add(Me.btnSelBlue)
        Me.Controls.Add(Me.btnSelRed)
        Me.Controls.Add(Me.btnSelGreen)
        Me.Controls.Add(Me.btnSelNone)
        Me.Controls.Add(Me.lvwStores)
        Me.Controls.Add(Me.btnSelAll)
        Me.Controls.Add(Me.btnGO)
        Me.Controls.Add(Me.btnPrintOverlapHours)
        Me.Controls.Add(Me.nlpMain)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(1018, 594)
        Me.Name = "frmNewLookPayroll_API"
        Me.Text = "frmNewLookPayroll_API"
        Me.Controls.SetChildIndex(Me.pnlMessage, 0)
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.lblWeekFN, 0)
        Me.Controls.SetChildIndex(Me.pnlProgress, 0)
        Me.Controls.SetChildIndex(Me.btnOutputPath, 0)
        Me.Controls.SetChildIndex(Me.dtpEndingOn, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.nlpMain, 0)
        Me.Controls.SetChildIndex(Me.btnPrintOverlapHours, 0)
        Me.Controls.SetChildIndex(Me.btnGO, 0)
        Me.Controls.SetChildIndex(Me.btnSelAll, 0)
        Me.Controls.SetChildIndex(Me.lvwStores, 0)
        Me.Controls.SetChildIndex(Me.btnSelNone, 0)
        Me.Controls.SetChildIndex(Me.btnSelGreen, 0)
        Me.Controls.SetChildIndex(Me.btnSelRed, 0)
        Me.Controls.SetChildIndex(Me.btnSelBlue, 0)
        Me.Controls.SetChildIndex(Me.btnGoPartPeriod, 0)
        Me.Controls.SetChildIndex(Me.btnPrintStaffAccruals, 0)
        Me.Controls.SetChildIndex(Me.btnRecalc, 0)
        Me.Controls.SetChildIndex(Me.btnReprint, 0)
        Me.Controls.SetChildIndex(Me.btnReallocate, 0)
        Me.Controls.SetChildIndex(Me.btnPrintRealloc, 0)
        Me.Controls.SetChildIndex(Me.btnCompareMYOB, 0)
        Me.Controls.SetChildIndex(Me.btnExceptions, 0)
        Me.Controls.SetChildIndex(Me.lblMessage, 0)
        Me.Controls.SetChildIndex(Me.lblProcess, 0)
        Me.Controls.SetChildIndex(Me.pbrProgress, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.grpStores_0, 0)
        Me.nlpMain.ResumeLayout(False)
        Me.nlpMain.PerformLayout()
        CType(Me.pbRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTop.ResumeLayout(False)
        Me.nlpButtons1.ResumeLayout(False)
        Me.nlpProgress.ResumeLayout(False)
        Me.nlpProgress.PerformLayout()
        Me.pnlBelowTop.ResumeLayout(False)
        Me.nlpButtons2.ResumeLayout(False)
        Me.nlpButtons2.PerformLayout()
        Me.nlpProcessed.ResumeLayout(False)
        Me.nlpReady.ResumeLayout(False)
        Me.nlpNotSubmitted.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
