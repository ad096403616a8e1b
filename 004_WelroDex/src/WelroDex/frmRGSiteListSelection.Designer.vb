Namespace WelroDex
Partial Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRGSiteListSelection))
        Me.pnlSites = New System.Windows.Forms.Panel
        Me.pnlGrid = New System.Windows.Forms.Panel
        Me.scSites = New System.Windows.Forms.SplitContainer
        Me._tpaddfilter = New C1.Win.C1Command.C1DockingTab
        Me._tpTsDate = New C1.Win.C1Command.C1DockingTabPage
        Me.ucbyTS = New uctGroupCheck
        Me.Label2 = New System.Windows.Forms.Label
        Me._chkSelectUnSubmitted = New System.Windows.Forms.CheckBox
        Me._chkSelectSubmitted = New System.Windows.Forms.CheckBox
        Me._chkSelectProcessed = New System.Windows.Forms.CheckBox
        Me.dtTsEndDate = New System.Windows.Forms.DateTimePicker
        Me._tppgb = New C1.Win.C1Command.C1DockingTabPage
        Me.ucGBBatches = New uctGroupCheck
        Me.chkToggleAllBatches = New System.Windows.Forms.CheckBox
        Me._lvwbatches = New System.Windows.Forms.ListView
        Me._tpstates = New C1.Win.C1Command.C1DockingTabPage
        Me.ucstates = New uctGroupCheck
        Me.chkstatestoggle = New System.Windows.Forms.CheckBox
        Me._lvwstates = New System.Windows.Forms.ListView
        Me._tpPortalGroups = New C1.Win.C1Command.C1DockingTabPage
        Me.ucSportalGroups = New uctGroupCheck
        Me.btnDelGroups = New System.Windows.Forms.Button
        Me.chkToggleReportGroups = New System.Windows.Forms.CheckBox
        Me._lvReportGroups = New System.Windows.Forms.ListView
        Me.grdSiteList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnlTick = New System.Windows.Forms.Panel
        Me.chkReportAsSubsites = New System.Windows.Forms.CheckBox
        Me.btnSaveRepGroup = New System.Windows.Forms.Button
        Me.chkToggle = New System.Windows.Forms.CheckBox
        Me.pnlwait = New System.Windows.Forms.Panel
        Me.lblLoading = New System.Windows.Forms.Label
        Me.pbWait = New System.Windows.Forms.ProgressBar
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblcnt = New System.Windows.Forms.Label
        Me.pnlFilter = New System.Windows.Forms.Panel
        Me.chkAdvFilter = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnClear = New System.Windows.Forms.Button
        Me.txtfilter = New System.Windows.Forms.TextBox
        Me.tmrLoad = New System.Windows.Forms.Timer(Me._components)
        Me.tmrSearch = New System.Windows.Forms.Timer(Me._components)
        Me.pnlSites.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        CType(Me.scSites, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scSites.Panel1.SuspendLayout()
        Me.scSites.Panel2.SuspendLayout()
        Me.scSites.SuspendLayout()
        CType(Me._tpaddfilter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._tpaddfilter.SuspendLayout()
        Me._tpTsDate.SuspendLayout()
        Me.ucbyTS.SuspendLayout()
        Me._tppgb.SuspendLayout()
        Me.ucGBBatches.SuspendLayout()
        Me._tpstates.SuspendLayout()
        Me.ucstates.SuspendLayout()
        Me._tpPortalGroups.SuspendLayout()
        Me.ucSportalGroups.SuspendLayout()
        CType(Me.grdSiteList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTick.SuspendLayout()
        Me.pnlwait.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlFilter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSites
        '
        Me.pnlSites.Controls.Add(Me.pnlGrid)
        Me.pnlSites.Controls.Add(Me.pnlFilter)
        Me.pnlSites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSites.Location = New System.Drawing.Point(0, 0)
        Me.pnlSites.Name = "pnlSites"
        Me.pnlSites.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlSites.Size = New System.Drawing.Size(1044, 379)
        Me.pnlSites.TabIndex = 3
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.scSites)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Location = New System.Drawing.Point(5, 32)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(1034, 342)
        Me.pnlGrid.TabIndex = 6
        '
        'scSites
        '
        Me.scSites.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scSites.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scSites.Location = New System.Drawing.Point(0, 0)
        Me.scSites.Name = "scSites"
        '
        'scSites.Panel1
        '
        Me.scSites.Panel1.AutoScroll = True
        Me.scSites.Panel1.Controls.Add(Me._tpaddfilter)
        '
        'scSites.Panel2
        '
        Me.scSites.Panel2.Controls.Add(Me.grdSiteList)
        Me.scSites.Panel2.Controls.Add(Me.pnlTick)
        Me.scSites.Panel2.Controls.Add(Me.Panel1)
        Me.scSites.Size = New System.Drawing.Size(1034, 342)
        Me.scSites.SplitterDistance = 426
        Me.scSites.TabIndex = 3
        '
        '_tpaddfilter
        '
        Me._tpaddfilter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._tpaddfilter.Controls.Add(Me._tpTsDate)
        Me._tpaddfilter.Controls.Add(Me._tppgb)
        Me._tpaddfilter.Controls.Add(Me._tpstates)
        Me._tpaddfilter.Controls.Add(Me._tpPortalGroups)
        Me._tpaddfilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me._tpaddfilter.Location = New System.Drawing.Point(0, 0)
        Me._tpaddfilter.Name = "_tpaddfilter"
        Me._tpaddfilter.Size = New System.Drawing.Size(426, 342)
        Me._tpaddfilter.TabIndex = 0
        Me._tpaddfilter.TabLook = C1.Win.C1Command.ButtonLookFlags.Text
        Me._tpaddfilter.TabSizeMode = C1.Win.C1Command.TabSizeModeEnum.Fit
        Me._tpaddfilter.TabsSpacing = 5
        Me._tpaddfilter.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me._tpaddfilter.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
        Me._tpaddfilter.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        '_tpTsDate
        '
        Me._tpTsDate.Controls.Add(Me.ucbyTS)
        Me._tpTsDate.Location = New System.Drawing.Point(0, 24)
        Me._tpTsDate.Name = "_tpTsDate"
        Me._tpTsDate.Size = New System.Drawing.Size(426, 318)
        Me._tpTsDate.TabIndex = 1
        Me._tpTsDate.Text = "Group Filter"
        '
        'ucbyTS
        '
        Me.ucbyTS.Controls.Add(Me.Label2)
        Me.ucbyTS.Controls.Add(Me._chkSelectUnSubmitted)
        Me.ucbyTS.Controls.Add(Me._chkSelectSubmitted)
        Me.ucbyTS.Controls.Add(Me._chkSelectProcessed)
        Me.ucbyTS.Controls.Add(Me.dtTsEndDate)
        Me.ucbyTS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucbyTS.HideContainer = False
        Me.ucbyTS.Location = New System.Drawing.Point(0, 0)
        Me.ucbyTS.Margin = New System.Windows.Forms.Padding(4)
        Me.ucbyTS.Name = "ucbyTS"
        Me.ucbyTS.Size = New System.Drawing.Size(426, 318)
        Me.ucbyTS.TabIndex = 2
        Me.ucbyTS.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(227, 34)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Select states in which you want to add/remove +"
        '
        '_chkSelectUnSubmitted
        '
        Me._chkSelectUnSubmitted.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me._chkSelectUnSubmitted.ForeColor = System.Drawing.Color.Black
        Me._chkSelectUnSubmitted.Location = New System.Drawing.Point(15, 235)
        Me._chkSelectUnSubmitted.Name = "_chkSelectUnSubmitted"
        Me._chkSelectUnSubmitted.Padding = New System.Windows.Forms.Padding(5)
        Me._chkSelectUnSubmitted.Size = New System.Drawing.Size(252, 43)
        Me._chkSelectUnSubmitted.TabIndex = 10
        Me._chkSelectUnSubmitted.Text = "Not Submitted"
        Me._chkSelectUnSubmitted.UseVisualStyleBackColor = False
        '
        '_chkSelectSubmitted
        '
        Me._chkSelectSubmitted.BackColor = System.Drawing.Color.SpringGreen
        Me._chkSelectSubmitted.ForeColor = System.Drawing.Color.Black
        Me._chkSelectSubmitted.Location = New System.Drawing.Point(15, 178)
        Me._chkSelectSubmitted.Name = "_chkSelectSubmitted"
        Me._chkSelectSubmitted.Padding = New System.Windows.Forms.Padding(5)
        Me._chkSelectSubmitted.Size = New System.Drawing.Size(252, 43)
        Me._chkSelectSubmitted.TabIndex = 9
        Me._chkSelectSubmitted.Text = "Already Submitted"
        Me._chkSelectSubmitted.UseVisualStyleBackColor = False
        '
        '_chkSelectProcessed
        '
        Me._chkSelectProcessed.BackColor = System.Drawing.Color.LightSteelBlue
        Me._chkSelectProcessed.ForeColor = System.Drawing.Color.Black
        Me._chkSelectProcessed.Location = New System.Drawing.Point(15, 121)
        Me._chkSelectProcessed.Name = "_chkSelectProcessed"
        Me._chkSelectProcessed.Padding = New System.Windows.Forms.Padding(5)
        Me._chkSelectProcessed.Size = New System.Drawing.Size(252, 43)
        Me._chkSelectProcessed.TabIndex = 8
        Me._chkSelectProcessed.Text = "Select Processed Status (Spreadsheet)"
        Me._chkSelectProcessed.UseVisualStyleBackColor = False
        '
        'dtTsEndDate
        '
        Me.dtTsEndDate.Location = New System.Drawing.Point(13, 73)
        Me.dtTsEndDate.Name = "dtTsEndDate"
        Me.dtTsEndDate.Size = New System.Drawing.Size(254, 20)
        Me.dtTsEndDate.TabIndex = 7
        '
        '_tppgb
        '
        Me._tppgb.Controls.Add(Me.ucGBBatches)
        Me._tppgb.Location = New System.Drawing.Point(0, 24)
        Me._tppgb.Name = "_tppgb"
        Me._tppgb.Size = New System.Drawing.Size(426, 318)
        Me._tppgb.TabIndex = 2
        Me._tppgb.Text = "Report Groups"
        '
        'ucGBBatches
        '
        Me.ucGBBatches.Controls.Add(Me.chkToggleAllBatches)
        Me.ucGBBatches.Controls.Add(Me._lvwbatches)
        Me.ucGBBatches.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucGBBatches.HideContainer = False
        Me.ucGBBatches.Location = New System.Drawing.Point(0, 0)
        Me.ucGBBatches.Margin = New System.Windows.Forms.Padding(4)
        Me.ucGBBatches.Name = "ucGBBatches"
        Me.ucGBBatches.Size = New System.Drawing.Size(426, 318)
        Me.ucGBBatches.TabIndex = 1
        Me.ucGBBatches.Text = ""
        '
        'chkToggleAllBatches
        '
        Me.chkToggleAllBatches.AutoSize = True
        Me.chkToggleAllBatches.Checked = True
        Me.chkToggleAllBatches.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggleAllBatches.Location = New System.Drawing.Point(13, 23)
        Me.chkToggleAllBatches.Name = "chkToggleAllBatches"
        Me.chkToggleAllBatches.Size = New System.Drawing.Size(116, 17)
        Me.chkToggleAllBatches.TabIndex = 44
        Me.chkToggleAllBatches.Text = "All States/Batches"
        Me.chkToggleAllBatches.UseVisualStyleBackColor = True
        '
        '_lvwbatches
        '
        Me._lvwbatches.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lvwbatches.CheckBoxes = True
        Me._lvwbatches.ForeColor = System.Drawing.Color.Black
        Me._lvwbatches.FullRowSelect = True
        Me._lvwbatches.HideSelection = False
        Me._lvwbatches.Location = New System.Drawing.Point(10, 46)
        Me._lvwbatches.MultiSelect = False
        Me._lvwbatches.Name = "_lvwbatches"
        Me._lvwbatches.Size = New System.Drawing.Size(405, 265)
        Me._lvwbatches.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me._lvwbatches.TabIndex = 43
        Me._lvwbatches.UseCompatibleStateImageBehavior = False
        Me._lvwbatches.View = System.Windows.Forms.View.List
        '
        '_tpstates
        '
        Me._tpstates.Controls.Add(Me.ucstates)
        Me._tpstates.Location = New System.Drawing.Point(0, 24)
        Me._tpstates.Name = "_tpstates"
        Me._tpstates.Size = New System.Drawing.Size(426, 318)
        Me._tpstates.TabIndex = 0
        Me._tpstates.Text = "Select States"
        '
        'ucstates
        '
        Me.ucstates.Controls.Add(Me.chkstatestoggle)
        Me.ucstates.Controls.Add(Me._lvwstates)
        Me.ucstates.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucstates.HideContainer = False
        Me.ucstates.Location = New System.Drawing.Point(0, 0)
        Me.ucstates.Margin = New System.Windows.Forms.Padding(4)
        Me.ucstates.Name = "ucstates"
        Me.ucstates.Size = New System.Drawing.Size(426, 318)
        Me.ucstates.TabIndex = 2
        Me.ucstates.Text = ""
        '
        'chkstatestoggle
        '
        Me.chkstatestoggle.AutoSize = True
        Me.chkstatestoggle.Checked = True
        Me.chkstatestoggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkstatestoggle.Location = New System.Drawing.Point(13, 23)
        Me.chkstatestoggle.Name = "chkstatestoggle"
        Me.chkstatestoggle.Size = New System.Drawing.Size(116, 17)
        Me.chkstatestoggle.TabIndex = 44
        Me.chkstatestoggle.Text = "All States/Batches"
        Me.chkstatestoggle.UseVisualStyleBackColor = True
        '
        '_lvwstates
        '
        Me._lvwstates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lvwstates.CheckBoxes = True
        Me._lvwstates.ForeColor = System.Drawing.Color.Black
        Me._lvwstates.FullRowSelect = True
        Me._lvwstates.HideSelection = False
        Me._lvwstates.Location = New System.Drawing.Point(10, 46)
        Me._lvwstates.MultiSelect = False
        Me._lvwstates.Name = "_lvwstates"
        Me._lvwstates.Size = New System.Drawing.Size(405, 265)
        Me._lvwstates.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me._lvwstates.TabIndex = 43
        Me._lvwstates.UseCompatibleStateImageBehavior = False
        Me._lvwstates.View = System.Windows.Forms.View.List
        '
        '_tpPortalGroups
        '
        Me._tpPortalGroups.Controls.Add(Me.ucSportalGroups)
        Me._tpPortalGroups.Location = New System.Drawing.Point(0, 24)
        Me._tpPortalGroups.Name = "_tpPortalGroups"
        Me._tpPortalGroups.Size = New System.Drawing.Size(426, 318)
        Me._tpPortalGroups.TabIndex = 3
        Me._tpPortalGroups.Text = ""
        '
        'ucSportalGroups
        '
        Me.ucSportalGroups.Controls.Add(Me.btnDelGroups)
        Me.ucSportalGroups.Controls.Add(Me.chkToggleReportGroups)
        Me.ucSportalGroups.Controls.Add(Me._lvReportGroups)
        Me.ucSportalGroups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucSportalGroups.HideContainer = False
        Me.ucSportalGroups.Location = New System.Drawing.Point(0, 0)
        Me.ucSportalGroups.Margin = New System.Windows.Forms.Padding(4)
        Me.ucSportalGroups.Name = "ucSportalGroups"
        Me.ucSportalGroups.Size = New System.Drawing.Size(426, 318)
        Me.ucSportalGroups.TabIndex = 2
        Me.ucSportalGroups.Text = ""
        '
        'btnDelGroups
        '
        Me.btnDelGroups.Location = New System.Drawing.Point(183, 21)
        Me.btnDelGroups.Name = "btnDelGroups"
        Me.btnDelGroups.Size = New System.Drawing.Size(138, 23)
        Me.btnDelGroups.TabIndex = 45
        Me.btnDelGroups.Text = "Delete Report Group"
        Me.btnDelGroups.UseVisualStyleBackColor = True
        '
        'chkToggleReportGroups
        '
        Me.chkToggleReportGroups.AutoSize = True
        Me.chkToggleReportGroups.Location = New System.Drawing.Point(13, 23)
        Me.chkToggleReportGroups.Name = "chkToggleReportGroups"
        Me.chkToggleReportGroups.Size = New System.Drawing.Size(116, 17)
        Me.chkToggleReportGroups.TabIndex = 44
        Me.chkToggleReportGroups.Text = "All States/Batches"
        Me.chkToggleReportGroups.UseVisualStyleBackColor = True
        '
        '_lvReportGroups
        '
        Me._lvReportGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lvReportGroups.CheckBoxes = True
        Me._lvReportGroups.ForeColor = System.Drawing.Color.Black
        Me._lvReportGroups.FullRowSelect = True
        Me._lvReportGroups.HideSelection = False
        Me._lvReportGroups.Location = New System.Drawing.Point(13, 50)
        Me._lvReportGroups.MultiSelect = False
        Me._lvReportGroups.Name = "_lvReportGroups"
        Me._lvReportGroups.Size = New System.Drawing.Size(405, 265)
        Me._lvReportGroups.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me._lvReportGroups.TabIndex = 43
        Me._lvReportGroups.UseCompatibleStateImageBehavior = False
        Me._lvReportGroups.View = System.Windows.Forms.View.List
        '
        'grdSiteList
        '
        Me.grdSiteList.AllowFiltering = True
        Me.grdSiteList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
        Me.grdSiteList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdSiteList.ColumnInfo = "0,0,0,0,0,95,Columns:"
        Me.grdSiteList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdSiteList.Location = New System.Drawing.Point(0, 61)
        Me.grdSiteList.Name = "grdSiteList"
        Me.grdSiteList.Rows.DefaultSize = 19
        Me.grdSiteList.Size = New System.Drawing.Size(604, 256)
        Me.grdSiteList.TabIndex = 0
        Me.grdSiteList.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlTick
        '
        Me.pnlTick.Controls.Add(Me.chkReportAsSubsites)
        Me.pnlTick.Controls.Add(Me.btnSaveRepGroup)
        Me.pnlTick.Controls.Add(Me.chkToggle)
        Me.pnlTick.Controls.Add(Me.pnlwait)
        Me.pnlTick.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTick.Location = New System.Drawing.Point(0, 0)
        Me.pnlTick.Name = "pnlTick"
        Me.pnlTick.Size = New System.Drawing.Size(604, 61)
        Me.pnlTick.TabIndex = 4
        '
        'chkReportAsSubsites
        '
        Me.chkReportAsSubsites.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkReportAsSubsites.AutoSize = True
        Me.chkReportAsSubsites.Location = New System.Drawing.Point(13, 38)
        Me.chkReportAsSubsites.Name = "chkReportAsSubsites"
        Me.chkReportAsSubsites.Size = New System.Drawing.Size(115, 17)
        Me.chkReportAsSubsites.TabIndex = 4
        Me.chkReportAsSubsites.Text = "Report as Subsites"
        Me.chkReportAsSubsites.UseVisualStyleBackColor = True
        '
        'btnSaveRepGroup
        '
        Me.btnSaveRepGroup.Location = New System.Drawing.Point(125, 10)
        Me.btnSaveRepGroup.Name = "btnSaveRepGroup"
        Me.btnSaveRepGroup.Size = New System.Drawing.Size(162, 23)
        Me.btnSaveRepGroup.TabIndex = 3
        Me.btnSaveRepGroup.Text = "Create && Save Report Group"
        Me.btnSaveRepGroup.UseVisualStyleBackColor = True
        '
        'chkToggle
        '
        Me.chkToggle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkToggle.AutoSize = True
        Me.chkToggle.Checked = True
        Me.chkToggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggle.Location = New System.Drawing.Point(13, 14)
        Me.chkToggle.Name = "chkToggle"
        Me.chkToggle.Size = New System.Drawing.Size(106, 17)
        Me.chkToggle.TabIndex = 1
        Me.chkToggle.Text = "Toggle"
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'pnlwait
        '
        Me.pnlwait.Controls.Add(Me.lblLoading)
        Me.pnlwait.Controls.Add(Me.pbWait)
        Me.pnlwait.Location = New System.Drawing.Point(293, 10)
        Me.pnlwait.Name = "pnlwait"
        Me.pnlwait.Size = New System.Drawing.Size(233, 25)
        Me.pnlwait.TabIndex = 2
        '
        'lblLoading
        '
        Me.lblLoading.AutoSize = True
        Me.lblLoading.Location = New System.Drawing.Point(109, 4)
        Me.lblLoading.Name = "lblLoading"
        Me.lblLoading.Size = New System.Drawing.Size(119, 13)
        Me.lblLoading.TabIndex = 1
        Me.lblLoading.Text = "Loading... Please wait"
        '
        'pbWait
        '
        Me.pbWait.Location = New System.Drawing.Point(3, 4)
        Me.pbWait.Name = "pbWait"
        Me.pbWait.Size = New System.Drawing.Size(100, 14)
        Me.pbWait.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblcnt)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 317)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(604, 25)
        Me.Panel1.TabIndex = 1
        '
        'lblcnt
        '
        Me.lblcnt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblcnt.Location = New System.Drawing.Point(0, 0)
        Me.lblcnt.Name = "lblcnt"
        Me.lblcnt.Size = New System.Drawing.Size(604, 25)
        Me.lblcnt.TabIndex = 0
        Me.lblcnt.Text = ""
        Me.lblcnt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlFilter
        '
        Me.pnlFilter.Controls.Add(Me.chkAdvFilter)
        Me.pnlFilter.Controls.Add(Me.Label1)
        Me.pnlFilter.Controls.Add(Me.btnClear)
        Me.pnlFilter.Controls.Add(Me.txtfilter)
        Me.pnlFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilter.Location = New System.Drawing.Point(5, 5)
        Me.pnlFilter.Name = "pnlFilter"
        Me.pnlFilter.Size = New System.Drawing.Size(1034, 27)
        Me.pnlFilter.TabIndex = 5
        '
        'chkAdvFilter
        '
        Me.chkAdvFilter.AutoSize = True
        Me.chkAdvFilter.Location = New System.Drawing.Point(340, 4)
        Me.chkAdvFilter.Name = "chkAdvFilter"
        Me.chkAdvFilter.Size = New System.Drawing.Size(135, 17)
        Me.chkAdvFilter.TabIndex = 5
        Me.chkAdvFilter.Text = "Advanced filter options"
        Me.chkAdvFilter.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Print Options"
        '
        'btnClear
        '
        Me.btnClear.FlatAppearance.BorderSize = 0
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Location = New System.Drawing.Point(310, 1)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(23, 23)
        Me.btnClear.TabIndex = 4
        Me.btnClear.UseVisualStyleBackColor = True
        Me.btnClear.Visible = False
        '
        'txtfilter
        '
        Me.txtfilter.Location = New System.Drawing.Point(133, 2)
        Me.txtfilter.Name = "txtfilter"
        Me.txtfilter.Size = New System.Drawing.Size(169, 20)
        Me.txtfilter.TabIndex = 3
        '
        'tmrSearch
        '
        Me.tmrSearch.Interval = 500
        '
        'frmRGSiteListSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1044, 379)
        Me.Controls.Add(Me.pnlSites)
        Me.Name = "frmRGSiteListSelection"
        Me.Text = ""
        Me.pnlSites.ResumeLayout(False)
        Me.pnlGrid.ResumeLayout(False)
        Me.scSites.Panel1.ResumeLayout(False)
        Me.scSites.Panel2.ResumeLayout(False)
        CType(Me.scSites, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scSites.ResumeLayout(False)
        CType(Me._tpaddfilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me._tpaddfilter.ResumeLayout(False)
        Me._tpTsDate.ResumeLayout(False)
        Me.ucbyTS.ResumeLayout(False)
        Me.ucbyTS.PerformLayout()
        Me._tppgb.ResumeLayout(False)
        Me.ucGBBatches.ResumeLayout(False)
        Me.ucGBBatches.PerformLayout()
        Me._tpstates.ResumeLayout(False)
        Me.ucstates.ResumeLayout(False)
        Me.ucstates.PerformLayout()
        Me._tpPortalGroups.ResumeLayout(False)
        Me.ucSportalGroups.ResumeLayout(False)
        Me.ucSportalGroups.PerformLayout()
        CType(Me.grdSiteList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTick.ResumeLayout(False)
        Me.pnlTick.PerformLayout()
        Me.pnlwait.ResumeLayout(False)
        Me.pnlwait.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.pnlFilter.ResumeLayout(False)
        Me.pnlFilter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private _components As System.ComponentModel.IContainer
    Friend WithEvents pnlSites As System.Windows.Forms.Panel
    Friend WithEvents pnlGrid As System.Windows.Forms.Panel
    Friend WithEvents scSites As System.Windows.Forms.SplitContainer
    Friend WithEvents _tpaddfilter As C1.Win.C1Command.C1DockingTab
    Friend WithEvents _tpTsDate As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents ucbyTS As uctGroupCheck
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _chkSelectUnSubmitted As System.Windows.Forms.CheckBox
    Friend WithEvents _chkSelectSubmitted As System.Windows.Forms.CheckBox
    Friend WithEvents _chkSelectProcessed As System.Windows.Forms.CheckBox
    Friend WithEvents dtTsEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents _tppgb As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents ucGBBatches As uctGroupCheck
    Friend WithEvents chkToggleAllBatches As System.Windows.Forms.CheckBox
    Friend WithEvents _lvwbatches As System.Windows.Forms.ListView
    Friend WithEvents _tpstates As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents ucstates As uctGroupCheck
    Friend WithEvents chkstatestoggle As System.Windows.Forms.CheckBox
    Friend WithEvents _lvwstates As System.Windows.Forms.ListView
    Friend WithEvents _tpPortalGroups As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents ucSportalGroups As uctGroupCheck
    Friend WithEvents btnDelGroups As System.Windows.Forms.Button
    Friend WithEvents chkToggleReportGroups As System.Windows.Forms.CheckBox
    Friend WithEvents _lvReportGroups As System.Windows.Forms.ListView
    Friend WithEvents grdSiteList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents pnlTick As System.Windows.Forms.Panel
    Friend WithEvents chkReportAsSubsites As System.Windows.Forms.CheckBox
    Friend WithEvents btnSaveRepGroup As System.Windows.Forms.Button
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
    Friend WithEvents pnlwait As System.Windows.Forms.Panel
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents pbWait As System.Windows.Forms.ProgressBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblcnt As System.Windows.Forms.Label
    Friend WithEvents pnlFilter As System.Windows.Forms.Panel
    Friend WithEvents chkAdvFilter As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents txtfilter As System.Windows.Forms.TextBox
    Friend WithEvents tmrLoad As System.Windows.Forms.Timer
    Friend WithEvents tmrSearch As System.Windows.Forms.Timer

End Class
End Namespace
