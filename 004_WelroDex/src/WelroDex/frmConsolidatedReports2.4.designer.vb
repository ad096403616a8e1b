Namespace WelroDex
Partial Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

    Protected WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents cmFav As System.Windows.Forms.ContextMenuStrip
    Protected WithEvents RemoveFavouriteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents StaffAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents TurnoverToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents ProjectedLSLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents ExcessiveSLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents GraphicalAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents MultisiteTimesheetC009ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents PaysManagementReportR003ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents SalesAndWagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents SalesAndWagesGraphsR005ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents PaysHoursTimesR006ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents ClockTimesVsRosterC008ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents RosterVsPaysC008ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents RosteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
