Namespace WelroDex
Partial Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

    Protected WithEvents ClockTimesVsPaysc008ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents RosterTimesVsPaysc008ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents PaysSummaryR007ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents RosterBudgetReportR008ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents RosterBudgetByTimesheetColumnsR009ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents JobCostingC012ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents BudgetManagementReportR003ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents mnuPayroll As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents ReallocatedHoursToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents TimesheetByColumnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents mnuTT As System.Windows.Forms.ToolTip
    Protected WithEvents StaffWithClockInPasswordC001aToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents StaffPortalReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents SalesAndWagesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents SalesAndWagesGraphsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents LeaveRequestReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents UnavailabilityRequestReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
