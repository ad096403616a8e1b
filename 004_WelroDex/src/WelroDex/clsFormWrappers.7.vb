' Defines small report forms that each reuse a base report form and adjust it only when the form
' loads. Each Load handler builds the report identifier and copies it into BaseReportId. It then
' hides, shows or presets filter controls, and most handlers also set the title and report kind,
' so the inherited logic produces the variant. The wrapper classes share nothing with each other,
' and all state lives in inherited members.
Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGRosterHoursRENNEVEL
        Inherits frmRGRosteredHours
    End Class
    Public Class frmRGViewTimesheetCalcSummary
        Inherits frmRGMultiSiteTimeSheet

        Public Sub FormLoad(sender As Object, e As System.EventArgs) Handles Me.Load
            ' Appends a string-table suffix to whatever identifier the form already holds, so
            ' BaseReportId must be assigned after this line to pick up the combined value.
            ReportID = ReportID & StringTable.StringTable.GetMessageText(1037084)
            BaseReportId = ReportID
            ' Summary view mode is what sets this variant apart from its base timesheet form, and
            ' the shift and note print options are hidden for it.
            Viewmode = eViewMode.Summary
            Me.chkPrintShifts.Visible = False
            chkPrintTSNotes.Visible = False
            ReportTitle = StringTable.StringTable.GetMessageText(1037090)
            BaseReportName = StringTable.StringTable.GetMessageText(1037090)
        End Sub
    End Class

    Public Class frmRGRosterBudgetByPayCategory
        Inherits frmRGMultiSiteTimeSheet

        Public Sub FormLoad(sender As Object, e As System.EventArgs) Handles Me.Load
            ' Unlike the other wrappers, this replaces the identifier outright instead of
            ' appending to the inherited value.
            ReportID = StringTable.StringTable.GetMessageText(598232)
            BaseReportId = ReportID
            Me.chkPrintShifts.Visible = False
            chkPrintTSNotes.Visible = False
            ReportTitle = StringTable.StringTable.GetMessageText(1037146)
            BaseReportName = StringTable.StringTable.GetMessageText(1037146)
            ' Shows the confirmed-days option, which the other timesheet wrapper leaves as
            ' inherited.
            chkUseConfirmedDays.Visible = True
        End Sub

    End Class

    Public Class frmRGPaysManagementReport
        Inherits frmRGManagementReport

        Public Sub FormLoad(sender As Object, e As System.EventArgs) Handles Me.Load
            Me.ReportID = Me.ReportID & StringTable.StringTable.GetMessageText(210454)
            BaseReportId = ReportID

        End Sub

    End Class
    Public Class frmRGBudgetManagementReport
        Inherits frmRGManagementReport

        Public Sub FormLoad(sender As Object, e As System.EventArgs) Handles Me.Load
            Me.ReportID = Me.ReportID & StringTable.StringTable.GetMessageText(1037084)
            BaseReportId = ReportID

            ' For the budget variant, hides the references tab and the incomplete-timesheet and
            ' shift-cost options.
            tpDisplayReferences.Visible = False
            chkIncludeIncompleteTimeS.Visible = False
            chkShowShiftCost.Visible = False

        End Sub
    End Class

    Public Class frmRGStaffWithClockonPassword
        Inherits frmRGStaffList


        Public Sub FormLoad(sender As Object, e As System.EventArgs) Handles Me.Load
            Me.ReportID = Me.ReportID & StringTable.StringTable.GetMessageText(210454)
            BaseReportId = ReportID
            chkPWDOnly.Visible = False
            ' The option is hidden yet checked, so users cannot clear the password-only filter on
            ' this report.
            chkPWDOnly.Checked = True
            Me.tpSelection.TabVisible = False
            Me.tpdatefilters.TabVisible = False
            ReportTitle = StringTable.StringTable.GetMessageText(1037218)
            BaseReportName = StringTable.StringTable.GetMessageText(1037218)
            Me.ReportType = frmRGStaffList.eReportType.ClockOnPwd
        End Sub
    End Class

    Public Class frmRGStaffWithQualifications
        Inherits frmRGStaffList

        Public Sub FormLoad(sender As Object, e As System.EventArgs) Handles Me.Load
            Me.ReportID = Me.ReportID & StringTable.StringTable.GetMessageText(1037084)
            BaseReportId = ReportID
            chkPWDOnly.Visible = False
            ' Here the same option is hidden and cleared, and non-payroll staff start out
            ' included.
            chkPWDOnly.Checked = False
            chkNonPayrollStaff.Checked = True
            tpSelection.TabVisible = True
            ReportTitle = StringTable.StringTable.GetMessageText(1037278)
            ' Copies ReportTitle after it is set, so both names come from a single string-table
            ' lookup.
            BaseReportName = ReportTitle
            Me.ReportType = frmRGStaffList.eReportType.Qualifications
        End Sub

    End Class


    Partial Public Class frmRGStaffWithLeaveTemplate
        Inherits frmRGStaffList

        Public Sub New()
        End Sub
    End Class

End Class
End Namespace
