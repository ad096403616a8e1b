Namespace WelroDex
Partial Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        _components = New System.ComponentModel.Container()
        mnuStrip = New System.Windows.Forms.MenuStrip()
        SetExitMenuItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        AccessOldReportsMenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        ExitToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        SetMenuTreeToCbItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetHrReportsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetStaffListItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        StaffWithClockInPasswordC001aToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        StaffWithQualificiationsC001bToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        StaffEntitlements = New System.Windows.Forms.ToolStripMenuItem()
        SetLeaveReportItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        AvailabilityToolStripMenu = New System.Windows.Forms.ToolStripMenuItem()
        AccrualsC005ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        ExportStaffToFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetStaffWithLeaveTemplateItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetStaffAnalysisItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetTurnoverItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetProjectedLslItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        ExcessiveSLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetGraphicalAnalysisItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        BridaToOnlyLeaveEnquiryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetBootReportItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetUserAccessReportItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetRosteredHoursItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetFirstMenuItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetRosteItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetRosterVsPaysItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetRosterBudgetReportItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetRosterBudgetByTimesheetItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetBudgetManagementItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetPrintRostersItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        StaffCountsByHourR001aToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetPublishedChangesAuditItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        ClockTimesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetWhosHereItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetPrintClockTimesItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetRosterClockPaidExceptionsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetClockTimesVsRosterItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetClockTimesByDeptAndRoleItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        MobileClockTimesByDeptAndRoleC017aToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetTimesheetHoursItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetMultisiteTimesheetItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        JobCostingC012ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetClockTimesVsPaysItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        RosterTimesVsPaysc008ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetPaysManagementItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetPaysHoursTimesItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        PaysSummaryR007ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetPayrollMenu(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetReallocatedHoursItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        TimesheetByColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetViewTimesheetCalculationsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetStaffSummaryByTimesheetItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetStaffCostsPerHourItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetAverageHourlyStaffCostsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        ConfirmedDaysC013fToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetTimesheetAdjustmentsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetSecondMenuItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetTimesheetNotesItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetSalesWagesItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetPrintSalesItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetSalesAndWagesItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetSalesWagesGraphsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetStaffPortalReportsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SalesAndWagesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        SetSalesAndWagesGraphsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetLeaveRequestReportItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        UnavailabilityRequestReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetDismissedNotificationsItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetDailyStaffNotesItem(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetSiteSpecificReportsMenu(Me, New System.Windows.Forms.ToolStripMenuItem())
        SetMenuContainerPanel(Me, New System.Windows.Forms.Panel())
        SetMenuGroupsPanel(Me, New System.Windows.Forms.Panel())
        pnlSearch = New System.Windows.Forms.Panel()
        SetSearchBox(Me, New System.Windows.Forms.TextBox())
        Label1 = New System.Windows.Forms.Label()
        cmFav = New System.Windows.Forms.ContextMenuStrip(_components)
        RemoveFavouriteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        SetToolTip(Me, New System.Windows.Forms.ToolTip(_components))
        AbsenteeReportC019ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        mnuStrip.SuspendLayout()
        pnlMenuContainer.SuspendLayout()
        SuspendControlLayout(GetSearchPanel(Me))
        SuspendControlLayout(GetFavContextMenu(Me))
        SuspendChildLayout(Me)
        '
        'mnuStrip
        '
        SetToolStripImageScale(GetMainMenuStrip(Me), New System.Drawing.Size(20, 20))
        AddToolStripItems(GetMainMenuStrip(Me).Items, New System.Windows.Forms.ToolStripItem() {GetExitMenuItem(Me), GetHrReportsItem(Me), RosteredHoursToolStripMenuItem, GetClockTimesItem(Me), GetTimesheetHoursItem(Me), SalesWagesToolStripMenuItem, GetStaffPortalReportsItem(Me), tsSiteSpecificReports})
        SetControlLocation(GetMainMenuStrip(Me), New System.Drawing.Point(0, 0))
        mnuStrip.Name = CreateObjectByIndex(497522)
        SetControlSize(GetMainMenuStrip(Me), New System.Drawing.Size(811, 24))
        SetControlTabIndex(GetMainMenuStrip(Me), 0)
        SetControlText(GetMainMenuStrip(Me), StringResources2.StringTable.GetMessageText(497542))
        '
        'ExitToolStripMenuItem
        '
        AddToolStripItems(GetExitMenuItem(Me).DropDownItems, New System.Windows.Forms.ToolStripItem() {AccessOldReportsMenuToolStripMenuItem, GetFirstExitMenuItem(Me), GetMenuTreeToCbMenuItem(Me)})
        SetToolStripItemName(ExitToolStripMenuItem, CreateObjectByIndex(497566))
        SetToolStripItemSize(GetExitMenuItem(Me), New System.Drawing.Size(37, 20))
        SetToolStripItemText(ExitToolStripMenuItem, CreateObjectByIndex(29658))
        '
        'AccessOldReportsMenuToolStripMenuItem
        '
        AccessOldReportsMenuToolStripMenuItem.Name = CreateObjectByIndex(497612)
        SetToolStripItemSize(AccessOldReportsMenuToolStripMenuItem, New System.Drawing.Size(209, 22))
        SetToolStripItemText(GetAccessOldReportsMenuItem(Me), StringResources2.StringTable.GetMessageText(497690))
        '
        'ExitToolStripMenuItem1
        '
        ExitToolStripMenuItem1.Name = CreateObjectByIndex(497740)
        SetToolStripItemSize(GetFirstExitMenuItem(Me), New System.Drawing.Size(209, 22))
        SetToolStripItemText(GetFirstExitMenuItem(Me), CreateObjectByIndex(29676))
        '
        'MenuTreeToCBToolStripMenuItem
        '
        SetToolStripItemName(GetMenuTreeToCbMenuItem(Me), CreateObjectByIndex(497788))
        SetToolStripItemSize(MenuTreeToCBToolStripMenuItem, New System.Drawing.Size(209, 22))
        SetToolStripItemText(GetMenuTreeToCbMenuItem(Me), StringResources2.StringTable.GetMessageText(497850))
        '
        'HRReportsToolStripMenuItem
        '
        GetDropDownItems(GetHrReportsItem(Me)).AddRange(New System.Windows.Forms.ToolStripItem() {GetStaffListMenuItem(Me), GetStaffWithClockInPasswordMenuItem(Me), StaffWithQualificiationsC001bToolStripMenuItem, GetStaffEntitlements(Me), GetLeaveReportMenuItem(Me), GetAvailabilityMenu(Me), GetAccrualsMenuItem(Me), GetExportStaffToFileMenuItem(Me), StaffWithLeaveTemplateC001cToolStripMenuItem, StaffAnalysisToolStripMenuItem, BridaToOnlyLeaveEnquiryToolStripMenuItem, GetBootReportMenuItem(Me), UserAccessReportC018ToolStripMenuItem})
        SetToolStripItemName(HRReportsToolStripMenuItem, StringResources2.StringTable.GetMessageText(497884))
        HRReportsToolStripMenuItem.Size = New System.Drawing.Size(78, 20)
        GetHrReportsItem(Me).Text = CreateObjectByIndex(29752)
        '
        'StaffListToolStripMenuItem
        '
        GetStaffListMenuItem(Me).Name = CreateObjectByIndex(497940)
        GetStaffListMenuItem(Me).Size = New System.Drawing.Size(266, 22)
        StaffListToolStripMenuItem.Text = StringResources2.StringTable.GetMessageText(497996)
        '
        'StaffWithClockInPasswordC001aToolStripMenuItem1
        '
        SetToolStripItemName(GetStaffWithClockInPasswordMenuItem(Me), CreateObjectByIndex(498034))
        StaffWithClockInPasswordC001aToolStripMenuItem1.Size = New System.Drawing.Size(266, 22)
        StaffWithClockInPasswordC001aToolStripMenuItem1.Text = CreateObjectByIndex(498132)
        '
        'StaffWithQualificiationsC001bToolStripMenuItem
        '
        SetToolStripItemName(GetStaffWithQualificationsMenuItem(Me), CreateObjectByIndex(498208))
        GetStaffWithQualificationsMenuItem(Me).Size = New System.Drawing.Size(266, 22)
        GetStaffWithQualificationsMenuItem(Me).Text = StringResources2.StringTable.GetMessageText(498304)
        '
        'StaffEntitlements
        '
        SetToolStripItemName(GetStaffEntitlements(Me), CreateObjectByIndex(498374))
        StaffEntitlements.Size = New System.Drawing.Size(266, 22)
        SetToolStripItemText(StaffEntitlements, StringResources2.StringTable.GetMessageText(498412))
        '
        'LeaveReportMenuItem
        '
        SetToolStripItemName(GetLeaveReportMenuItem(Me), StringResources2.StringTable.GetMessageText(498468))
        SetToolStripItemSize(GetLeaveReportMenuItem(Me), New System.Drawing.Size(266, 22))
        SetToolStripItemText(LeaveReportMenuItem, StringResources2.StringTable.GetMessageText(498510))
        '
        'AvailabilityToolStripMenu
        '
        GetAvailabilityMenu(Me).Name = StringResources2.StringTable.GetMessageText(498552)
        SetToolStripItemSize(GetAvailabilityMenu(Me), New System.Drawing.Size(266, 22))
        SetToolStripItemText(GetAvailabilityMenu(Me), CreateObjectByIndex(498606))
        '
        'AccrualsC005ToolStripMenuItem
        '
        SetToolStripItemName(GetAccrualsMenuItem(Me), CreateObjectByIndex(498666))
        GetAccrualsMenuItem(Me).Size = New System.Drawing.Size(266, 22)
        AccrualsC005ToolStripMenuItem.Text = StringResources2.StringTable.GetMessageText(498728)
        '
        'ExportStaffToFileToolStripMenuItem
        '
        SetToolStripItemName(ExportStaffToFileToolStripMenuItem, StringResources2.StringTable.GetMessageText(498776))
        GetExportStaffToFileMenuItem(Me).Size = New System.Drawing.Size(266, 22)
        SetToolStripItemText(ExportStaffToFileToolStripMenuItem, CreateObjectByIndex(498848))
        SetToolStripItemVisible(GetExportStaffToFileMenuItem(Me), False)
        '
        'StaffWithLeaveTemplateC001cToolStripMenuItem
        '
        SetToolStripItemName(StaffWithLeaveTemplateC001cToolStripMenuItem, CreateObjectByIndex(498906))
        StaffWithLeaveTemplateC001cToolStripMenuItem.Size = New System.Drawing.Size(266, 22)
        SetToolStripItemText(GetStaffWithLeaveTemplateMenuItem(Me), StringResources2.StringTable.GetMessageText(498998))
        '
        'StaffAnalysisToolStripMenuItem
        '
        AddToolStripItems(GetDropDownItems(GetStaffAnalysisMenuItem(Me)), New System.Windows.Forms.ToolStripItem() {GetTurnoverMenuItem(Me), GetProjectedLslMenuItem(Me), ExcessiveSLToolStripMenuItem, GraphicalAnalysisToolStripMenuItem})
        SetToolStripItemName(GetStaffAnalysisMenuItem(Me), StringResources2.StringTable.GetMessageText(499068))
        SetToolStripItemSize(GetStaffAnalysisMenuItem(Me), New System.Drawing.Size(266, 22))
        SetToolStripItemText(StaffAnalysisToolStripMenuItem, CreateObjectByIndex(499132))
        '
        'TurnoverToolStripMenuItem
        '
        SetToolStripItemName(TurnoverToolStripMenuItem, CreateObjectByIndex(499164))
        SetToolStripItemSize(GetTurnoverMenuItem(Me), New System.Drawing.Size(264, 22))
        SetToolStripItemText(GetTurnoverMenuItem(Me), CreateObjectByIndex(499218))
        '
        'ProjectedLSLToolStripMenuItem
        '
        SetToolStripItemName(ProjectedLSLToolStripMenuItem, CreateObjectByIndex(499282))
        SetToolStripItemSize(ProjectedLSLToolStripMenuItem, New System.Drawing.Size(264, 22))
        SetToolStripItemText(GetProjectedLslMenuItem(Me), StringResources2.StringTable.GetMessageText(499344))
        '
        'ExcessiveSLToolStripMenuItem
        '
        ExcessiveSLToolStripMenuItem.Name = CreateObjectByIndex(499418)
        GetExcessiveSlMenuItem(Me).Size = New System.Drawing.Size(264, 22)
        SetToolStripItemText(ExcessiveSLToolStripMenuItem, CreateObjectByIndex(499478))
        '
        'GraphicalAnalysisToolStripMenuItem
        '
        SetToolStripItemName(GetGraphicalAnalysisMenuItem(Me), StringResources2.StringTable.GetMessageText(499526))
        SetToolStripItemSize(GraphicalAnalysisToolStripMenuItem, New System.Drawing.Size(264, 22))
        GetGraphicalAnalysisMenuItem(Me).Text = StringResources2.StringTable.GetMessageText(499598)
        SetToolStripItemVisible(GraphicalAnalysisToolStripMenuItem, False)
        '
        'BridaToOnlyLeaveEnquiryToolStripMenuItem
        '
        SetToolStripItemName(GetBridaToLeaveEnquiryMenuItem(Me), CreateObjectByIndex(499652))
        GetBridaToLeaveEnquiryMenuItem(Me).Size = New System.Drawing.Size(266, 22)
        SetToolStripItemText(GetBridaToLeaveEnquiryMenuItem(Me), CreateObjectByIndex(499738))
        '
        'BootReportToolStripMenuItem
        '
        SetToolStripItemName(GetBootReportMenuItem(Me), StringResources2.StringTable.GetMessageText(499796))
        SetToolStripItemSize(GetBootReportMenuItem(Me), New System.Drawing.Size(266, 22))
        GetBootReportMenuItem(Me).Text = CreateObjectByIndex(499868)
        '
        'UserAccessReportC018ToolStripMenuItem
        '
        SetToolStripItemName(GetUserAccessReportMenuItem(Me), StringResources2.StringTable.GetMessageText(499916))
        SetToolStripItemSize(GetUserAccessReportMenuItem(Me), New System.Drawing.Size(266, 22))
        SetToolStripItemText(GetUserAccessReportMenuItem(Me), CreateObjectByIndex(499994))
        '
        'RosteredHoursToolStripMenuItem
        '
        AddToolStripItems(GetDropDownItems(GetRosteredHoursMenuItem(Me)), New System.Windows.Forms.ToolStripItem() {ToolStripMenuItem1, GetRosterMenuItem(Me), GetRosterVsPaysMenuItem(Me), GetRosterBudgetReportMenuItem(Me), RosterBudgetByTimesheetColumnsR009ToolStripMenuItem, GetBudgetManagementReportMenuItem(Me), PrintRostersR013ToolStripMenuItem, GetStaffCountsByHourMenuItem(Me), GetPublishedChangesAuditMenuItem(Me)})
        SetToolStripItemName(RosteredHoursToolStripMenuItem, StringResources2.StringTable.GetMessageText(500048))
        SetToolStripItemSize(GetRosteredHoursMenuItem(Me), New System.Drawing.Size(100, 20))
        SetToolStripItemText(GetRosteredHoursMenuItem(Me), CreateObjectByIndex(500112))
        '
        'ToolStripMenuItem1
        '
        SetToolStripItemName(GetGeneralMenuItem(Me), CreateObjectByIndex(500144))
        SetToolStripItemSize(ToolStripMenuItem1, New System.Drawing.Size(314, 22))
        ToolStripMenuItem1.Text = CreateObjectByIndex(500184)
        '
        'RosterToolStripMenuItem
        '
        SetToolStripItemName(GetRosterMenuItem(Me), CreateObjectByIndex(500238))
        GetRosterMenuItem(Me).Size = New System.Drawing.Size(314, 22)
        SetToolStripItemText(GetRosterMenuItem(Me), StringResources2.StringTable.GetMessageText(500286))
        '
        'RosterVsPaysC008ToolStripMenuItem
        '
        RosterVsPaysC008ToolStripMenuItem.Name = StringResources2.StringTable.GetMessageText(500360)
        SetToolStripItemSize(GetRosterVsPaysMenuItem(Me), New System.Drawing.Size(314, 22))
        SetToolStripItemText(RosterVsPaysC008ToolStripMenuItem, CreateObjectByIndex(500430))
        '
        'RosterBudgetReportR008ToolStripMenuItem
        '
        GetRosterBudgetReportMenuItem(Me).Name = CreateObjectByIndex(500502)
        SetToolStripItemSize(GetRosterBudgetReportMenuItem(Me), New System.Drawing.Size(314, 22))
        SetToolStripItemText(RosterBudgetReportR008ToolStripMenuItem, CreateObjectByIndex(500584))
        '
        'RosterBudgetByTimesheetColumnsR009ToolStripMenuItem
        '
        SetToolStripItemName(RosterBudgetByTimesheetColumnsR009ToolStripMenuItem, StringResources2.StringTable.GetMessageText(500642))
        SetToolStripItemSize(GetRosterBudgetByTimesheetColumnsMenuItem(Me), New System.Drawing.Size(314, 22))
        RosterBudgetByTimesheetColumnsR009ToolStripMenuItem.Text = CreateObjectByIndex(500748)
        '
        'BudgetManagementReportR003ToolStripMenuItem
        '
        SetToolStripItemName(GetBudgetManagementReportMenuItem(Me), StringResources2.StringTable.GetMessageText(500834))
        SetToolStripItemSize(GetBudgetManagementReportMenuItem(Me), New System.Drawing.Size(314, 22))
        BudgetManagementReportR003ToolStripMenuItem.Text = CreateObjectByIndex(500924)
        '
        'PrintRostersR013ToolStripMenuItem
        '
        PrintRostersR013ToolStripMenuItem.Name = CreateObjectByIndex(500992)
        SetToolStripItemSize(GetPrintRostersMenuItem(Me), New System.Drawing.Size(314, 22))
        GetPrintRostersMenuItem(Me).Text = CreateObjectByIndex(501062)
        SetToolStripItemVisible(GetPrintRostersMenuItem(Me), False)
        '
        'StaffCountsByHourR001aToolStripMenuItem
        '
        SetToolStripItemName(GetStaffCountsByHourMenuItem(Me), CreateObjectByIndex(501106))
        GetStaffCountsByHourMenuItem(Me).Size = New System.Drawing.Size(314, 22)
        StaffCountsByHourR001aToolStripMenuItem.Text = StringResources2.StringTable.GetMessageText(501188)
        '
        'PublishedChangesAuditToolStripMenuItem
        '
        SetToolStripItemName(GetPublishedChangesAuditMenuItem(Me), CreateObjectByIndex(501248))
        GetPublishedChangesAuditMenuItem(Me).Size = New System.Drawing.Size(314, 22)
        SetToolStripItemText(GetPublishedChangesAuditMenuItem(Me), CreateObjectByIndex(501356))
        '
        'ClockTimesToolStripMenuItem
        '
        AddToolStripItems(GetDropDownItems(ClockTimesToolStripMenuItem), New System.Windows.Forms.ToolStripItem() {GetWhosHereMenuItem(Me), PrintClockTimesT002ToolStripMenuItem, GetRosterClockPaidExceptionsMenuItem(Me), GetClockTimesVsRosterMenuItem(Me), GetClockTimesByDeptAndRoleMenuItem(Me), GetMobileClockTimesByDeptAndRoleMenuItem(Me)})
        SetToolStripItemName(GetClockTimesItem(Me), CreateObjectByIndex(501444))
        SetMenuItemShowShortcutKeys(GetClockTimesItem(Me), False)
        SetToolStripItemSize(ClockTimesToolStripMenuItem, New System.Drawing.Size(83, 20))
        SetToolStripItemText(GetClockTimesItem(Me), StringResources2.StringTable.GetMessageText(226374))
        '
        'WhosHereToolStripMenuItem
        '
        GetWhosHereMenuItem(Me).Name = StringResources2.StringTable.GetMessageText(501502)
        SetToolStripItemSize(GetWhosHereMenuItem(Me), New System.Drawing.Size(312, 22))
        WhosHereToolStripMenuItem.Text = StringResources2.StringTable.GetMessageText(501556)
        '
        'PrintClockTimesT002ToolStripMenuItem
        '
        SetToolStripItemName(PrintClockTimesT002ToolStripMenuItem, CreateObjectByIndex(501594))
        SetToolStripItemSize(GetPrintClockTimesMenuItem(Me), New System.Drawing.Size(312, 22))
        SetToolStripItemText(GetPrintClockTimesMenuItem(Me), StringResources2.StringTable.GetMessageText(501670))
        '
        'RosterClockPaidExceptionsToolStripMenuItem
        '
        SetToolStripItemName(GetRosterClockPaidExceptionsMenuItem(Me), CreateObjectByIndex(501722))
        GetRosterClockPaidExceptionsMenuItem(Me).Size = New System.Drawing.Size(312, 22)
        SetToolStripItemText(GetRosterClockPaidExceptionsMenuItem(Me), CreateObjectByIndex(501818))
        '
        'ClockTimesVsRosterToolStripMenuItem
        '
        GetClockTimesVsRosterMenuItem(Me).Name = StringResources2.StringTable.GetMessageText(501888)
        SetToolStripItemSize(GetClockTimesVsRosterMenuItem(Me), New System.Drawing.Size(312, 22))
        SetToolStripItemText(GetClockTimesVsRosterMenuItem(Me), CreateObjectByIndex(501970))
        '
        'ClockTimesByDeptAndRoleC017ToolStripMenuItem
        '
        SetToolStripItemName(GetClockTimesByDeptAndRoleMenuItem(Me), CreateObjectByIndex(502044))
        GetClockTimesByDeptAndRoleMenuItem(Me).Size = New System.Drawing.Size(312, 22)
        ClockTimesByDeptAndRoleC017ToolStripMenuItem.Text = CreateObjectByIndex(502136)
        '
        'MobileClockTimesByDeptAndRoleC017aToolStripMenuItem
        '
        MobileClockTimesByDeptAndRoleC017aToolStripMenuItem.Name = CreateObjectByIndex(502210)
        MobileClockTimesByDeptAndRoleC017aToolStripMenuItem.Size = New System.Drawing.Size(312, 22)
        SetToolStripItemText(GetMobileClockTimesByDeptAndRoleMenuItem(Me), CreateObjectByIndex(502316))
        '
        'TimesheetHoursToolStripMenuItem
        '
        AddToolStripItems(GetDropDownItems(GetTimesheetHoursItem(Me)), New System.Windows.Forms.ToolStripItem() {GetMultisiteTimesheetMenuItem(Me), GetJobCostingMenuItem(Me), ClockTimesVsPaysc008ToolStripMenuItem, RosterTimesVsPaysc008ToolStripMenuItem, GetPaysManagementReportMenuItem(Me), GetPaysHoursTimesMenuItem(Me), GetPaysSummaryMenuItem(Me), GetPayrollMenu(Me), GetViewTimesheetCalculationsMenuItem(Me), GetStaffCostsPerHourMenuItem(Me), AverageHourlyStaffCostsR001cToolStripMenuItem, GetConfirmedDaysMenuItem(Me), GetTimesheetAdjustmentsMenuItem(Me), GetSecondaryMenuItem(Me), GetTimesheetNotesMenuItem(Me), AbsenteeReportC019ToolStripMenuItem})
        SetToolStripItemName(GetTimesheetHoursItem(Me), CreateObjectByIndex(502406))
        SetToolStripItemSize(GetTimesheetHoursItem(Me), New System.Drawing.Size(108, 20))
        SetToolStripItemText(TimesheetHoursToolStripMenuItem, StringResources2.StringTable.GetMessageText(502472))
        '
        'MultisiteTimesheetToolStripMenuItem
        '
        SetToolStripItemName(GetMultisiteTimesheetMenuItem(Me), StringResources2.StringTable.GetMessageText(502506))
        GetMultisiteTimesheetMenuItem(Me).Size = New System.Drawing.Size(257, 22)
        SetToolStripItemText(GetMultisiteTimesheetMenuItem(Me), CreateObjectByIndex(502588))
        '
        'JobCostingC012ToolStripMenuItem
        '
        GetJobCostingMenuItem(Me).Name = StringResources2.StringTable.GetMessageText(502638)
        SetToolStripItemSize(JobCostingC012ToolStripMenuItem, New System.Drawing.Size(257, 22))
        SetToolStripItemText(JobCostingC012ToolStripMenuItem, StringResources2.StringTable.GetMessageText(502704))
        '
        'ClockTimesVsPaysc008ToolStripMenuItem
        '
        SetToolStripItemName(GetClockTimesVsPaysMenuItem(Me), CreateObjectByIndex(502744))
        SetToolStripItemSize(GetClockTimesVsPaysMenuItem(Me), New System.Drawing.Size(257, 22))
        GetClockTimesVsPaysMenuItem(Me).Text = CreateObjectByIndex(501818)
        '
        'RosterTimesVsPaysc008ToolStripMenuItem
        '
        SetToolStripItemName(GetRosterTimesVsPaysMenuItem(Me), CreateObjectByIndex(502822))
        GetRosterTimesVsPaysMenuItem(Me).Size = New System.Drawing.Size(257, 22)
        GetRosterTimesVsPaysMenuItem(Me).Text = CreateObjectByIndex(500430)
        '
        'PaysManagementReportR003ToolStripMenuItem
        '
        SetToolStripItemName(GetPaysManagementReportMenuItem(Me), StringResources2.StringTable.GetMessageText(502902))
        GetPaysManagementReportMenuItem(Me).Size = New System.Drawing.Size(257, 22)
        PaysManagementReportR003ToolStripMenuItem.Text = CreateObjectByIndex(502988)
        '
        'PaysHoursTimesR006ToolStripMenuItem
        '
        SetToolStripItemName(GetPaysHoursTimesMenuItem(Me), StringResources2.StringTable.GetMessageText(503052))
        SetToolStripItemSize(GetPaysHoursTimesMenuItem(Me), New System.Drawing.Size(257, 22))
        SetToolStripItemText(PaysHoursTimesR006ToolStripMenuItem, CreateObjectByIndex(503126))
        '
        'PaysSummaryR007ToolStripMenuItem
        '
        GetPaysSummaryMenuItem(Me).Name = CreateObjectByIndex(503176)
        GetPaysSummaryMenuItem(Me).Size = New System.Drawing.Size(257, 22)
        SetToolStripItemText(PaysSummaryR007ToolStripMenuItem, CreateObjectByIndex(503244))
        '
        'mnuPayroll
        '
        mnuPayroll.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {GetReallocatedHoursMenuItem(Me), TimesheetByColumnToolStripMenuItem})
        mnuPayroll.Name = CreateObjectByIndex(503286)
        GetPayrollMenu(Me).Size = New System.Drawing.Size(257, 22)
        SetToolStripItemText(GetPayrollMenu(Me), CreateObjectByIndex(40184))
        '
        'ReallocatedHoursToolStripMenuItem
        '
        SetToolStripItemName(ReallocatedHoursToolStripMenuItem, CreateObjectByIndex(503310))
        SetToolStripItemSize(ReallocatedHoursToolStripMenuItem, New System.Drawing.Size(227, 22))
        SetToolStripItemText(GetReallocatedHoursMenuItem(Me), StringResources2.StringTable.GetMessageText(503380))
        '
        'TimesheetByColumnToolStripMenuItem
        '
        SetToolStripItemName(GetTimesheetByColumnMenuItem(Me), StringResources2.StringTable.GetMessageText(503432))
        SetToolStripItemSize(GetTimesheetByColumnMenuItem(Me), New System.Drawing.Size(227, 22))
        TimesheetByColumnToolStripMenuItem.Text = CreateObjectByIndex(503504)
        '
        'ViewTimesheetCalculationsToolStripMenuItem
        '
        GetDropDownItems(GetViewTimesheetCalculationsMenuItem(Me)).AddRange(New System.Windows.Forms.ToolStripItem() {StaffSummaryByTimesheetToolStripMenuItem})
        SetToolStripItemName(ViewTimesheetCalculationsToolStripMenuItem, StringResources2.StringTable.GetMessageText(503560))
        GetViewTimesheetCalculationsMenuItem(Me).Size = New System.Drawing.Size(257, 22)
        GetViewTimesheetCalculationsMenuItem(Me).Text = CreateObjectByIndex(503648)
        '
        'StaffSummaryByTimesheetToolStripMenuItem
        '
        SetToolStripItemName(GetStaffSummaryByTimesheetMenuItem(Me), CreateObjectByIndex(503706))
        GetStaffSummaryByTimesheetMenuItem(Me).Size = New System.Drawing.Size(269, 22)
        SetToolStripItemText(GetStaffSummaryByTimesheetMenuItem(Me), StringResources2.StringTable.GetMessageText(503790))
        '
        'StaffCostsPerHourToolStripMenuItem
        '
        StaffCostsPerHourToolStripMenuItem.Name = StringResources2.StringTable.GetMessageText(503862)
        SetToolStripItemSize(GetStaffCostsPerHourMenuItem(Me), New System.Drawing.Size(257, 22))
        GetStaffCostsPerHourMenuItem(Me).Text = StringResources2.StringTable.GetMessageText(503934)
        '
        'AverageHourlyStaffCostsR001cToolStripMenuItem
        '
        SetToolStripItemName(AverageHourlyStaffCostsR001cToolStripMenuItem, CreateObjectByIndex(503992))
        SetToolStripItemSize(GetAverageHourlyStaffCostsMenuItem(Me), New System.Drawing.Size(257, 22))
        GetAverageHourlyStaffCostsMenuItem(Me).Text = StringResources2.StringTable.GetMessageText(504086)
        '
        'ConfirmedDaysC013fToolStripMenuItem
        '
        SetToolStripItemName(GetConfirmedDaysMenuItem(Me), CreateObjectByIndex(504158))
        SetToolStripItemSize(ConfirmedDaysC013fToolStripMenuItem, New System.Drawing.Size(257, 22))
        SetToolStripItemText(GetConfirmedDaysMenuItem(Me), StringResources2.StringTable.GetMessageText(504232))
        '
        'TimesheetAdjustmentsC009cToolStripMenuItem
        '
        SetToolStripItemName(GetTimesheetAdjustmentsMenuItem(Me), StringResources2.StringTable.GetMessageText(504280))
        SetToolStripItemSize(GetTimesheetAdjustmentsMenuItem(Me), New System.Drawing.Size(257, 22))
        SetToolStripItemText(TimesheetAdjustmentsC009cToolStripMenuItem, CreateObjectByIndex(504368))
        '
        'ToolStripMenuItem2
        '
        SetToolStripItemName(GetSecondaryMenuItem(Me), CreateObjectByIndex(504432))
        SetToolStripItemSize(ToolStripMenuItem2, New System.Drawing.Size(257, 22))
        SetToolStripItemText(ToolStripMenuItem2, CreateObjectByIndex(504472))
        '
        'TimesheetNotesToolStripMenuItem
        '
        GetTimesheetNotesMenuItem(Me).Name = CreateObjectByIndex(504520)
        GetTimesheetNotesMenuItem(Me).Size = New System.Drawing.Size(257, 22)
        SetToolStripItemText(GetTimesheetNotesMenuItem(Me), StringResources2.StringTable.GetMessageText(504586))
        '
        'SalesWagesToolStripMenuItem
        '
        GetSalesWagesMenuItem(Me).DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {PrintSalesToolStripMenuItem, GetSalesAndWagesMenuItem(Me), GetSalesAndWagesGraphsReportMenuItem(Me)})
        GetSalesWagesMenuItem(Me).Name = CreateObjectByIndex(504632)
        GetSalesWagesMenuItem(Me).Size = New System.Drawing.Size(91, 20)
        SetToolStripItemText(SalesWagesToolStripMenuItem, CreateObjectByIndex(504690))
        '
        'PrintSalesToolStripMenuItem
        '
        SetToolStripItemName(GetPrintSalesMenuItem(Me), CreateObjectByIndex(504720))
        PrintSalesToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        SetToolStripItemText(GetPrintSalesMenuItem(Me), CreateObjectByIndex(504778))
        '
        'SalesAndWagesToolStripMenuItem
        '
        SetToolStripItemName(GetSalesAndWagesMenuItem(Me), StringResources2.StringTable.GetMessageText(504820))
        SalesAndWagesToolStripMenuItem.Size = New System.Drawing.Size(237, 22)
        SetToolStripItemText(GetSalesAndWagesMenuItem(Me), CreateObjectByIndex(504884))
        '
        'SalesAndWagesGraphsR005ToolStripMenuItem
        '
        SetToolStripItemName(SalesAndWagesGraphsR005ToolStripMenuItem, CreateObjectByIndex(504932))
        SetToolStripItemSize(GetSalesAndWagesGraphsReportMenuItem(Me), New System.Drawing.Size(237, 22))
        SetToolStripItemText(GetSalesAndWagesGraphsReportMenuItem(Me), CreateObjectByIndex(505016))
        '
        'StaffPortalReportsToolStripMenuItem
        '
        GetDropDownItems(GetStaffPortalReportsItem(Me)).AddRange(New System.Windows.Forms.ToolStripItem() {SalesAndWagesToolStripMenuItem1, SalesAndWagesGraphsToolStripMenuItem, GetLeaveRequestReportMenuItem(Me), GetUnavailabilityRequestReportMenuItem(Me), DismissedNotificationsReportToolStripMenuItem, GetDailyStaffNotesMenuItem(Me)})
        SetToolStripItemName(GetStaffPortalReportsItem(Me), StringResources2.StringTable.GetMessageText(505078))
        SetToolStripItemSize(GetStaffPortalReportsItem(Me), New System.Drawing.Size(120, 20))
        GetStaffPortalReportsItem(Me).Text = StringResources2.StringTable.GetMessageText(505152)
        '
        'SalesAndWagesToolStripMenuItem1
        '
        SetToolStripItemName(GetSalesAndWagesSecondaryMenuItem(Me), CreateObjectByIndex(505196))
        SetToolStripItemSize(SalesAndWagesToolStripMenuItem1, New System.Drawing.Size(306, 22))
        SetToolStripItemText(GetSalesAndWagesSecondaryMenuItem(Me), StringResources2.StringTable.GetMessageText(504884))
        '
        'SalesAndWagesGraphsToolStripMenuItem
        '
        GetSalesAndWagesGraphsMenuItem(Me).Name = CreateObjectByIndex(505262)
        SetToolStripItemSize(GetSalesAndWagesGraphsMenuItem(Me), New System.Drawing.Size(306, 22))
        GetSalesAndWagesGraphsMenuItem(Me).Text = CreateObjectByIndex(505016)
        '
        'LeaveRequestReportToolStripMenuItem
        '
        SetToolStripItemName(GetLeaveRequestReportMenuItem(Me), StringResources2.StringTable.GetMessageText(505338))
        SetToolStripItemSize(LeaveRequestReportToolStripMenuItem, New System.Drawing.Size(306, 22))
        SetToolStripItemText(GetLeaveRequestReportMenuItem(Me), StringResources2.StringTable.GetMessageText(505412))
        '
        'UnavailabilityRequestReportToolStripMenuItem
        '
        SetToolStripItemName(UnavailabilityRequestReportToolStripMenuItem, CreateObjectByIndex(505470))
        SetToolStripItemSize(UnavailabilityRequestReportToolStripMenuItem, New System.Drawing.Size(306, 22))
        GetUnavailabilityRequestReportMenuItem(Me).Text = CreateObjectByIndex(505562)
        '
        'DismissedNotificationsReportToolStripMenuItem
        '
        GetDismissedNotificationsReportMenuItem(Me).Name = CreateObjectByIndex(505640)
        DismissedNotificationsReportToolStripMenuItem.Size = New System.Drawing.Size(306, 22)
        SetToolStripItemText(GetDismissedNotificationsReportMenuItem(Me), CreateObjectByIndex(505734))
        '
        'DailyStaffNotesToolStripMenuItem
        '
        SetToolStripItemName(GetDailyStaffNotesMenuItem(Me), CreateObjectByIndex(505812))
        GetDailyStaffNotesMenuItem(Me).Size = New System.Drawing.Size(306, 22)
        SetToolStripItemText(GetDailyStaffNotesMenuItem(Me), StringResources2.StringTable.GetMessageText(505888))
        '
        'tsSiteSpecificReports
        '
        SetToolStripItemName(GetSiteSpecificReportsMenu(Me), CreateObjectByIndex(505984))
        tsSiteSpecificReports.Size = New System.Drawing.Size(81, 20)
        SetToolStripItemText(GetSiteSpecificReportsMenu(Me), CreateObjectByIndex(506030))
        '
        'pnlMenuContainer
        '
        GetMenuContainerPanel(Me).Controls.Add(pnlMenuGroups)
        AddControlToCollection(GetMenuContainerPanel(Me).Controls, pnlSearch)
        SetControlDock(GetMenuContainerPanel(Me), System.Windows.Forms.DockStyle.Fill)
        SetControlLocation(GetMenuContainerPanel(Me), New System.Drawing.Point(0, 24))
        SetControlName(GetMenuContainerPanel(Me), CreateObjectByIndex(506058))
        SetControlSize(pnlMenuContainer, New System.Drawing.Size(811, 277))
        SetControlTabIndex(pnlMenuContainer, 1)
        '
        'pnlMenuGroups
        '
        GetMenuGroupsPanel(Me).Dock = System.Windows.Forms.DockStyle.Fill
        SetControlLocation(GetMenuGroupsPanel(Me), New System.Drawing.Point(0, 47))
        SetControlName(pnlMenuGroups, CreateObjectByIndex(30066))
        GetMenuGroupsPanel(Me).Size = New System.Drawing.Size(811, 230)
        SetControlTabIndex(pnlMenuGroups, 1)
        '
        'pnlSearch
        '
        GetChildControls(GetSearchPanel(Me)).Add(txtSearch)
        AddControlToCollection(GetSearchPanel(Me).Controls, GetCaptionLabel(Me))
        SetControlDock(GetSearchPanel(Me), System.Windows.Forms.DockStyle.Top)
        SetControlLocation(pnlSearch, New System.Drawing.Point(0, 0))
        pnlSearch.Name = StringResources2.StringTable.GetMessageText(442894)
        pnlSearch.Size = New System.Drawing.Size(811, 47)
        SetControlTabIndex(GetSearchPanel(Me), 0)
        '
        'txtSearch
        '
        GetSearchTextBox(Me).Location = New System.Drawing.Point(3, 17)
        GetSearchTextBox(Me).Name = StringResources2.StringTable.GetMessageText(506094)
        SetControlSize(GetSearchTextBox(Me), New System.Drawing.Size(267, 20))
        SetControlTabIndex(GetSearchTextBox(Me), 1)
        '
        'Label1
        '
        SetLabelAutoSize(Label1, True)
        SetControlLocation(Label1, New System.Drawing.Point(0, 0))
        SetControlName(GetCaptionLabel(Me), CreateObjectByIndex(35168))
        SetControlSize(GetCaptionLabel(Me), New System.Drawing.Size(114, 13))
        SetControlTabIndex(Label1, 0)
        SetLabelText(Label1, StringResources2.StringTable.GetMessageText(506116))
        '
        'cmFav
        '
        SetToolStripImageScale(cmFav, New System.Drawing.Size(20, 20))
        AddToolStripItems(GetToolStripItems(GetFavContextMenu(Me)), New System.Windows.Forms.ToolStripItem() {GetRemoveFavouriteMenuItem(Me)})
        cmFav.Name = StringResources2.StringTable.GetMessageText(506168)
        GetFavContextMenu(Me).Size = New System.Drawing.Size(170, 26)
        '
        'RemoveFavouriteToolStripMenuItem
        '
        GetRemoveFavouriteMenuItem(Me).Name = CreateObjectByIndex(506182)
        RemoveFavouriteToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        GetRemoveFavouriteMenuItem(Me).Text = CreateObjectByIndex(506250)
        '
        'AbsenteeReportC019ToolStripMenuItem
        '
        SetToolStripItemName(GetAbsenteeReportMenuItem(Me), StringResources2.StringTable.GetMessageText(506286))
        GetAbsenteeReportMenuItem(Me).Size = New System.Drawing.Size(257, 22)
        SetToolStripItemText(GetAbsenteeReportMenuItem(Me), CreateObjectByIndex(506360))
        '
        'frmConsolidatedReports2
        '
        SetAutoScaleDimensions(Me, New System.Drawing.SizeF(6.0F, 13.0F))
        SetAutoScaleMode(Me, System.Windows.Forms.AutoScaleMode.Font)
        SetFormClientSize(Me, New System.Drawing.Size(811, 301))
        GetControlsCollection(Me).Add(GetMenuContainerPanel(Me))
        AddControlToCollection(GetControlsCollection(Me), GetMainMenuStrip(Me))
        MainMenuStrip = GetMainMenuStrip(Me)
        Me.Name = StringResources2.StringTable.GetMessageText(29910)
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = StringResources2.StringTable.GetMessageText(506408)
        ResumeControlLayout(GetMainMenuStrip(Me), False)
        PerformControlLayout(mnuStrip)
        pnlMenuContainer.ResumeLayout(False)
        GetSearchPanel(Me).ResumeLayout(False)
        PerformControlLayout(pnlSearch)
        cmFav.ResumeLayout(False)
        ResumeLayoutAfterUpdate(Me, False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace
