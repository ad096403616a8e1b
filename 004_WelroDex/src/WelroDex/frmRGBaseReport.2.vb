Option Strict Off

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRGBaseReport))
        Me.pnlInstructions = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.pnlGrdTotal = New System.Windows.Forms.Panel()
        Me.lblsumlbl = New System.Windows.Forms.Label()
        Me.lblTotRows = New System.Windows.Forms.Label()
        Me.lblrclbl = New System.Windows.Forms.Label()
        Me.lblcount = New System.Windows.Forms.Label()
        Me.lblavg = New System.Windows.Forms.Label()
        Me.lblSum = New System.Windows.Forms.Label()
        Me.lblavglbl = New System.Windows.Forms.Label()
        Me.lblcntlbl = New System.Windows.Forms.Label()
        Me.pnlstart = New System.Windows.Forms.Panel()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.pnlFinished = New System.Windows.Forms.Panel()
        Me.btnFinished = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.pnlPrint = New System.Windows.Forms.Panel()
        Me.chkShrinkToFit = New System.Windows.Forms.CheckBox()
        Me.chkLandscape = New System.Windows.Forms.CheckBox()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnPrintPreview = New System.Windows.Forms.Button()
        Me.pnlCloseButton = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnUseDefaultSelections = New System.Windows.Forms.Button()
        Me.chkSaveRunTimeSettings = New System.Windows.Forms.CheckBox()
        Me.pnlReport = New System.Windows.Forms.Panel()
        Me.C1TabControl = New C1.Win.C1Command.C1DockingTab()
        Me.ReportTab = New C1.Win.C1Command.C1DockingTabPage()
        Me.scReport = New System.Windows.Forms.SplitContainer()
        Me.chkSaveValues = New System.Windows.Forms.CheckBox()
        Me.chkSharewithOthers = New System.Windows.Forms.CheckBox()
        Me.btnRemoveCustom = New System.Windows.Forms.Button()
        Me.btnSaveCustom = New System.Windows.Forms.Button()
        Me.cmbCustomReports = New System.Windows.Forms.ComboBox()
        Me.lblusecustomformatting = New System.Windows.Forms.Label()
        Me._ReportGroup = New FlexGroupControl()
        Me.mnuGroups = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.mnuReport = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.TotalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AverageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnhideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PageBreakToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopySelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopySelectionWithHeadingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyTheReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FreezeColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearFrozenColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.rdTotalsBottom = New System.Windows.Forms.RadioButton()
        Me.rdTotalsTop = New System.Windows.Forms.RadioButton()
        Me._pnltotals = New System.Windows.Forms.Panel()
        Me._fppagebreaks = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblpb = New System.Windows.Forms.Label()
        Me.tsCustomisation = New System.Windows.Forms.ToolStrip()
        Me.btnCustomisation = New System.Windows.Forms.ToolStripButton()
        Me.nlpnlButtons = New System.Windows.Forms.Panel()
        Me.nlpnlGrdTotal = New System.Windows.Forms.Panel()
        Me.nlpnlstart = New System.Windows.Forms.Panel()
        Me.nlbtnPrevious = New NewButton()
        Me.nlbtnstart = New NewButton()
        Me.nlpnlFinished = New System.Windows.Forms.Panel()
        Me.nlbtnFinished = New NewButton()
        Me.nlbtnNext = New NewButton()
        Me.nlPnlPrint = New System.Windows.Forms.Panel()
        Me.nlbtnPrint = New NewButton()
        Me.nlbtnPrintPreview = New NewButton()
        Me.nlbtnExport = New NewButton()
        Me.nlchkLandscape = New NewCheckBox()
        Me.nlchkShrinkToFit = New NewCheckBox()
        Me.nlpnlCloseButton = New System.Windows.Forms.Panel()
        Me.nlbtnClose = New NewButton()
        Me.pnlstatus = New System.Windows.Forms.Panel()
        Me.nlbtnUseDefaultSelections = New NewButton()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.ReportProgress = New System.Windows.Forms.ProgressBar()
        Me.lblReportId = New System.Windows.Forms.Label()
        Me.LBLRLBL = New System.Windows.Forms.Label()
        Me.ToolTips2 = New System.Windows.Forms.ToolTip(Me._components)
        Me.tmrProgress = New System.Windows.Forms.Timer(Me._components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslDeptRestrictions = New System.Windows.Forms.ToolStripLabel()
        Me.pnlInstructions.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlGrdTotal.SuspendLayout()
        Me.pnlstart.SuspendLayout()
        Me.pnlFinished.SuspendLayout()
        Me.pnlPrint.SuspendLayout()
        Me.pnlCloseButton.SuspendLayout()
        Me.pnlReport.SuspendLayout()
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.ReportTab.SuspendLayout()
        CType(Me.scReport, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scReport.Panel1.SuspendLayout()
        Me.scReport.Panel2.SuspendLayout()
        Me.scReport.SuspendLayout()
        CType(Me._ReportGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._ReportGroup.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuReport.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me._pnltotals.SuspendLayout()
        Me.tsCustomisation.SuspendLayout()
        Me.nlpnlButtons.SuspendLayout()
        Me.nlpnlstart.SuspendLayout()
        Me.nlpnlFinished.SuspendLayout()
        Me.nlPnlPrint.SuspendLayout()
        Me.nlpnlCloseButton.SuspendLayout()
        Me.pnlstatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlInstructions
        '
        Me.pnlInstructions.Controls.Add(Me.Button2)
        Me.pnlInstructions.Controls.Add(Me.lblInstructions)
        Me.pnlInstructions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInstructions.Location = New System.Drawing.Point(0, 0)
        Me.pnlInstructions.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlInstructions.Name = Global.StringTable.StringTable.GetMessageText(537846)
        Me.pnlInstructions.Padding = New System.Windows.Forms.Padding(4)
        Me.pnlInstructions.Size = New System.Drawing.Size(998, 40)
        Me.pnlInstructions.TabIndex = 0
        Me.pnlInstructions.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(323, 9)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = CStr(ResolveObjectByIndex(330864))
        Me.Button2.Size = New System.Drawing.Size(56, 18)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = Global.StringTable.StringTable.GetMessageText(330864)
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'lblInstructions
        '
        Me.lblInstructions.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(213860)), 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.Location = New System.Drawing.Point(4, 4)
        Me.lblInstructions.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblInstructions.Name = CStr(ResolveObjectByIndex(213782))
        Me.lblInstructions.Size = New System.Drawing.Size(651, 32)
        Me.lblInstructions.TabIndex = 0
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.pnlGrdTotal)
        Me.pnlButtons.Controls.Add(Me.pnlstart)
        Me.pnlButtons.Controls.Add(Me.pnlFinished)
        Me.pnlButtons.Controls.Add(Me.pnlPrint)
        Me.pnlButtons.Controls.Add(Me.pnlCloseButton)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 376)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlButtons.Name = CStr(ResolveObjectByIndex(315406))
        Me.pnlButtons.Size = New System.Drawing.Size(998, 66)
        Me.pnlButtons.TabIndex = 1
        '
        'pnlGrdTotal
        '
        Me.pnlGrdTotal.Controls.Add(Me.lblsumlbl)
        Me.pnlGrdTotal.Controls.Add(Me.lblTotRows)
        Me.pnlGrdTotal.Controls.Add(Me.lblrclbl)
        Me.pnlGrdTotal.Controls.Add(Me.lblcount)
        Me.pnlGrdTotal.Controls.Add(Me.lblavg)
        Me.pnlGrdTotal.Controls.Add(Me.lblSum)
        Me.pnlGrdTotal.Controls.Add(Me.lblavglbl)
        Me.pnlGrdTotal.Controls.Add(Me.lblcntlbl)
        Me.pnlGrdTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrdTotal.Location = New System.Drawing.Point(0, 0)
        Me.pnlGrdTotal.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlGrdTotal.Name = CStr(ResolveObjectByIndex(538110))
        Me.pnlGrdTotal.Size = New System.Drawing.Size(308, 66)
        Me.pnlGrdTotal.TabIndex = 10
        Me.pnlGrdTotal.Visible = False
        '
        'lblsumlbl
        '
        Me.lblsumlbl.Location = New System.Drawing.Point(5, 7)
        Me.lblsumlbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblsumlbl.Name = CStr(ResolveObjectByIndex(538136))
        Me.lblsumlbl.Size = New System.Drawing.Size(40, 13)
        Me.lblsumlbl.TabIndex = 1
        Me.lblsumlbl.Text = CStr(ResolveObjectByIndex(538158))
        Me.lblsumlbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotRows
        '
        Me.lblTotRows.AutoSize = True
        Me.lblTotRows.Location = New System.Drawing.Point(166, 24)
        Me.lblTotRows.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTotRows.Name = CStr(ResolveObjectByIndex(538172))
        Me.lblTotRows.Size = New System.Drawing.Size(13, 13)
        Me.lblTotRows.TabIndex = 7
        Me.lblTotRows.Text = Global.StringTable.StringTable.GetMessageText(5324)
        '
        'lblrclbl
        '
        Me.lblrclbl.Location = New System.Drawing.Point(96, 24)
        Me.lblrclbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblrclbl.Name = CStr(ResolveObjectByIndex(538196))
        Me.lblrclbl.Size = New System.Drawing.Size(66, 13)
        Me.lblrclbl.TabIndex = 6
        Me.lblrclbl.Text = CStr(ResolveObjectByIndex(538216))
        Me.lblrclbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblcount
        '
        Me.lblcount.AutoSize = True
        Me.lblcount.Location = New System.Drawing.Point(50, 25)
        Me.lblcount.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblcount.Name = CStr(ResolveObjectByIndex(538244))
        Me.lblcount.Size = New System.Drawing.Size(13, 13)
        Me.lblcount.TabIndex = 5
        Me.lblcount.Text = Global.StringTable.StringTable.GetMessageText(5324)
        '
        'lblavg
        '
        Me.lblavg.AutoSize = True
        Me.lblavg.Location = New System.Drawing.Point(166, 7)
        Me.lblavg.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblavg.Name = CStr(ResolveObjectByIndex(538264))
        Me.lblavg.Size = New System.Drawing.Size(13, 13)
        Me.lblavg.TabIndex = 4
        Me.lblavg.Text = CStr(ResolveObjectByIndex(5324))
        '
        'lblSum
        '
        Me.lblSum.AutoSize = True
        Me.lblSum.Location = New System.Drawing.Point(50, 7)
        Me.lblSum.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSum.Name = CStr(ResolveObjectByIndex(538280))
        Me.lblSum.Size = New System.Drawing.Size(13, 13)
        Me.lblSum.TabIndex = 3
        Me.lblSum.Text = Global.StringTable.StringTable.GetMessageText(5324)
        '
        'lblavglbl
        '
        Me.lblavglbl.Location = New System.Drawing.Point(122, 7)
        Me.lblavglbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblavglbl.Name = CStr(ResolveObjectByIndex(538296))
        Me.lblavglbl.Size = New System.Drawing.Size(40, 13)
        Me.lblavglbl.TabIndex = 2
        Me.lblavglbl.Text = Global.StringTable.StringTable.GetMessageText(538318)
        Me.lblavglbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblcntlbl
        '
        Me.lblcntlbl.Location = New System.Drawing.Point(2, 25)
        Me.lblcntlbl.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblcntlbl.Name = CStr(ResolveObjectByIndex(538332))
        Me.lblcntlbl.Size = New System.Drawing.Size(40, 13)
        Me.lblcntlbl.TabIndex = 0
        Me.lblcntlbl.Text = Global.StringTable.StringTable.GetMessageText(538354)
        Me.lblcntlbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlstart
        '
        Me.pnlstart.Controls.Add(Me.btnStart)
        Me.pnlstart.Controls.Add(Me.btnPrevious)
        Me.pnlstart.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlstart.Location = New System.Drawing.Point(308, 0)
        Me.pnlstart.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlstart.Name = Global.StringTable.StringTable.GetMessageText(538372)
        Me.pnlstart.Size = New System.Drawing.Size(160, 66)
        Me.pnlstart.TabIndex = 9
        '
        'btnStart
        '
        Me.btnStart.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnStart.Location = New System.Drawing.Point(9, 4)
        Me.btnStart.Margin = New System.Windows.Forms.Padding(2)
        Me.btnStart.Name = Global.StringTable.StringTable.GetMessageText(537976)
        Me.btnStart.Size = New System.Drawing.Size(56, 22)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = CStr(ResolveObjectByIndex(77944))
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        Me.btnPrevious.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPrevious.Location = New System.Drawing.Point(69, 4)
        Me.btnPrevious.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrevious.Name = CStr(ResolveObjectByIndex(537924))
        Me.btnPrevious.Size = New System.Drawing.Size(83, 22)
        Me.btnPrevious.TabIndex = 3
        Me.btnPrevious.Text = CStr(ResolveObjectByIndex(537950))
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'pnlFinished
        '
        Me.pnlFinished.Controls.Add(Me.btnFinished)
        Me.pnlFinished.Controls.Add(Me.btnNext)
        Me.pnlFinished.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlFinished.Location = New System.Drawing.Point(468, 0)
        Me.pnlFinished.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlFinished.Name = CStr(ResolveObjectByIndex(538392))
        Me.pnlFinished.Size = New System.Drawing.Size(139, 66)
        Me.pnlFinished.TabIndex = 8
        '
        'btnFinished
        '
        Me.btnFinished.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnFinished.Location = New System.Drawing.Point(78, 4)
        Me.btnFinished.Margin = New System.Windows.Forms.Padding(2)
        Me.btnFinished.Name = CStr(ResolveObjectByIndex(537880))
        Me.btnFinished.Size = New System.Drawing.Size(56, 22)
        Me.btnFinished.TabIndex = 5
        Me.btnFinished.Text = CStr(ResolveObjectByIndex(228914))
        Me.btnFinished.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnNext.Location = New System.Drawing.Point(4, 4)
        Me.btnNext.Margin = New System.Windows.Forms.Padding(2)
        Me.btnNext.Name = Global.StringTable.StringTable.GetMessageText(220670)
        Me.btnNext.Size = New System.Drawing.Size(69, 22)
        Me.btnNext.TabIndex = 4
        Me.btnNext.Text = CStr(ResolveObjectByIndex(537906))
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'pnlPrint
        '
        Me.pnlPrint.Controls.Add(Me.chkShrinkToFit)
        Me.pnlPrint.Controls.Add(Me.chkLandscape)
        Me.pnlPrint.Controls.Add(Me.btnPrint)
        Me.pnlPrint.Controls.Add(Me.btnExport)
        Me.pnlPrint.Controls.Add(Me.btnPrintPreview)
        Me.pnlPrint.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlPrint.Location = New System.Drawing.Point(607, 0)
        Me.pnlPrint.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlPrint.Name = CStr(ResolveObjectByIndex(538418))
        Me.pnlPrint.Size = New System.Drawing.Size(324, 66)
        Me.pnlPrint.TabIndex = 7
        '
        'chkShrinkToFit
        '
        Me.chkShrinkToFit.AutoSize = True
        Me.chkShrinkToFit.Location = New System.Drawing.Point(4, 37)
        Me.chkShrinkToFit.Margin = New System.Windows.Forms.Padding(2)
        Me.chkShrinkToFit.Name = CStr(ResolveObjectByIndex(538438))
        Me.chkShrinkToFit.Size = New System.Drawing.Size(113, 17)
        Me.chkShrinkToFit.TabIndex = 8
        Me.chkShrinkToFit.Text = Global.StringTable.StringTable.GetMessageText(538470)
        Me.chkShrinkToFit.UseVisualStyleBackColor = True
        '
        'chkLandscape
        '
        Me.chkLandscape.AutoSize = True
        Me.chkLandscape.Location = New System.Drawing.Point(4, 7)
        Me.chkLandscape.Margin = New System.Windows.Forms.Padding(2)
        Me.chkLandscape.Name = Global.StringTable.StringTable.GetMessageText(538512)
        Me.chkLandscape.Size = New System.Drawing.Size(79, 17)
        Me.chkLandscape.TabIndex = 7
        Me.chkLandscape.Text = CStr(ResolveObjectByIndex(538540))
        Me.chkLandscape.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPrint.Location = New System.Drawing.Point(251, 4)
        Me.btnPrint.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrint.Name = Global.StringTable.StringTable.GetMessageText(218612)
        Me.btnPrint.Size = New System.Drawing.Size(70, 22)
        Me.btnPrint.TabIndex = 1
        Me.btnPrint.Text = Global.StringTable.StringTable.GetMessageText(218632)
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnExport.Location = New System.Drawing.Point(98, 4)
        Me.btnExport.Margin = New System.Windows.Forms.Padding(2)
        Me.btnExport.Name = CStr(ResolveObjectByIndex(224026))
        Me.btnExport.Size = New System.Drawing.Size(70, 22)
        Me.btnExport.TabIndex = 6
        Me.btnExport.Text = CStr(ResolveObjectByIndex(323826))
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnPrintPreview.Location = New System.Drawing.Point(176, 4)
        Me.btnPrintPreview.Margin = New System.Windows.Forms.Padding(2)
        Me.btnPrintPreview.Name = Global.StringTable.StringTable.GetMessageText(538562)
        Me.btnPrintPreview.Size = New System.Drawing.Size(70, 22)
        Me.btnPrintPreview.TabIndex = 0
        Me.btnPrintPreview.Text = CStr(ResolveObjectByIndex(538596))
        Me.btnPrintPreview.UseVisualStyleBackColor = True
        '
        'pnlCloseButton
        '
        Me.pnlCloseButton.AutoSize = True
        Me.pnlCloseButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlCloseButton.Controls.Add(Me.btnClose)
        Me.pnlCloseButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlCloseButton.Location = New System.Drawing.Point(931, 0)
        Me.pnlCloseButton.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlCloseButton.Name = CStr(ResolveObjectByIndex(538626))
        Me.pnlCloseButton.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.pnlCloseButton.Size = New System.Drawing.Size(67, 66)
        Me.pnlCloseButton.TabIndex = 6
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnClose.Location = New System.Drawing.Point(4, 4)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClose.Name = CStr(ResolveObjectByIndex(210638))
        Me.btnClose.Size = New System.Drawing.Size(56, 22)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = Global.StringTable.StringTable.GetMessageText(36414)
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnUseDefaultSelections
        '
        Me.btnUseDefaultSelections.Location = New System.Drawing.Point(124, 2)
        Me.btnUseDefaultSelections.Margin = New System.Windows.Forms.Padding(2)
        Me.btnUseDefaultSelections.Name = CStr(ResolveObjectByIndex(538658))
        Me.btnUseDefaultSelections.Size = New System.Drawing.Size(113, 22)
        Me.btnUseDefaultSelections.TabIndex = 10
        Me.btnUseDefaultSelections.Text = CStr(ResolveObjectByIndex(538708))
        Me.btnUseDefaultSelections.UseVisualStyleBackColor = True
        '
        'chkSaveRunTimeSettings
        '
        Me.chkSaveRunTimeSettings.Location = New System.Drawing.Point(270, 4)
        Me.chkSaveRunTimeSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.chkSaveRunTimeSettings.Name = CStr(ResolveObjectByIndex(538756))
        Me.chkSaveRunTimeSettings.Size = New System.Drawing.Size(309, 19)
        Me.chkSaveRunTimeSettings.TabIndex = 9
        Me.chkSaveRunTimeSettings.Text = Global.StringTable.StringTable.GetMessageText(538804)
        Me.chkSaveRunTimeSettings.UseVisualStyleBackColor = True
        '
        'pnlReport
        '
        Me.pnlReport.Controls.Add(Me.C1TabControl)
        Me.pnlReport.Controls.Add(Me.nlpnlButtons)
        Me.pnlReport.Controls.Add(Me.pnlButtons)
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(0, 40)
        Me.pnlReport.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlReport.Name = CStr(ResolveObjectByIndex(537996))
        Me.pnlReport.Size = New System.Drawing.Size(998, 442)
        Me.pnlReport.TabIndex = 2
        '
        'C1TabControl
        '
        Me.C1TabControl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.C1TabControl.Controls.Add(Me.ReportTab)
        Me.C1TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1TabControl.HotTrack = True
        Me.C1TabControl.Location = New System.Drawing.Point(0, 0)
        Me.C1TabControl.Margin = New System.Windows.Forms.Padding(2)
        Me.C1TabControl.Name = Global.StringTable.StringTable.GetMessageText(538920)
        Me.C1TabControl.SelectedIndex = 1
        Me.C1TabControl.SelectedTabBold = True
        Me.C1TabControl.ShowTabList = True
        Me.C1TabControl.Size = New System.Drawing.Size(998, 310)
        Me.C1TabControl.TabIndex = 0
        Me.C1TabControl.TabsSpacing = 5
        Me.C1TabControl.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
        Me.C1TabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'ReportTab
        '
        Me.ReportTab.Controls.Add(Me.scReport)
        Me.ReportTab.Controls.Add(Me.tsCustomisation)
        Me.ReportTab.Location = New System.Drawing.Point(0, 24)
        Me.ReportTab.Name = CStr(ResolveObjectByIndex(538948))
        Me.ReportTab.Size = New System.Drawing.Size(998, 286)
        Me.ReportTab.TabIndex = 1
        Me.ReportTab.Text = Global.StringTable.StringTable.GetMessageText(538086)
        '
        'scReport
        '
        Me.scReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scReport.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scReport.Location = New System.Drawing.Point(0, 27)
        Me.scReport.Name = Global.StringTable.StringTable.GetMessageText(538970)
        Me.scReport.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scReport.Panel1
        '
        Me.scReport.Panel1.BackColor = GetSplitPanelBackColour()
        Me.scReport.Panel1.Controls.Add(Me.chkSaveValues)
        Me.scReport.Panel1.Controls.Add(Me.chkSharewithOthers)
        Me.scReport.Panel1.Controls.Add(Me.btnRemoveCustom)
        Me.scReport.Panel1.Controls.Add(Me.btnSaveCustom)
        Me.scReport.Panel1.Controls.Add(Me.cmbCustomReports)
        Me.scReport.Panel1.Controls.Add(Me.lblusecustomformatting)
        Me.scReport.Panel1Collapsed = True
        '
        'scReport.Panel2
        '
        Me.scReport.Panel2.Controls.Add(Me._ReportGroup)
        Me.scReport.Panel2.Controls.Add(Me.pnlMain)
        Me.scReport.Panel2.Controls.Add(Me._pnltotals)
        Me.scReport.Size = New System.Drawing.Size(998, 259)
        Me.scReport.SplitterDistance = 95
        Me.scReport.TabIndex = 0
        '
        'chkSaveValues
        '
        Me.chkSaveValues.AutoSize = True
        Me.chkSaveValues.Location = New System.Drawing.Point(573, 64)
        Me.chkSaveValues.Name = CStr(ResolveObjectByIndex(538990))
        Me.chkSaveValues.Size = New System.Drawing.Size(137, 17)
        Me.chkSaveValues.TabIndex = 9
        Me.chkSaveValues.Text = CStr(ResolveObjectByIndex(539020))
        Me.chkSaveValues.UseVisualStyleBackColor = True
        '
        'chkSharewithOthers
        '
        Me.chkSharewithOthers.AutoSize = True
        Me.chkSharewithOthers.Location = New System.Drawing.Point(364, 64)
        Me.chkSharewithOthers.Name = CStr(ResolveObjectByIndex(539068))
        Me.chkSharewithOthers.Size = New System.Drawing.Size(167, 17)
        Me.chkSharewithOthers.TabIndex = 8
        Me.chkSharewithOthers.Text = CStr(ResolveObjectByIndex(539108))
        Me.chkSharewithOthers.UseVisualStyleBackColor = True
        '
        'btnRemoveCustom
        '
        Me.btnRemoveCustom.Location = New System.Drawing.Point(501, 27)
        Me.btnRemoveCustom.Name = Global.StringTable.StringTable.GetMessageText(539176)
        Me.btnRemoveCustom.Size = New System.Drawing.Size(164, 31)
        Me.btnRemoveCustom.TabIndex = 5
        Me.btnRemoveCustom.Text = CStr(ResolveObjectByIndex(539210))
        Me.btnRemoveCustom.UseVisualStyleBackColor = True
        '
        'btnSaveCustom
        '
        Me.btnSaveCustom.Location = New System.Drawing.Point(364, 27)
        Me.btnSaveCustom.Name = Global.StringTable.StringTable.GetMessageText(539258)
        Me.btnSaveCustom.Size = New System.Drawing.Size(131, 31)
        Me.btnSaveCustom.TabIndex = 4
        Me.btnSaveCustom.Text = CStr(ResolveObjectByIndex(539288))
        Me.btnSaveCustom.UseVisualStyleBackColor = True
        '
        'cmbCustomReports
        '
        Me.cmbCustomReports.FormattingEnabled = True
        Me.cmbCustomReports.Location = New System.Drawing.Point(16, 29)
        Me.cmbCustomReports.Name = CStr(ResolveObjectByIndex(539328))
        Me.cmbCustomReports.Size = New System.Drawing.Size(341, 21)
        Me.cmbCustomReports.TabIndex = 3
        '
        'lblusecustomformatting
        '
        Me.lblusecustomformatting.AutoSize = True
        Me.lblusecustomformatting.Location = New System.Drawing.Point(13, 12)
        Me.lblusecustomformatting.Name = CStr(ResolveObjectByIndex(539364))
        Me.lblusecustomformatting.Size = New System.Drawing.Size(98, 13)
        Me.lblusecustomformatting.TabIndex = 2
        Me.lblusecustomformatting.Text = Global.StringTable.StringTable.GetMessageText(539412)
        '
        '_ReportGroup
        '
        Me._ReportGroup.AllowDragging = Global.StringTable.StringTable.GetMessageText(50742)
        Me._ReportGroup.AllowFiltering = CStr(ResolveObjectByIndex(166862))
        Me._ReportGroup.AllowSorting = True
        Me._ReportGroup.BackColor = System.Drawing.SystemColors.ControlDark
        Me._ReportGroup.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._ReportGroup.ContextMenuStrip = Me.mnuGroups
        Me._ReportGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me._ReportGroup.ForeColor = System.Drawing.SystemColors.ControlLightLight
        '
        '_ReportGroup.Grid
        '
        Me._ReportGroup.Grid.AllowFreezing = C1.Win.C1FlexGrid.AllowFreezingEnum.Columns
        Me._ReportGroup.Grid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Nodes
        Me._ReportGroup.Grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me._ReportGroup.Grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me._ReportGroup.Grid.AutoResize = True
        Me._ReportGroup.Grid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me._ReportGroup.Grid.ColumnInfo = Global.StringTable.StringTable.GetMessageText(539454)
        Me._ReportGroup.Grid.ContextMenuStrip = Me.mnuReport
        Me._ReportGroup.Grid.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._ReportGroup.Grid.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me._ReportGroup.Grid.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(213860)), 8.25!)
        Me._ReportGroup.Grid.Location = New System.Drawing.Point(0, 35)
        Me._ReportGroup.Grid.Name = ""
        Me._ReportGroup.Grid.Rows.DefaultSize = 19
        Me._ReportGroup.Grid.Rows.Fixed = 2
        Me._ReportGroup.Grid.ShowCursor = True
        Me._ReportGroup.Grid.Size = New System.Drawing.Size(994, 170)
        Me._ReportGroup.Grid.StyleInfo = resources.GetString(Global.StringTable.StringTable.GetMessageText(539596))
        Me._ReportGroup.Grid.TabIndex = 1
        Me._ReportGroup.Grid.Tree.Column = 1
        Me._ReportGroup.Grid.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Symbols
        Me._ReportGroup.Grid.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        Me._ReportGroup.Image = Nothing
        Me._ReportGroup.Location = New System.Drawing.Point(0, 50)
        Me._ReportGroup.LockedColumnsNames = CType(resources.GetObject(CStr(ResolveObjectByIndex(539636))), List(Of String))
        Me._ReportGroup.Name = Global.StringTable.StringTable.GetMessageText(539702)
        Me._ReportGroup.NumericActionColumns = Nothing
        Me._ReportGroup.PrivateColumnNames = Nothing
        Me._ReportGroup.ShowCount = False
        Me._ReportGroup.ShowGroups = True
        Me._ReportGroup.Size = New System.Drawing.Size(998, 209)
        Me._ReportGroup.TabIndex = 1
        Me._ReportGroup.TabStop = False
        Me.ToolTips2.SetToolTip(Me._ReportGroup, CStr(ResolveObjectByIndex(539730)))
        '
        'mnuGroups
        '
        Me.mnuGroups.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuGroups.Name = CStr(ResolveObjectByIndex(539810))
        Me.mnuGroups.Size = New System.Drawing.Size(61, 4)
        '
        'mnuReport
        '
        Me.mnuReport.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.mnuReport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TotalToolStripMenuItem, Me.AverageToolStripMenuItem, Me.HideToolStripMenuItem, Me.UnhideToolStripMenuItem, Me.PageBreakToolStripMenuItem, Me.CopySelectionToolStripMenuItem, Me.CopySelectionWithHeadingsToolStripMenuItem, Me.CopyTheReportToolStripMenuItem, Me.FreezeColumnToolStripMenuItem, Me.ClearFrozenColumnsToolStripMenuItem})
        Me.mnuReport.Name = Global.StringTable.StringTable.GetMessageText(539832)
        Me.mnuReport.Size = New System.Drawing.Size(235, 224)
        '
        'TotalToolStripMenuItem
        '
        Me.TotalToolStripMenuItem.Name = CStr(ResolveObjectByIndex(539854))
        Me.TotalToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.TotalToolStripMenuItem.Text = CStr(ResolveObjectByIndex(181262))
        '
        'AverageToolStripMenuItem
        '
        Me.AverageToolStripMenuItem.Name = CStr(ResolveObjectByIndex(539902))
        Me.AverageToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.AverageToolStripMenuItem.Text = Global.StringTable.StringTable.GetMessageText(539954)
        '
        'HideToolStripMenuItem
        '
        Me.HideToolStripMenuItem.Name = Global.StringTable.StringTable.GetMessageText(539972)
        Me.HideToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.HideToolStripMenuItem.Text = CStr(ResolveObjectByIndex(540018))
        '
        'UnhideToolStripMenuItem
        '
        Me.UnhideToolStripMenuItem.Name = CStr(ResolveObjectByIndex(540030))
        Me.UnhideToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.UnhideToolStripMenuItem.Text = CStr(ResolveObjectByIndex(540080))
        '
        'PageBreakToolStripMenuItem
        '
        Me.PageBreakToolStripMenuItem.Name = CStr(ResolveObjectByIndex(540096))
        Me.PageBreakToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.PageBreakToolStripMenuItem.Text = Global.StringTable.StringTable.GetMessageText(540152)
        '
        'CopySelectionToolStripMenuItem
        '
        Me.CopySelectionToolStripMenuItem.Name = CStr(ResolveObjectByIndex(540176))
        Me.CopySelectionToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.CopySelectionToolStripMenuItem.Text = CStr(ResolveObjectByIndex(540240))
        '
        'CopySelectionWithHeadingsToolStripMenuItem
        '
        Me.CopySelectionWithHeadingsToolStripMenuItem.Name = Global.StringTable.StringTable.GetMessageText(540272)
        Me.CopySelectionWithHeadingsToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.CopySelectionWithHeadingsToolStripMenuItem.Text = Global.StringTable.StringTable.GetMessageText(540360)
        '
        'CopyTheReportToolStripMenuItem
        '
        Me.CopyTheReportToolStripMenuItem.Name = Global.StringTable.StringTable.GetMessageText(540420)
        Me.CopyTheReportToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.CopyTheReportToolStripMenuItem.Text = CStr(ResolveObjectByIndex(540484))
        '
        'FreezeColumnToolStripMenuItem
        '
        Me.FreezeColumnToolStripMenuItem.Name = CStr(ResolveObjectByIndex(540518))
        Me.FreezeColumnToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.FreezeColumnToolStripMenuItem.Text = CStr(ResolveObjectByIndex(540580))
        '
        'ClearFrozenColumnsToolStripMenuItem
        '
        Me.ClearFrozenColumnsToolStripMenuItem.Name = CStr(ResolveObjectByIndex(540610))
        Me.ClearFrozenColumnsToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.ClearFrozenColumnsToolStripMenuItem.Text = CStr(ResolveObjectByIndex(540684))
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.rdTotalsBottom)
        Me.pnlMain.Controls.Add(Me.rdTotalsTop)
        Me.pnlMain.Location = New System.Drawing.Point(16, 56)
        Me.pnlMain.Name = CStr(ResolveObjectByIndex(305958))
        Me.pnlMain.Size = New System.Drawing.Size(341, 30)
        Me.pnlMain.TabIndex = 7
        '
        'rdTotalsBottom
        '
        Me.rdTotalsBottom.AutoSize = True
        Me.rdTotalsBottom.Location = New System.Drawing.Point(172, 6)
        Me.rdTotalsBottom.Name = CStr(ResolveObjectByIndex(540728))
        Me.rdTotalsBottom.Size = New System.Drawing.Size(149, 17)
        Me.rdTotalsBottom.TabIndex = 1
        Me.rdTotalsBottom.TabStop = True
        Me.rdTotalsBottom.Text = CStr(ResolveObjectByIndex(540760))
        Me.rdTotalsBottom.UseVisualStyleBackColor = True
        '
        'rdTotalsTop
        '
        Me.rdTotalsTop.AutoSize = True
        Me.rdTotalsTop.Location = New System.Drawing.Point(4, 6)
        Me.rdTotalsTop.Name = CStr(ResolveObjectByIndex(540814))
        Me.rdTotalsTop.Size = New System.Drawing.Size(132, 17)
        Me.rdTotalsTop.TabIndex = 0
        Me.rdTotalsTop.TabStop = True
        Me.rdTotalsTop.Text = CStr(ResolveObjectByIndex(540840))
        Me.rdTotalsTop.UseVisualStyleBackColor = True
        '
        '_pnltotals
        '
        Me._pnltotals.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me._pnltotals.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._pnltotals.Controls.Add(Me._fppagebreaks)
        Me._pnltotals.Controls.Add(Me.lblpb)
        Me._pnltotals.Dock = System.Windows.Forms.DockStyle.Top
        Me._pnltotals.Location = New System.Drawing.Point(0, 0)
        Me._pnltotals.Name = CStr(ResolveObjectByIndex(540888))
        Me._pnltotals.Size = New System.Drawing.Size(998, 50)
        Me._pnltotals.TabIndex = 4
        '
        '_fppagebreaks
        '
        Me._fppagebreaks.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me._fppagebreaks.ContextMenuStrip = Me.mnuGroups
        Me._fppagebreaks.Dock = System.Windows.Forms.DockStyle.Fill
        Me._fppagebreaks.Location = New System.Drawing.Point(0, 22)
        Me._fppagebreaks.Name = CStr(ResolveObjectByIndex(540912))
        Me._fppagebreaks.Size = New System.Drawing.Size(994, 24)
        Me._fppagebreaks.TabIndex = 2
        '
        'lblpb
        '
        Me.lblpb.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblpb.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpb.ForeColor = System.Drawing.Color.White
        Me.lblpb.Location = New System.Drawing.Point(0, 0)
        Me.lblpb.Name = CStr(ResolveObjectByIndex(540942))
        Me.lblpb.Size = New System.Drawing.Size(994, 22)
        Me.lblpb.TabIndex = 3
        Me.lblpb.Text = Global.StringTable.StringTable.GetMessageText(540956)
        '
        'tsCustomisation
        '
        Me.tsCustomisation.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsCustomisation.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnCustomisation, Me.ToolStripSeparator1, Me.tslDeptRestrictions})
        Me.tsCustomisation.Location = New System.Drawing.Point(0, 0)
        Me.tsCustomisation.Name = CStr(ResolveObjectByIndex(541240))
        Me.tsCustomisation.Size = New System.Drawing.Size(998, 27)
        Me.tsCustomisation.TabIndex = 1
        Me.tsCustomisation.Text = CStr(ResolveObjectByIndex(36900))
        '
        'btnCustomisation
        '
        Me.btnCustomisation.Image = CType(resources.GetObject(CStr(ResolveObjectByIndex(541274))), System.Drawing.Image)
        Me.btnCustomisation.ImageTransparentColor = GetImageTransparentColour()
        Me.btnCustomisation.Name = CStr(ResolveObjectByIndex(541322))
        Me.btnCustomisation.Size = New System.Drawing.Size(131, 24)
        Me.btnCustomisation.Text = CStr(ResolveObjectByIndex(541358))
        '
        'nlpnlButtons
        '
        Me.nlpnlButtons.BackColor = System.Drawing.Color.White
        Me.nlpnlButtons.Controls.Add(Me.nlpnlGrdTotal)
        Me.nlpnlButtons.Controls.Add(Me.nlpnlstart)
        Me.nlpnlButtons.Controls.Add(Me.nlpnlFinished)
        Me.nlpnlButtons.Controls.Add(Me.nlPnlPrint)
        Me.nlpnlButtons.Controls.Add(Me.nlpnlCloseButton)
        Me.nlpnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.nlpnlButtons.Location = New System.Drawing.Point(0, 310)
        Me.nlpnlButtons.Margin = New System.Windows.Forms.Padding(2)
        Me.nlpnlButtons.Name = CStr(ResolveObjectByIndex(541396))
        Me.nlpnlButtons.Size = New System.Drawing.Size(998, 66)
        Me.nlpnlButtons.TabIndex = 8
        '
        'nlpnlGrdTotal
        '
        Me.nlpnlGrdTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nlpnlGrdTotal.Location = New System.Drawing.Point(0, 0)
        Me.nlpnlGrdTotal.Margin = New System.Windows.Forms.Padding(2)
        Me.nlpnlGrdTotal.Name = CStr(ResolveObjectByIndex(541424))
        Me.nlpnlGrdTotal.Size = New System.Drawing.Size(214, 66)
        Me.nlpnlGrdTotal.TabIndex = 10
        Me.nlpnlGrdTotal.Visible = False
        '
        'nlpnlstart
        '
        Me.nlpnlstart.Controls.Add(Me.nlbtnPrevious)
        Me.nlpnlstart.Controls.Add(Me.nlbtnstart)
        Me.nlpnlstart.Dock = System.Windows.Forms.DockStyle.Right
        Me.nlpnlstart.Location = New System.Drawing.Point(214, 0)
        Me.nlpnlstart.Margin = New System.Windows.Forms.Padding(2)
        Me.nlpnlstart.Name = CStr(ResolveObjectByIndex(541454))
        Me.nlpnlstart.Size = New System.Drawing.Size(167, 66)
        Me.nlpnlstart.TabIndex = 9
        '
        'nlbtnPrevious
        '
        Me.nlbtnPrevious.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnPrevious.FlatAppearance.BorderSize = 0
        Me.nlbtnPrevious.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPrevious.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPrevious.Highlight = False
        Me.nlbtnPrevious.InvertBorder = False
        Me.nlbtnPrevious.Location = New System.Drawing.Point(100, 7)
        Me.nlbtnPrevious.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnPrevious.Name = CStr(ResolveObjectByIndex(541478))
        Me.nlbtnPrevious.OverrideButtonColours = False
        Me.nlbtnPrevious.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPrevious.Size = New System.Drawing.Size(56, 25)
        Me.nlbtnPrevious.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnPrevious.TabIndex = 5
        Me.nlbtnPrevious.Text = Global.StringTable.StringTable.GetMessageText(541508)
        Me.nlbtnPrevious.UseVisualStyleBackColor = False
        Me.nlbtnPrevious.VeryRound = False
        '
        'nlbtnstart
        '
        Me.nlbtnstart.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnstart.FlatAppearance.BorderSize = 0
        Me.nlbtnstart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnstart.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnstart.Highlight = False
        Me.nlbtnstart.InvertBorder = False
        Me.nlbtnstart.Location = New System.Drawing.Point(9, 7)
        Me.nlbtnstart.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnstart.Name = CStr(ResolveObjectByIndex(541516))
        Me.nlbtnstart.OverrideButtonColours = False
        Me.nlbtnstart.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnstart.Size = New System.Drawing.Size(86, 25)
        Me.nlbtnstart.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnstart.TabIndex = 4
        Me.nlbtnstart.Text = Global.StringTable.StringTable.GetMessageText(77944)
        Me.nlbtnstart.UseVisualStyleBackColor = False
        Me.nlbtnstart.VeryRound = False
        '
        'nlpnlFinished
        '
        Me.nlpnlFinished.Controls.Add(Me.nlbtnFinished)
        Me.nlpnlFinished.Controls.Add(Me.nlbtnNext)
        Me.nlpnlFinished.Dock = System.Windows.Forms.DockStyle.Right
        Me.nlpnlFinished.Location = New System.Drawing.Point(381, 0)
        Me.nlpnlFinished.Margin = New System.Windows.Forms.Padding(2)
        Me.nlpnlFinished.Name = CStr(ResolveObjectByIndex(541540))
        Me.nlpnlFinished.Size = New System.Drawing.Size(188, 66)
        Me.nlpnlFinished.TabIndex = 8
        '
        'nlbtnFinished
        '
        Me.nlbtnFinished.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnFinished.FlatAppearance.BorderSize = 0
        Me.nlbtnFinished.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnFinished.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnFinished.Highlight = False
        Me.nlbtnFinished.InvertBorder = False
        Me.nlbtnFinished.Location = New System.Drawing.Point(98, 7)
        Me.nlbtnFinished.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnFinished.Name = CStr(ResolveObjectByIndex(541570))
        Me.nlbtnFinished.OverrideButtonColours = False
        Me.nlbtnFinished.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnFinished.Size = New System.Drawing.Size(86, 25)
        Me.nlbtnFinished.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnFinished.TabIndex = 7
        Me.nlbtnFinished.Text = Global.StringTable.StringTable.GetMessageText(228914)
        Me.nlbtnFinished.UseVisualStyleBackColor = False
        Me.nlbtnFinished.VeryRound = False
        '
        'nlbtnNext
        '
        Me.nlbtnNext.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnNext.FlatAppearance.BorderSize = 0
        Me.nlbtnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnNext.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(35298), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnNext.Highlight = False
        Me.nlbtnNext.InvertBorder = False
        Me.nlbtnNext.Location = New System.Drawing.Point(7, 7)
        Me.nlbtnNext.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnNext.Name = CStr(ResolveObjectByIndex(541600))
        Me.nlbtnNext.OverrideButtonColours = False
        Me.nlbtnNext.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnNext.Size = New System.Drawing.Size(86, 25)
        Me.nlbtnNext.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnNext.TabIndex = 6
        Me.nlbtnNext.Text = Global.StringTable.StringTable.GetMessageText(537906)
        Me.nlbtnNext.UseVisualStyleBackColor = False
        Me.nlbtnNext.VeryRound = False
        '
        'nlPnlPrint
        '
        Me.nlPnlPrint.Controls.Add(Me.nlbtnPrint)
        Me.nlPnlPrint.Controls.Add(Me.nlbtnPrintPreview)
        Me.nlPnlPrint.Controls.Add(Me.nlbtnExport)
        Me.nlPnlPrint.Controls.Add(Me.nlchkLandscape)
        Me.nlPnlPrint.Controls.Add(Me.nlchkShrinkToFit)
        Me.nlPnlPrint.Dock = System.Windows.Forms.DockStyle.Right
        Me.nlPnlPrint.Location = New System.Drawing.Point(569, 0)
        Me.nlPnlPrint.Margin = New System.Windows.Forms.Padding(2)
        Me.nlPnlPrint.Name = CStr(ResolveObjectByIndex(541622))
        Me.nlPnlPrint.Size = New System.Drawing.Size(324, 66)
        Me.nlPnlPrint.TabIndex = 7
        '
        'nlbtnPrint
        '
        Me.nlbtnPrint.FlatAppearance.BorderSize = 0
        Me.nlbtnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPrint.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPrint.Highlight = False
        Me.nlbtnPrint.InvertBorder = False
        Me.nlbtnPrint.Location = New System.Drawing.Point(215, 7)
        Me.nlbtnPrint.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnPrint.Name = CStr(ResolveObjectByIndex(541646))
        Me.nlbtnPrint.OverrideButtonColours = False
        Me.nlbtnPrint.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPrint.Size = New System.Drawing.Size(95, 25)
        Me.nlbtnPrint.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnPrint.TabIndex = 12
        Me.nlbtnPrint.Text = CStr(ResolveObjectByIndex(218632))
        Me.nlbtnPrint.UseVisualStyleBackColor = False
        Me.nlbtnPrint.VeryRound = False
        '
        'nlbtnPrintPreview
        '
        Me.nlbtnPrintPreview.FlatAppearance.BorderSize = 0
        Me.nlbtnPrintPreview.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnPrintPreview.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnPrintPreview.Highlight = False
        Me.nlbtnPrintPreview.InvertBorder = False
        Me.nlbtnPrintPreview.Location = New System.Drawing.Point(96, 7)
        Me.nlbtnPrintPreview.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnPrintPreview.Name = Global.StringTable.StringTable.GetMessageText(541670)
        Me.nlbtnPrintPreview.OverrideButtonColours = False
        Me.nlbtnPrintPreview.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnPrintPreview.Size = New System.Drawing.Size(114, 25)
        Me.nlbtnPrintPreview.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnPrintPreview.TabIndex = 11
        Me.nlbtnPrintPreview.Text = CStr(ResolveObjectByIndex(538596))
        Me.nlbtnPrintPreview.UseVisualStyleBackColor = False
        Me.nlbtnPrintPreview.VeryRound = False
        '
        'nlbtnExport
        '
        Me.nlbtnExport.FlatAppearance.BorderSize = 0
        Me.nlbtnExport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnExport.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnExport.Highlight = False
        Me.nlbtnExport.InvertBorder = False
        Me.nlbtnExport.Location = New System.Drawing.Point(5, 7)
        Me.nlbtnExport.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnExport.Name = CStr(ResolveObjectByIndex(541708))
        Me.nlbtnExport.OverrideButtonColours = False
        Me.nlbtnExport.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnExport.Size = New System.Drawing.Size(86, 25)
        Me.nlbtnExport.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnExport.TabIndex = 10
        Me.nlbtnExport.Text = CStr(ResolveObjectByIndex(323826))
        Me.nlbtnExport.UseVisualStyleBackColor = False
        Me.nlbtnExport.VeryRound = False
        '
        'nlchkLandscape
        '
        Me.nlchkLandscape.AutoSize = True
        Me.nlchkLandscape.BackColor = System.Drawing.Color.Transparent
        Me.nlchkLandscape.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkLandscape.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkLandscape.Highlight = False
        Me.nlchkLandscape.Location = New System.Drawing.Point(3, 34)
        Me.nlchkLandscape.Margin = New System.Windows.Forms.Padding(2)
        Me.nlchkLandscape.Name = CStr(ResolveObjectByIndex(541734))
        Me.nlchkLandscape.Padding = New System.Windows.Forms.Padding(11, 0, 0, 0)
        Me.nlchkLandscape.Size = New System.Drawing.Size(119, 33)
        Me.nlchkLandscape.TabIndex = 9
        Me.nlchkLandscape.Text = CStr(ResolveObjectByIndex(538540))
        Me.nlchkLandscape.UseVisualStyleBackColor = False
        '
        'nlchkShrinkToFit
        '
        Me.nlchkShrinkToFit.AutoSize = True
        Me.nlchkShrinkToFit.BackColor = System.Drawing.Color.Transparent
        Me.nlchkShrinkToFit.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlchkShrinkToFit.ForeColor = System.Drawing.Color.Transparent
        Me.nlchkShrinkToFit.Highlight = False
        Me.nlchkShrinkToFit.Location = New System.Drawing.Point(148, 34)
        Me.nlchkShrinkToFit.Margin = New System.Windows.Forms.Padding(2)
        Me.nlchkShrinkToFit.Name = CStr(ResolveObjectByIndex(541766))
        Me.nlchkShrinkToFit.Padding = New System.Windows.Forms.Padding(11, 0, 0, 0)
        Me.nlchkShrinkToFit.Size = New System.Drawing.Size(177, 33)
        Me.nlchkShrinkToFit.TabIndex = 8
        Me.nlchkShrinkToFit.Text = CStr(ResolveObjectByIndex(538470))
        Me.nlchkShrinkToFit.UseVisualStyleBackColor = False
        '
        'nlpnlCloseButton
        '
        Me.nlpnlCloseButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.nlpnlCloseButton.Controls.Add(Me.nlbtnClose)
        Me.nlpnlCloseButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.nlpnlCloseButton.Location = New System.Drawing.Point(893, 0)
        Me.nlpnlCloseButton.Margin = New System.Windows.Forms.Padding(2)
        Me.nlpnlCloseButton.Name = Global.StringTable.StringTable.GetMessageText(541802)
        Me.nlpnlCloseButton.Padding = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.nlpnlCloseButton.Size = New System.Drawing.Size(105, 66)
        Me.nlpnlCloseButton.TabIndex = 6
        '
        'nlbtnClose
        '
        Me.nlbtnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnClose.FlatAppearance.BorderSize = 0
        Me.nlbtnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnClose.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnClose.Highlight = False
        Me.nlbtnClose.InvertBorder = False
        Me.nlbtnClose.Location = New System.Drawing.Point(12, 7)
        Me.nlbtnClose.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnClose.Name = CStr(ResolveObjectByIndex(239980))
        Me.nlbtnClose.OverrideButtonColours = False
        Me.nlbtnClose.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnClose.Size = New System.Drawing.Size(86, 25)
        Me.nlbtnClose.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnClose.TabIndex = 5
        Me.nlbtnClose.Text = CStr(ResolveObjectByIndex(36414))
        Me.nlbtnClose.UseVisualStyleBackColor = False
        Me.nlbtnClose.VeryRound = False
        '
        'pnlstatus
        '
        Me.pnlstatus.Controls.Add(Me.nlbtnUseDefaultSelections)
        Me.pnlstatus.Controls.Add(Me.btnUseDefaultSelections)
        Me.pnlstatus.Controls.Add(Me.lblDesc)
        Me.pnlstatus.Controls.Add(Me.chkSaveRunTimeSettings)
        Me.pnlstatus.Controls.Add(Me.lblProgress)
        Me.pnlstatus.Controls.Add(Me.ReportProgress)
        Me.pnlstatus.Controls.Add(Me.lblReportId)
        Me.pnlstatus.Controls.Add(Me.LBLRLBL)
        Me.pnlstatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlstatus.Location = New System.Drawing.Point(0, 482)
        Me.pnlstatus.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlstatus.Name = CStr(ResolveObjectByIndex(541838))
        Me.pnlstatus.Size = New System.Drawing.Size(998, 30)
        Me.pnlstatus.TabIndex = 3
        '
        'nlbtnUseDefaultSelections
        '
        Me.nlbtnUseDefaultSelections.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.nlbtnUseDefaultSelections.FlatAppearance.BorderSize = 0
        Me.nlbtnUseDefaultSelections.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.nlbtnUseDefaultSelections.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(35298)), 9.749999!, System.Drawing.FontStyle.Bold)
        Me.nlbtnUseDefaultSelections.Highlight = False
        Me.nlbtnUseDefaultSelections.InvertBorder = False
        Me.nlbtnUseDefaultSelections.Location = New System.Drawing.Point(125, 1)
        Me.nlbtnUseDefaultSelections.Margin = New System.Windows.Forms.Padding(2)
        Me.nlbtnUseDefaultSelections.Name = CStr(ResolveObjectByIndex(541860))
        Me.nlbtnUseDefaultSelections.OverrideButtonColours = False
        Me.nlbtnUseDefaultSelections.OverrideInactiveTextColour = System.Drawing.Color.Transparent
        Me.nlbtnUseDefaultSelections.Size = New System.Drawing.Size(97, 25)
        Me.nlbtnUseDefaultSelections.Style = NewButton.NewButtonStyle.NORMAL
        Me.nlbtnUseDefaultSelections.TabIndex = 11
        Me.nlbtnUseDefaultSelections.Text = CStr(ResolveObjectByIndex(541914))
        Me.nlbtnUseDefaultSelections.UseVisualStyleBackColor = False
        Me.nlbtnUseDefaultSelections.VeryRound = False
        Me.nlbtnUseDefaultSelections.Visible = False
        '
        'lblDesc
        '
        Me.lblDesc.AutoSize = True
        Me.lblDesc.Location = New System.Drawing.Point(266, 7)
        Me.lblDesc.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDesc.Name = Global.StringTable.StringTable.GetMessageText(307700)
        Me.lblDesc.Size = New System.Drawing.Size(0, 13)
        Me.lblDesc.TabIndex = 4
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(213860)), 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress.Location = New System.Drawing.Point(758, 7)
        Me.lblProgress.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblProgress.Name = CStr(ResolveObjectByIndex(541940))
        Me.lblProgress.Size = New System.Drawing.Size(24, 13)
        Me.lblProgress.TabIndex = 3
        Me.lblProgress.Text = CStr(ResolveObjectByIndex(541966))
        '
        'ReportProgress
        '
        Me.ReportProgress.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.ReportProgress.Location = New System.Drawing.Point(830, 5)
        Me.ReportProgress.Margin = New System.Windows.Forms.Padding(2)
        Me.ReportProgress.Name = CStr(ResolveObjectByIndex(541976))
        Me.ReportProgress.Size = New System.Drawing.Size(159, 14)
        Me.ReportProgress.TabIndex = 2
        '
        'lblReportId
        '
        Me.lblReportId.AutoSize = True
        Me.lblReportId.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportId.Location = New System.Drawing.Point(63, 7)
        Me.lblReportId.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblReportId.Name = Global.StringTable.StringTable.GetMessageText(542008)
        Me.lblReportId.Size = New System.Drawing.Size(31, 13)
        Me.lblReportId.TabIndex = 1
        Me.lblReportId.Text = CStr(ResolveObjectByIndex(31816))
        '
        'LBLRLBL
        '
        Me.LBLRLBL.AutoSize = True
        Me.LBLRLBL.Location = New System.Drawing.Point(10, 6)
        Me.LBLRLBL.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LBLRLBL.Name = Global.StringTable.StringTable.GetMessageText(542034)
        Me.LBLRLBL.Size = New System.Drawing.Size(53, 13)
        Me.LBLRLBL.TabIndex = 0
        Me.LBLRLBL.Text = CStr(ResolveObjectByIndex(542052))
        '
        'tmrProgress
        '
        Me.tmrProgress.Interval = 1500
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = CStr(ResolveObjectByIndex(304242))
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'tslDeptRestrictions
        '
        Me.tslDeptRestrictions.Font = New System.Drawing.Font(CStr(ResolveObjectByIndex(28060)), 9.0!, System.Drawing.FontStyle.Bold)
        Me.tslDeptRestrictions.ForeColor = System.Drawing.Color.Red
        Me.tslDeptRestrictions.Name = CStr(ResolveObjectByIndex(542074))
        Me.tslDeptRestrictions.Size = New System.Drawing.Size(213, 24)
        Me.tslDeptRestrictions.Text = CStr(ResolveObjectByIndex(542116))
        '
        'frmRGBaseReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(998, 512)
        Me.Controls.Add(Me.pnlReport)
        Me.Controls.Add(Me.pnlInstructions)
        Me.Controls.Add(Me.pnlstatus)
        Me.Font = New System.Drawing.Font(Global.StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = Global.StringTable.StringTable.GetMessageText(542192)
        Me.Text = Global.StringTable.StringTable.GetMessageText(538058)
        Me.pnlInstructions.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.pnlGrdTotal.ResumeLayout(False)
        Me.pnlGrdTotal.PerformLayout()
        Me.pnlstart.ResumeLayout(False)
        Me.pnlFinished.ResumeLayout(False)
        Me.pnlPrint.ResumeLayout(False)
        Me.pnlPrint.PerformLayout()
        Me.pnlCloseButton.ResumeLayout(False)
        Me.pnlReport.ResumeLayout(False)
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.ReportTab.ResumeLayout(False)
        Me.ReportTab.PerformLayout()
        Me.scReport.Panel1.ResumeLayout(False)
        Me.scReport.Panel1.PerformLayout()
        Me.scReport.Panel2.ResumeLayout(False)
        CType(Me.scReport, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scReport.ResumeLayout(False)
        CType(Me._ReportGroup.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._ReportGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuReport.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me._pnltotals.ResumeLayout(False)
        Me.tsCustomisation.ResumeLayout(False)
        Me.tsCustomisation.PerformLayout()
        Me.nlpnlButtons.ResumeLayout(False)
        Me.nlpnlstart.ResumeLayout(False)
        Me.nlpnlFinished.ResumeLayout(False)
        Me.nlPnlPrint.ResumeLayout(False)
        Me.nlPnlPrint.PerformLayout()
        Me.nlpnlCloseButton.ResumeLayout(False)
        Me.pnlstatus.ResumeLayout(False)
        Me.pnlstatus.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
