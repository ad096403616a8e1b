' Menu and event handlers that each build a fresh report form and either pass it to LoadForm or
' call Show on it directly. No handler keeps a reference or touches shared state, so the handlers
' can run in any order and every call yields a separate form instance. Only OpenTravelLog and
' OpenBootReport have Handles clauses; the other handlers have none, so they run only if attached
' to an event some other way.
Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' A new report instance is built on every call and passed straight to LoadForm; nothing
    ''' here keeps or reuses it.
    ''' </summary>
    Private Sub OpenDailyStaffNotes(sender As System.Object, e As System.EventArgs)
        LoadForm(New frmRGDailyStaffNotes())
    End Sub

    Private Sub OpenLeaveRequestEnquiry(sender As System.Object, e As System.EventArgs)
        LoadForm(New frmLeaveRequestEnquiry())
    End Sub

    ''' <summary>
    ''' Shown directly with Show instead of going through LoadForm, so it opens modeless and gets
    ''' none of the handling LoadForm gives the other reports.
    ''' </summary>
    Private Sub ShowEntitlements(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As New clsFormWrappers.frmRGEntitlements
        frm.Show()
    End Sub

    Private Sub OpenHourlyStaffCounts(ByVal sender As Object, ByVal e As EventArgs)
        LoadForm(New clsFormWrappers.frmRGHourlystaffCounts())
    End Sub
    Private Sub ShowHourlyStaffCosts(sender As System.Object, e As System.EventArgs)
        Dim frm As New clsFormWrappers.frmRGHourlyStaffCosts
        frm.Show()
    End Sub

    Private Sub OpenClockOnByDepartmentAndRoleMobile(sender As System.Object, e As System.EventArgs)
        ' The missing argument list still calls the same parameterless constructor that the other
        ' handlers call with empty parentheses.
        LoadForm(New clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly)

    End Sub

    Private Sub OpenAverageHourlyStaffCosts(ByVal sender As Object, ByVal e As EventArgs)
        LoadForm(New clsFormWrappers.frmRGAvgHourlyStaffCosts())

    End Sub

    Private Sub ShowConfirmedDays(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As New WelroDex.clsFormWrappers.frmRGConfirmedDays
        frm.Show()
    End Sub

    Private Sub OpenTimesheetAdjustments(ByVal sender As Object, ByVal e As EventArgs)
        LoadForm(New clsFormWrappers.frmRGTimesheetAdjustments)
    End Sub

    Private Sub OpenPublishedChangesAudit(ByVal sender As Object, ByVal e As EventArgs)
        LoadForm(New frmRGPublishedChangeAuditByEmployee())
    End Sub

    Private Sub ShowTimesheetNotes(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As New frmRGTimesheetNotes
        frm.Show()
    End Sub

    ''' <summary>
    ''' The Handles clause binds this to the Click event of ToolStripMenuItem2, so no separate
    ''' wiring is needed.
    ''' </summary>
    Private Sub OpenTravelLog(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem2.Click
        LoadForm(New frmRGTravelLog)
    End Sub

    Private Sub OpenBootReport(ByVal sender As Object, ByVal e As EventArgs) Handles TheBOOTReportC016ToolStripMenuItem.Click
        LoadForm(New frmRGBOOTReport())
    End Sub

    Private Sub ShowUserAccess(ByVal sender As Object, ByVal e As EventArgs)
        Dim frm As New frmRGUserAccess
        frm.Show()
    End Sub

    Private Sub ShowAbsenteeReport(ByVal sender As Object, ByVal e As EventArgs)
        ' As with the other Show-based handlers, a second click opens a second window rather than
        ' focusing the first.
        Dim frm As New frmRGAbsenteeReport
        frm.Show()
    End Sub

End Class

End Namespace
