Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this item. Reassigning the field moves those
    ''' handlers to the new item, and removing WithEvents stops every Handles clause that names it
    ''' from compiling.
    ''' </summary>
    Protected WithEvents DismissedNotificationsReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "CALLED BY SECUREFRAMEWORK AS PER VALUE IN SECENV TABLE"

    ''' <summary>
    ''' Protected, so derived forms can reach these items. Renaming one also means renaming every
    ''' Handles clause that refers to it.
    ''' </summary>
    Protected WithEvents MenuTreeToCBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#End Region

#Region "LEAVED OPEN"

    Protected WithEvents ViewTimesheetCalculationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents StaffSummaryByTimesheetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#End Region

#Region "SECURE OPEN AS ASK FOR REASON OR LOG OR DISMISS AND LOG"

    Protected WithEvents StaffWithQualificiationsC001bToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents StaffWithLeaveTemplateC001cToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents ClockTimesByDeptAndRoleC017ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#End Region

    Protected WithEvents tsSiteSpecificReports As ToolStripMenuItem
    Protected WithEvents PrintRostersR013ToolStripMenuItem As ToolStripMenuItem
    Protected WithEvents DailyStaffNotesT003ToolStripMenuItem As ToolStripMenuItem

#Region " Windows Form Designer generated code "

#End Region

End Class
End Namespace
