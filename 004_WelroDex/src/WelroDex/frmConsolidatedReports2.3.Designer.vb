Namespace WelroDex
Partial Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

    Protected WithEvents mnuStrip As MenuStrip
    Protected WithEvents pnlMenuContainer As Panel
    Protected WithEvents pnlSearch As Panel
    Protected WithEvents txtSearch As TextBox
    Protected WithEvents Label1 As Label
    Protected WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents AccessOldReportsMenuToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents ExitToolStripMenuItem1 As ToolStripMenuItem
    Protected WithEvents HRReportsToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents StaffListToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents LeaveReportMenuItem As ToolStripMenuItem
    Protected WithEvents AvailabilityToolStripMenu As ToolStripMenuItem
    Protected WithEvents ClockTimesToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents WhosHereToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents PrintClockTimesT002ToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents RosteredHoursToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents RosterClockPaidExceptionsT005ToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents TimesheetHoursToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents SalesWagesToolStripMenuItem As ToolStripMenuItem
    Public WithEvents pnlMenuGroups As Panel
    Protected WithEvents ExportStaffToFileToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents AccrualsC005ToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents PrintSalesToolStripMenuItem As ToolStripMenuItem
End Class
End Namespace
