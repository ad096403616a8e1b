Namespace WelroDex
Partial Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCombinedLeaveUnavailability))
        Me.pnlFilters = New System.Windows.Forms.Panel()
        Me.chkShowRequestsGrid = New System.Windows.Forms.CheckBox()
        Me.pnlDepts = New System.Windows.Forms.Panel()
        Me.cmbDeptFilter = New ucChkcombo()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblUnavailabilityCount = New System.Windows.Forms.Label()
        Me.lblLeaveCount = New System.Windows.Forms.Label()
        Me.btnBlockSportalDates = New System.Windows.Forms.Button()
        Me.pnlStaff = New System.Windows.Forms.Panel()
        Me.chkExcludeLeaveBooking = New System.Windows.Forms.CheckBox()
        Me.cmbstaff = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkExcludeUnAvailability = New System.Windows.Forms.CheckBox()
        Me.pnlbuttons = New System.Windows.Forms.Panel()
        Me.btnPrintCal = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.butClearLeaves = New System.Windows.Forms.Button()
        Me.pnlRequests = New System.Windows.Forms.Panel()
        Me.tcRequests = New System.Windows.Forms.TabControl()
        Me.tpPending = New System.Windows.Forms.TabPage()
        Me.grdRequests = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlchkNewRequest = New System.Windows.Forms.Panel()
        Me.ChkSelectAllRequests = New System.Windows.Forms.CheckBox()
        Me.tpConfirmedOrDeclined = New System.Windows.Forms.TabPage()
        Me.grdConfirmedDeclinedRequests = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlcompreqcheckboxes = New System.Windows.Forms.Panel()
        Me.chkSelectAllRequestsOld = New System.Windows.Forms.CheckBox()
        Me.pnlRequestActions = New System.Windows.Forms.Panel()
        Me.btnSetToPending = New System.Windows.Forms.Button()
        Me.butDecline = New System.Windows.Forms.Button()
        Me.butApprove = New System.Windows.Forms.Button()
        Me.pnlRequestTopbuttons = New System.Windows.Forms.Panel()
        Me.llReqMore = New System.Windows.Forms.LinkLabel()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnShowCollisions = New System.Windows.Forms.Button()
        Me.butRefreshRequests = New System.Windows.Forms.Button()
        Me.tcLeave = New System.Windows.Forms.TabControl()
        Me.tpLeaveCalendar = New System.Windows.Forms.TabPage()
        Me._calMain = New uctCalendar()
        Me.tpStaffBooked = New System.Windows.Forms.TabPage()
        Me.grdStaffOnLeave = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnldates = New System.Windows.Forms.Panel()
        Me.chkExpAllStaff = New System.Windows.Forms.CheckBox()
        Me.chkShowByDay = New System.Windows.Forms.CheckBox()
        Me.btnPrintStaffOnLeave = New System.Windows.Forms.Button()
        Me.btnrefreshLeave = New System.Windows.Forms.Button()
        Me.dtLeaveFrom = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tpUnavailability = New System.Windows.Forms.TabPage()
        Me.grdAvailability = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlAvailOptions = New System.Windows.Forms.Panel()
        Me.chkShowDetail = New System.Windows.Forms.CheckBox()
        Me.chkShowAll = New System.Windows.Forms.CheckBox()
        Me.chkReverse = New System.Windows.Forms.CheckBox()
        Me.pnlUnavailButtons = New System.Windows.Forms.Panel()
        Me.btnPrintUnavailability = New System.Windows.Forms.Button()
        Me.btnAvailEdit = New System.Windows.Forms.Button()
        Me.btnAvailDelete = New System.Windows.Forms.Button()
        Me.btnAvailCreate = New System.Windows.Forms.Button()
        Me.pnlCalTop = New System.Windows.Forms.Panel()
        Me.llCalMore = New System.Windows.Forms.LinkLabel()
        Me.btnGoToToday = New System.Windows.Forms.Button()
        Me.pnlCal = New System.Windows.Forms.Panel()
        Me.SuperTooltip = New C1.Win.C1SuperTooltip.C1SuperTooltip(Me._components)
        Me.pnlFilters.SuspendLayout()
        Me.pnlDepts.SuspendLayout()
        Me.pnlStaff.SuspendLayout()
        Me.pnlbuttons.SuspendLayout()
        Me.pnlRequests.SuspendLayout()
        Me.tcRequests.SuspendLayout()
        Me.tpPending.SuspendLayout()
        CType(Me.grdRequests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlchkNewRequest.SuspendLayout()
        Me.tpConfirmedOrDeclined.SuspendLayout()
        CType(Me.grdConfirmedDeclinedRequests, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlcompreqcheckboxes.SuspendLayout()
        Me.pnlRequestActions.SuspendLayout()
        Me.pnlRequestTopbuttons.SuspendLayout()
        Me.tcLeave.SuspendLayout()
        Me.tpLeaveCalendar.SuspendLayout()
        Me.tpStaffBooked.SuspendLayout()
        CType(Me.grdStaffOnLeave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnldates.SuspendLayout()
        Me.tpUnavailability.SuspendLayout()
        CType(Me.grdAvailability, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAvailOptions.SuspendLayout()
        Me.pnlUnavailButtons.SuspendLayout()
        Me.pnlCalTop.SuspendLayout()
        Me.pnlCal.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFilters
        '
        Me.pnlFilters.Controls.Add(Me.chkShowRequestsGrid)
        Me.pnlFilters.Controls.Add(Me.pnlDepts)
        Me.pnlFilters.Controls.Add(Me.lblUnavailabilityCount)
        Me.pnlFilters.Controls.Add(Me.lblLeaveCount)
        Me.pnlFilters.Controls.Add(Me.btnBlockSportalDates)
        Me.pnlFilters.Controls.Add(Me.pnlStaff)
        Me.pnlFilters.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFilters.Location = New System.Drawing.Point(0, 0)
        Me.pnlFilters.Name = "pnlFilters"
        Me.pnlFilters.Size = New System.Drawing.Size(1008, 81)
        Me.pnlFilters.TabIndex = 0
        '
        'chkShowRequestsGrid
        '
        Me.chkShowRequestsGrid.AutoSize = True
        Me.chkShowRequestsGrid.Location = New System.Drawing.Point(559, 53)
        Me.chkShowRequestsGrid.Name = "chkShowRequestsGrid"
        Me.chkShowRequestsGrid.Size = New System.Drawing.Size(123, 17)
        Me.chkShowRequestsGrid.TabIndex = 51
        Me.chkShowRequestsGrid.Text = "Show Requests"
        Me.chkShowRequestsGrid.UseVisualStyleBackColor = True
        '
        'pnlDepts
        '
        Me.pnlDepts.Controls.Add(Me.cmbDeptFilter)
        Me.pnlDepts.Controls.Add(Me.Label2)
        Me.pnlDepts.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlDepts.Location = New System.Drawing.Point(331, 0)
        Me.pnlDepts.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pnlDepts.Name = "pnlDepts"
        Me.pnlDepts.Size = New System.Drawing.Size(219, 81)
        Me.pnlDepts.TabIndex = 46
        '
        'cmbDeptFilter
        '
        Me.cmbDeptFilter._AllowResizing = True
        Me.cmbDeptFilter._CheckOnClick = True
        Me.cmbDeptFilter._CollapsedHeight = 22
        Me.cmbDeptFilter._DelaySelectedIndexChangeUntilCollapse = False
        Me.cmbDeptFilter._EmptylistText = ""
        Me.cmbDeptFilter._ForceBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cmbDeptFilter._InitialDropDownItemsCount = 10
        Me.cmbDeptFilter._MimicDropDownSingleSelect = False
        Me.cmbDeptFilter._SelectedIndex = -1
        Me.cmbDeptFilter._SelectedItem = Nothing
        Me.cmbDeptFilter._ShowSelectAll = True
        Me.cmbDeptFilter._SortedList = True
        Me.cmbDeptFilter.DataSource = Nothing
        Me.cmbDeptFilter.DisplayMember = ""
        Me.cmbDeptFilter.LoadingData = False
        Me.cmbDeptFilter.Location = New System.Drawing.Point(5, 25)
        Me.cmbDeptFilter.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbDeptFilter.Name = "cmbDeptFilter"
        Me.cmbDeptFilter.Size = New System.Drawing.Size(209, 25)
        Me.cmbDeptFilter.TabIndex = 0
        Me.cmbDeptFilter.ValueMember = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = ""
        '
        'lblUnavailabilityCount
        '
        Me.lblUnavailabilityCount.AutoSize = True
        Me.lblUnavailabilityCount.Location = New System.Drawing.Point(556, 33)
        Me.lblUnavailabilityCount.Name = "lblUnavailabilityCount"
        Me.lblUnavailabilityCount.Size = New System.Drawing.Size(156, 13)
        Me.lblUnavailabilityCount.TabIndex = 50
        Me.lblUnavailabilityCount.Text = "Staff Availability # is X to Y days"
        '
        'lblLeaveCount
        '
        Me.lblLeaveCount.AutoSize = True
        Me.lblLeaveCount.Location = New System.Drawing.Point(556, 8)
        Me.lblLeaveCount.Name = "lblLeaveCount"
        Me.lblLeaveCount.Size = New System.Drawing.Size(124, 13)
        Me.lblLeaveCount.TabIndex = 49
        Me.lblLeaveCount.Text = "Leave Request #:"
        '
        'btnBlockSportalDates
        '
        Me.btnBlockSportalDates.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBlockSportalDates.Location = New System.Drawing.Point(788, 49)
        Me.btnBlockSportalDates.Name = "btnBlockSportalDates"
        Me.btnBlockSportalDates.Size = New System.Drawing.Size(212, 23)
        Me.btnBlockSportalDates.TabIndex = 48
        Me.btnBlockSportalDates.Text = "BLOCK DATES"
        Me.btnBlockSportalDates.UseVisualStyleBackColor = True
        '
        'pnlStaff
        '
        Me.pnlStaff.Controls.Add(Me.chkExcludeLeaveBooking)
        Me.pnlStaff.Controls.Add(Me.cmbstaff)
        Me.pnlStaff.Controls.Add(Me.Label3)
        Me.pnlStaff.Controls.Add(Me.chkExcludeUnAvailability)
        Me.pnlStaff.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlStaff.Location = New System.Drawing.Point(0, 0)
        Me.pnlStaff.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pnlStaff.Name = "pnlStaff"
        Me.pnlStaff.Size = New System.Drawing.Size(331, 81)
        Me.pnlStaff.TabIndex = 47
        '
        'chkExcludeLeaveBooking
        '
        Me.chkExcludeLeaveBooking.AutoSize = True
        Me.chkExcludeLeaveBooking.Location = New System.Drawing.Point(143, 55)
        Me.chkExcludeLeaveBooking.Name = "chkExcludeLeaveBooking"
        Me.chkExcludeLeaveBooking.Size = New System.Drawing.Size(128, 17)
        Me.chkExcludeLeaveBooking.TabIndex = 8
        Me.chkExcludeLeaveBooking.Text = "Show Leave Booking"
        Me.chkExcludeLeaveBooking.UseVisualStyleBackColor = True
        '
        'cmbstaff
        '
        Me.cmbstaff.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbstaff.FormattingEnabled = True
        Me.cmbstaff.Location = New System.Drawing.Point(7, 25)
        Me.cmbstaff.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.cmbstaff.Name = "cmbstaff"
        Me.cmbstaff.Size = New System.Drawing.Size(315, 21)
        Me.cmbstaff.TabIndex = 37
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(81, 13)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = ""
        '
        'chkExcludeUnAvailability
        '
        Me.chkExcludeUnAvailability.AutoSize = True
        Me.chkExcludeUnAvailability.Location = New System.Drawing.Point(12, 55)
        Me.chkExcludeUnAvailability.Name = "chkExcludeUnAvailability"
        Me.chkExcludeUnAvailability.Size = New System.Drawing.Size(113, 17)
        Me.chkExcludeUnAvailability.TabIndex = 7
        Me.chkExcludeUnAvailability.Text = "Exclude Available"
        Me.chkExcludeUnAvailability.UseVisualStyleBackColor = True
        '
        'pnlbuttons
        '
        Me.pnlbuttons.Controls.Add(Me.btnPrintCal)
        Me.pnlbuttons.Controls.Add(Me.btnExport)
        Me.pnlbuttons.Controls.Add(Me.btnClose)
        Me.pnlbuttons.Controls.Add(Me.butClearLeaves)
        Me.pnlbuttons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlbuttons.Location = New System.Drawing.Point(0, 640)
        Me.pnlbuttons.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pnlbuttons.Name = "pnlbuttons"
        Me.pnlbuttons.Size = New System.Drawing.Size(1008, 47)
        Me.pnlbuttons.TabIndex = 1
        '
        'btnPrintCal
        '
        Me.btnPrintCal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrintCal.Location = New System.Drawing.Point(550, 12)
        Me.btnPrintCal.Name = "btnPrintCal"
        Me.btnPrintCal.Size = New System.Drawing.Size(110, 23)
        Me.btnPrintCal.TabIndex = 10
        Me.btnPrintCal.Text = "Print"
        Me.btnPrintCal.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(397, 12)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(139, 23)
        Me.btnExport.TabIndex = 12
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(925, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 11
        Me.btnClose.Text = " Close (Ctrl+Q)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'butClearLeaves
        '
        Me.butClearLeaves.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.butClearLeaves.Location = New System.Drawing.Point(9, 10)
        Me.butClearLeaves.Name = "butClearLeaves"
        Me.butClearLeaves.Size = New System.Drawing.Size(124, 20)
        Me.butClearLeaves.TabIndex = 5
        Me.butClearLeaves.Text = "Clear Leaves"
        Me.butClearLeaves.UseVisualStyleBackColor = True
        '
        'pnlRequests
        '
        Me.pnlRequests.Controls.Add(Me.tcRequests)
        Me.pnlRequests.Controls.Add(Me.pnlRequestActions)
        Me.pnlRequests.Controls.Add(Me.pnlRequestTopbuttons)
        Me.pnlRequests.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlRequests.Location = New System.Drawing.Point(0, 81)
        Me.pnlRequests.Name = "pnlRequests"
        Me.pnlRequests.Size = New System.Drawing.Size(397, 559)
        Me.pnlRequests.TabIndex = 2
        '
        'tcRequests
        '
        Me.tcRequests.Controls.Add(Me.tpPending)
        Me.tcRequests.Controls.Add(Me.tpConfirmedOrDeclined)
        Me.tcRequests.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcRequests.Location = New System.Drawing.Point(0, 40)
        Me.tcRequests.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tcRequests.Name = "tcRequests"
        Me.tcRequests.SelectedIndex = 0
        Me.tcRequests.Size = New System.Drawing.Size(397, 487)
        Me.tcRequests.TabIndex = 18
        '
        'tpPending
        '
        Me.tpPending.Controls.Add(Me.grdRequests)
        Me.tpPending.Controls.Add(Me.pnlchkNewRequest)
        Me.tpPending.Location = New System.Drawing.Point(4, 22)
        Me.tpPending.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tpPending.Name = "tpPending"
        Me.tpPending.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tpPending.Size = New System.Drawing.Size(389, 461)
        Me.tpPending.TabIndex = 0
        Me.tpPending.Text = "Pending"
        Me.tpPending.UseVisualStyleBackColor = True
        '
        'grdRequests
        '
        Me.grdRequests.AllowEditing = False
        Me.grdRequests.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdRequests.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdRequests.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdRequests.Location = New System.Drawing.Point(2, 31)
        Me.grdRequests.Name = "grdRequests"
        Me.grdRequests.Rows.DefaultSize = 19
        Me.grdRequests.Size = New System.Drawing.Size(385, 428)
        Me.grdRequests.StyleInfo = resources.GetString("grdRequests.StyleInfo")
        Me.grdRequests.TabIndex = 13
        Me.grdRequests.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlchkNewRequest
        '
        Me.pnlchkNewRequest.Controls.Add(Me.ChkSelectAllRequests)
        Me.pnlchkNewRequest.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlchkNewRequest.Location = New System.Drawing.Point(2, 2)
        Me.pnlchkNewRequest.Name = "pnlchkNewRequest"
        Me.pnlchkNewRequest.Size = New System.Drawing.Size(385, 29)
        Me.pnlchkNewRequest.TabIndex = 14
        '
        'ChkSelectAllRequests
        '
        Me.ChkSelectAllRequests.AutoSize = True
        Me.ChkSelectAllRequests.Location = New System.Drawing.Point(10, 6)
        Me.ChkSelectAllRequests.Name = "ChkSelectAllRequests"
        Me.ChkSelectAllRequests.Size = New System.Drawing.Size(106, 17)
        Me.ChkSelectAllRequests.TabIndex = 14
        Me.ChkSelectAllRequests.Text = "Select All"
        Me.ChkSelectAllRequests.UseVisualStyleBackColor = True
        '
        'tpConfirmedOrDeclined
        '
        Me.tpConfirmedOrDeclined.Controls.Add(Me.grdConfirmedDeclinedRequests)
        Me.tpConfirmedOrDeclined.Controls.Add(Me.pnlcompreqcheckboxes)
        Me.tpConfirmedOrDeclined.Location = New System.Drawing.Point(4, 22)
        Me.tpConfirmedOrDeclined.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tpConfirmedOrDeclined.Name = "tpConfirmedOrDeclined"
        Me.tpConfirmedOrDeclined.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tpConfirmedOrDeclined.Size = New System.Drawing.Size(389, 464)
        Me.tpConfirmedOrDeclined.TabIndex = 1
        Me.tpConfirmedOrDeclined.Text = "Confirmed / Declined"
        Me.tpConfirmedOrDeclined.UseVisualStyleBackColor = True
        '
        'grdConfirmedDeclinedRequests
        '
        Me.grdConfirmedDeclinedRequests.AllowEditing = False
        Me.grdConfirmedDeclinedRequests.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdConfirmedDeclinedRequests.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdConfirmedDeclinedRequests.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdConfirmedDeclinedRequests.Location = New System.Drawing.Point(2, 31)
        Me.grdConfirmedDeclinedRequests.Name = "grdConfirmedDeclinedRequests"
        Me.grdConfirmedDeclinedRequests.Rows.DefaultSize = 19
        Me.grdConfirmedDeclinedRequests.Size = New System.Drawing.Size(385, 431)
        Me.grdConfirmedDeclinedRequests.StyleInfo = resources.GetString("grdConfirmedDeclinedRequests.StyleInfo")
        Me.grdConfirmedDeclinedRequests.TabIndex = 16
        Me.grdConfirmedDeclinedRequests.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlcompreqcheckboxes
        '
        Me.pnlcompreqcheckboxes.Controls.Add(Me.chkSelectAllRequestsOld)
        Me.pnlcompreqcheckboxes.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlcompreqcheckboxes.Location = New System.Drawing.Point(2, 2)
        Me.pnlcompreqcheckboxes.Name = "pnlcompreqcheckboxes"
        Me.pnlcompreqcheckboxes.Size = New System.Drawing.Size(385, 29)
        Me.pnlcompreqcheckboxes.TabIndex = 17
        '
        'chkSelectAllRequestsOld
        '
        Me.chkSelectAllRequestsOld.AutoSize = True
        Me.chkSelectAllRequestsOld.Location = New System.Drawing.Point(10, 6)
        Me.chkSelectAllRequestsOld.Name = "chkSelectAllRequestsOld"
        Me.chkSelectAllRequestsOld.Size = New System.Drawing.Size(106, 17)
        Me.chkSelectAllRequestsOld.TabIndex = 14
        Me.chkSelectAllRequestsOld.Text = "Select All"
        Me.chkSelectAllRequestsOld.UseVisualStyleBackColor = True
        '
        'pnlRequestActions
        '
        Me.pnlRequestActions.Controls.Add(Me.btnSetToPending)
        Me.pnlRequestActions.Controls.Add(Me.butDecline)
        Me.pnlRequestActions.Controls.Add(Me.butApprove)
        Me.pnlRequestActions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlRequestActions.Location = New System.Drawing.Point(0, 527)
        Me.pnlRequestActions.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pnlRequestActions.Name = "pnlRequestActions"
        Me.pnlRequestActions.Size = New System.Drawing.Size(397, 32)
        Me.pnlRequestActions.TabIndex = 17
        '
        'btnSetToPending
        '
        Me.btnSetToPending.Location = New System.Drawing.Point(227, 3)
        Me.btnSetToPending.Name = "btnSetToPending"
        Me.btnSetToPending.Size = New System.Drawing.Size(104, 23)
        Me.btnSetToPending.TabIndex = 5
        Me.btnSetToPending.Text = "Set to Pending"
        Me.btnSetToPending.UseVisualStyleBackColor = True
        Me.btnSetToPending.Visible = False
        '
        'butDecline
        '
        Me.butDecline.Location = New System.Drawing.Point(116, 3)
        Me.butDecline.Name = "butDecline"
        Me.butDecline.Size = New System.Drawing.Size(104, 23)
        Me.butDecline.TabIndex = 4
        Me.butDecline.Text = "Decline"
        Me.butDecline.UseVisualStyleBackColor = True
        '
        'butApprove
        '
        Me.butApprove.Location = New System.Drawing.Point(3, 3)
        Me.butApprove.Name = "butApprove"
        Me.butApprove.Size = New System.Drawing.Size(107, 23)
        Me.butApprove.TabIndex = 3
        Me.butApprove.Text = "Approve"
        Me.butApprove.UseVisualStyleBackColor = True
        '
        'pnlRequestTopbuttons
        '
        Me.pnlRequestTopbuttons.Controls.Add(Me.llReqMore)
        Me.pnlRequestTopbuttons.Controls.Add(Me.btnPrint)
        Me.pnlRequestTopbuttons.Controls.Add(Me.btnShowCollisions)
        Me.pnlRequestTopbuttons.Controls.Add(Me.butRefreshRequests)
        Me.pnlRequestTopbuttons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRequestTopbuttons.Location = New System.Drawing.Point(0, 0)
        Me.pnlRequestTopbuttons.Name = "pnlRequestTopbuttons"
        Me.pnlRequestTopbuttons.Size = New System.Drawing.Size(397, 40)
        Me.pnlRequestTopbuttons.TabIndex = 16
        '
        'llReqMore
        '
        Me.llReqMore.AutoSize = True
        Me.llReqMore.Location = New System.Drawing.Point(333, 13)
        Me.llReqMore.Name = "llReqMore"
        Me.llReqMore.Size = New System.Drawing.Size(43, 13)
        Me.llReqMore.TabIndex = 11
        Me.llReqMore.TabStop = True
        Me.llReqMore.Text = "More"
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(173, 8)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(72, 23)
        Me.btnPrint.TabIndex = 6
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnShowCollisions
        '
        Me.btnShowCollisions.Location = New System.Drawing.Point(77, 8)
        Me.btnShowCollisions.Name = "btnShowCollisions"
        Me.btnShowCollisions.Size = New System.Drawing.Size(90, 23)
        Me.btnShowCollisions.TabIndex = 9
        Me.btnShowCollisions.Text = "Collisions"
        Me.btnShowCollisions.UseVisualStyleBackColor = True
        '
        'butRefreshRequests
        '
        Me.butRefreshRequests.Location = New System.Drawing.Point(9, 8)
        Me.butRefreshRequests.Name = "butRefreshRequests"
        Me.butRefreshRequests.Size = New System.Drawing.Size(62, 23)
        Me.butRefreshRequests.TabIndex = 3
        Me.butRefreshRequests.Text = "Refresh"
        Me.butRefreshRequests.UseVisualStyleBackColor = True
        '
        'tcLeave
        '
        Me.tcLeave.Controls.Add(Me.tpLeaveCalendar)
        Me.tcLeave.Controls.Add(Me.tpStaffBooked)
        Me.tcLeave.Controls.Add(Me.tpUnavailability)
        Me.tcLeave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcLeave.Location = New System.Drawing.Point(0, 40)
        Me.tcLeave.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tcLeave.Name = "tcLeave"
        Me.tcLeave.SelectedIndex = 0
        Me.tcLeave.Size = New System.Drawing.Size(611, 519)
        Me.tcLeave.TabIndex = 16
        '
        'tpLeaveCalendar
        '
        Me.tpLeaveCalendar.Controls.Add(Me._calMain)
        Me.tpLeaveCalendar.Location = New System.Drawing.Point(4, 22)
        Me.tpLeaveCalendar.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tpLeaveCalendar.Name = "tpLeaveCalendar"
        Me.tpLeaveCalendar.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tpLeaveCalendar.Size = New System.Drawing.Size(603, 493)
        Me.tpLeaveCalendar.TabIndex = 0
        Me.tpLeaveCalendar.Text = "Leave Calendar(F2)"
        Me.tpLeaveCalendar.UseVisualStyleBackColor = True
        '
        '_calMain
        '
        Me._calMain._DaysAcross = 14
        Me._calMain._DaysDown = 10
        Me._calMain._StartDate = New Date(2013, 1, 18, 0, 0, 0, 0)
        Me._calMain.DateFormat = ""
        Me._calMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me._calMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me._calMain.Location = New System.Drawing.Point(2, 2)
        Me._calMain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me._calMain.Name = "_calMain"
        Me._calMain.Size = New System.Drawing.Size(599, 489)
        Me._calMain.TabIndex = 3
        Me._calMain.UseNewLook = False
        '
        'tpStaffBooked
        '
        Me.tpStaffBooked.Controls.Add(Me.grdStaffOnLeave)
        Me.tpStaffBooked.Controls.Add(Me.pnldates)
        Me.tpStaffBooked.Location = New System.Drawing.Point(4, 22)
        Me.tpStaffBooked.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tpStaffBooked.Name = "tpStaffBooked"
        Me.tpStaffBooked.Padding = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.tpStaffBooked.Size = New System.Drawing.Size(603, 496)
        Me.tpStaffBooked.TabIndex = 1
        Me.tpStaffBooked.Text = "Staff Availability"
        Me.tpStaffBooked.UseVisualStyleBackColor = True
        '
        'grdStaffOnLeave
        '
        Me.grdStaffOnLeave.AllowEditing = False
        Me.grdStaffOnLeave.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdStaffOnLeave.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdStaffOnLeave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdStaffOnLeave.Location = New System.Drawing.Point(2, 79)
        Me.grdStaffOnLeave.Name = "grdStaffOnLeave"
        Me.grdStaffOnLeave.Rows.DefaultSize = 19
        Me.grdStaffOnLeave.Size = New System.Drawing.Size(599, 415)
        Me.grdStaffOnLeave.StyleInfo = resources.GetString("grdStaffOnLeave.StyleInfo")
        Me.grdStaffOnLeave.TabIndex = 2
        Me.grdStaffOnLeave.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnldates
        '
        Me.pnldates.Controls.Add(Me.chkExpAllStaff)
        Me.pnldates.Controls.Add(Me.chkShowByDay)
        Me.pnldates.Controls.Add(Me.btnPrintStaffOnLeave)
        Me.pnldates.Controls.Add(Me.btnrefreshLeave)
        Me.pnldates.Controls.Add(Me.dtLeaveFrom)
        Me.pnldates.Controls.Add(Me.Label4)
        Me.pnldates.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnldates.Location = New System.Drawing.Point(2, 2)
        Me.pnldates.Name = "pnldates"
        Me.pnldates.Size = New System.Drawing.Size(599, 77)
        Me.pnldates.TabIndex = 3
        '
        'chkExpAllStaff
        '
        Me.chkExpAllStaff.AutoSize = True
        Me.chkExpAllStaff.Location = New System.Drawing.Point(17, 52)
        Me.chkExpAllStaff.Name = "chkExpAllStaff"
        Me.chkExpAllStaff.Size = New System.Drawing.Size(101, 17)
        Me.chkExpAllStaff.TabIndex = 14
        Me.chkExpAllStaff.Text = "Expand All Staff"
        Me.chkExpAllStaff.UseVisualStyleBackColor = True
        '
        'chkShowByDay
        '
        Me.chkShowByDay.AutoSize = True
        Me.chkShowByDay.Location = New System.Drawing.Point(233, 29)
        Me.chkShowByDay.Name = "chkShowByDay"
        Me.chkShowByDay.Size = New System.Drawing.Size(122, 17)
        Me.chkShowByDay.TabIndex = 13
        Me.chkShowByDay.Text = "Show by Week(F5)"
        Me.chkShowByDay.UseVisualStyleBackColor = True
        '
        'btnPrintStaffOnLeave
        '
        Me.btnPrintStaffOnLeave.Location = New System.Drawing.Point(495, 27)
        Me.btnPrintStaffOnLeave.Name = "btnPrintStaffOnLeave"
        Me.btnPrintStaffOnLeave.Size = New System.Drawing.Size(72, 23)
        Me.btnPrintStaffOnLeave.TabIndex = 7
        Me.btnPrintStaffOnLeave.Text = "Print"
        Me.btnPrintStaffOnLeave.UseVisualStyleBackColor = True
        '
        'btnrefreshLeave
        '
        Me.btnrefreshLeave.Location = New System.Drawing.Point(385, 27)
        Me.btnrefreshLeave.Name = "btnrefreshLeave"
        Me.btnrefreshLeave.Size = New System.Drawing.Size(75, 23)
        Me.btnrefreshLeave.TabIndex = 2
        Me.btnrefreshLeave.Text = "Refresh"
        Me.btnrefreshLeave.UseVisualStyleBackColor = True
        '
        'dtLeaveFrom
        '
        Me.dtLeaveFrom.Location = New System.Drawing.Point(18, 27)
        Me.dtLeaveFrom.Name = "dtLeaveFrom"
        Me.dtLeaveFrom.Size = New System.Drawing.Size(200, 20)
        Me.dtLeaveFrom.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(105, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Label4"
        '
        'tpUnavailability
        '
        Me.tpUnavailability.Controls.Add(Me.grdAvailability)
        Me.tpUnavailability.Controls.Add(Me.pnlAvailOptions)
        Me.tpUnavailability.Controls.Add(Me.pnlUnavailButtons)
        Me.tpUnavailability.Location = New System.Drawing.Point(4, 22)
        Me.tpUnavailability.Name = "tpUnavailability"
        Me.tpUnavailability.Size = New System.Drawing.Size(603, 493)
        Me.tpUnavailability.TabIndex = 2
        Me.tpUnavailability.Text = "Staff Available(F8)"
        Me.tpUnavailability.UseVisualStyleBackColor = True
        '
        'grdAvailability
        '
        Me.grdAvailability.AllowEditing = False
        Me.grdAvailability.ColumnInfo = "10,1,0,0,0,95,Columns:"
        Me.grdAvailability.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdAvailability.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.grdAvailability.Location = New System.Drawing.Point(0, 31)
        Me.grdAvailability.Name = "grdAvailability"
        Me.grdAvailability.Rows.DefaultSize = 19
        Me.grdAvailability.Size = New System.Drawing.Size(603, 430)
        Me.grdAvailability.StyleInfo = resources.GetString("grdAvailability.StyleInfo")
        Me.grdAvailability.TabIndex = 31
        Me.grdAvailability.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlAvailOptions
        '
        Me.pnlAvailOptions.Controls.Add(Me.chkShowDetail)
        Me.pnlAvailOptions.Controls.Add(Me.chkShowAll)
        Me.pnlAvailOptions.Controls.Add(Me.chkReverse)
        Me.pnlAvailOptions.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAvailOptions.Location = New System.Drawing.Point(0, 0)
        Me.pnlAvailOptions.Name = "pnlAvailOptions"
        Me.pnlAvailOptions.Size = New System.Drawing.Size(603, 31)
        Me.pnlAvailOptions.TabIndex = 12
        '
        'chkShowDetail
        '
        Me.chkShowDetail.AutoSize = True
        Me.chkShowDetail.Location = New System.Drawing.Point(15, 5)
        Me.chkShowDetail.Name = "chkShowDetail"
        Me.chkShowDetail.Size = New System.Drawing.Size(88, 17)
        Me.chkShowDetail.TabIndex = 44
        Me.chkShowDetail.Text = "Show Detail"
        Me.chkShowDetail.UseVisualStyleBackColor = True
        '
        'chkShowAll
        '
        Me.chkShowAll.AutoSize = True
        Me.chkShowAll.Location = New System.Drawing.Point(109, 5)
        Me.chkShowAll.Name = "chkShowAll"
        Me.chkShowAll.Size = New System.Drawing.Size(67, 17)
        Me.chkShowAll.TabIndex = 43
        Me.chkShowAll.Text = "Show All"
        Me.chkShowAll.UseVisualStyleBackColor = True
        '
        'chkReverse
        '
        Me.chkReverse.AutoSize = True
        Me.chkReverse.Location = New System.Drawing.Point(186, 5)
        Me.chkReverse.Name = "chkReverse"
        Me.chkReverse.Size = New System.Drawing.Size(93, 17)
        Me.chkReverse.TabIndex = 42
        Me.chkReverse.Text = "Reverse"
        Me.chkReverse.UseVisualStyleBackColor = True
        Me.chkReverse.Visible = False
        '
        'pnlUnavailButtons
        '
        Me.pnlUnavailButtons.Controls.Add(Me.btnPrintUnavailability)
        Me.pnlUnavailButtons.Controls.Add(Me.btnAvailEdit)
        Me.pnlUnavailButtons.Controls.Add(Me.btnAvailDelete)
        Me.pnlUnavailButtons.Controls.Add(Me.btnAvailCreate)
        Me.pnlUnavailButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlUnavailButtons.Location = New System.Drawing.Point(0, 461)
        Me.pnlUnavailButtons.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pnlUnavailButtons.Name = "pnlUnavailButtons"
        Me.pnlUnavailButtons.Size = New System.Drawing.Size(603, 32)
        Me.pnlUnavailButtons.TabIndex = 33
        '
        'btnPrintUnavailability
        '
        Me.btnPrintUnavailability.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPrintUnavailability.Location = New System.Drawing.Point(259, 5)
        Me.btnPrintUnavailability.Name = "btnPrintUnavailability"
        Me.btnPrintUnavailability.Size = New System.Drawing.Size(75, 23)
        Me.btnPrintUnavailability.TabIndex = 31
        Me.btnPrintUnavailability.Text = "Print"
        Me.btnPrintUnavailability.UseVisualStyleBackColor = True
        '
        'btnAvailEdit
        '
        Me.btnAvailEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAvailEdit.Enabled = False
        Me.btnAvailEdit.Location = New System.Drawing.Point(97, 5)
        Me.btnAvailEdit.Name = "btnAvailEdit"
        Me.btnAvailEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnAvailEdit.TabIndex = 30
        Me.btnAvailEdit.Text = "Edit"
        Me.btnAvailEdit.UseVisualStyleBackColor = True
        '
        'btnAvailDelete
        '
        Me.btnAvailDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAvailDelete.Enabled = False
        Me.btnAvailDelete.Location = New System.Drawing.Point(179, 5)
        Me.btnAvailDelete.Name = "btnAvailDelete"
        Me.btnAvailDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnAvailDelete.TabIndex = 29
        Me.btnAvailDelete.Text = "Delete"
        Me.btnAvailDelete.UseVisualStyleBackColor = True
        '
        'btnAvailCreate
        '
        Me.btnAvailCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAvailCreate.Location = New System.Drawing.Point(16, 5)
        Me.btnAvailCreate.Name = "btnAvailCreate"
        Me.btnAvailCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnAvailCreate.TabIndex = 28
        Me.btnAvailCreate.Text = "Create"
        Me.btnAvailCreate.UseVisualStyleBackColor = True
        '
        'pnlCalTop
        '
        Me.pnlCalTop.Controls.Add(Me.llCalMore)
        Me.pnlCalTop.Controls.Add(Me.btnGoToToday)
        Me.pnlCalTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCalTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlCalTop.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.pnlCalTop.Name = "pnlCalTop"
        Me.pnlCalTop.Size = New System.Drawing.Size(611, 40)
        Me.pnlCalTop.TabIndex = 14
        '
        'llCalMore
        '
        Me.llCalMore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llCalMore.AutoSize = True
        Me.llCalMore.Location = New System.Drawing.Point(545, 13)
        Me.llCalMore.Name = "llCalMore"
        Me.llCalMore.Size = New System.Drawing.Size(43, 13)
        Me.llCalMore.TabIndex = 12
        Me.llCalMore.TabStop = True
        Me.llCalMore.Text = "More"
        '
        'btnGoToToday
        '
        Me.btnGoToToday.Location = New System.Drawing.Point(14, 8)
        Me.btnGoToToday.Name = "btnGoToToday"
        Me.btnGoToToday.Size = New System.Drawing.Size(131, 23)
        Me.btnGoToToday.TabIndex = 4
        Me.btnGoToToday.Text = "Go To Today"
        Me.btnGoToToday.UseVisualStyleBackColor = True
        '
        'pnlCal
        '
        Me.pnlCal.Controls.Add(Me.tcLeave)
        Me.pnlCal.Controls.Add(Me.pnlCalTop)
        Me.pnlCal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCal.Location = New System.Drawing.Point(397, 81)
        Me.pnlCal.Name = "pnlCal"
        Me.pnlCal.Size = New System.Drawing.Size(611, 559)
        Me.pnlCal.TabIndex = 17
        '
        'SuperTooltip
        '
        Me.SuperTooltip.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.SuperTooltip.IsBalloon = True
        '
        'frmCombinedLeaveUnavailability
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 687)
        Me.Controls.Add(Me.pnlCal)
        Me.Controls.Add(Me.pnlRequests)
        Me.Controls.Add(Me.pnlbuttons)
        Me.Controls.Add(Me.pnlFilters)
        Me.Name = "frmCombinedLeaveUnavailability"
        Me.Text = "Staff Leave"
        Me.pnlFilters.ResumeLayout(False)
        Me.pnlFilters.PerformLayout()
        Me.pnlDepts.ResumeLayout(False)
        Me.pnlDepts.PerformLayout()
        Me.pnlStaff.ResumeLayout(False)
        Me.pnlStaff.PerformLayout()
        Me.pnlbuttons.ResumeLayout(False)
        Me.pnlRequests.ResumeLayout(False)
        Me.tcRequests.ResumeLayout(False)
        Me.tpPending.ResumeLayout(False)
        CType(Me.grdRequests, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlchkNewRequest.ResumeLayout(False)
        Me.pnlchkNewRequest.PerformLayout()
        Me.tpConfirmedOrDeclined.ResumeLayout(False)
        CType(Me.grdConfirmedDeclinedRequests, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlcompreqcheckboxes.ResumeLayout(False)
        Me.pnlcompreqcheckboxes.PerformLayout()
        Me.pnlRequestActions.ResumeLayout(False)
        Me.pnlRequestTopbuttons.ResumeLayout(False)
        Me.pnlRequestTopbuttons.PerformLayout()
        Me.tcLeave.ResumeLayout(False)
        Me.tpLeaveCalendar.ResumeLayout(False)
        Me.tpStaffBooked.ResumeLayout(False)
        CType(Me.grdStaffOnLeave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnldates.ResumeLayout(False)
        Me.pnldates.PerformLayout()
        Me.tpUnavailability.ResumeLayout(False)
        CType(Me.grdAvailability, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAvailOptions.ResumeLayout(False)
        Me.pnlAvailOptions.PerformLayout()
        Me.pnlUnavailButtons.ResumeLayout(False)
        Me.pnlCalTop.ResumeLayout(False)
        Me.pnlCalTop.PerformLayout()
        Me.pnlCal.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
