' An admin form whose buttons launch maintenance tasks, with some buttons shown only to system
' engineers or only when the site's portal applies. One task runs BulkSend inside a modal progress
' dialog to push holidays, availability, leave roles and accrual codes to Sportal. Another walks
' every timesheet period from the first timesheet date up to today, rebuilding the staff list and
' re-writing each period's submitted data. Both read RosterHelpers.CurrentStaff, which the period
' loop overwrites on every pass.
Imports WelroDex.Cloud.Session

Imports WelroDex.StaffVB.clStaff
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports MessageDialogs
Imports Helpers2
Imports App

Namespace WelroDex
Public Class frmAdmin
    Inherits System.Windows.Forms.Form

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        MessageBoxCompat.ShowMessage(Me, "Empty at the moment", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub frmAdmin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SkinModule.SkinFormAndFitScreen(Me, True)
        Button1.Visible = Access.LoggedInAsSystemEngineer()
        ' The refresh button appears only when the site's Sportal portal reports as live.
        ButRefreshSportal.Visible = SitePortalIsLive(SiteCodeForSportal())
        Button3.Visible = Access.LoggedInAsSystemEngineer()
        btnReviewPortalLeaveEmails.Visible = SiteUsingPortal(modSession.Username)
    End Sub

    Private Sub ButRefreshSportal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButRefreshSportal.Click
        Dim f As Form

        Me.Cursor = Cursors.WaitCursor
        ' ProgressDlg runs BulkSend. ShowDialog blocks until it finishes, so the cursor reset and
        ' the confirmation come only after the dialog closes.
        f = New ProgressDlg(("Bulk sending sportal data"), AddressOf BulkSend, True)
        SkinModule.SkinFormAndFitScreen(f, True)
        f.ShowDialog()
        Me.Cursor = Cursors.Default

        MessageBoxCompat.ShowMessage(Me, "Bulk data has been refreshed to Sportal", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    ''' <summary>
    ''' Sends four data sets in a fixed order, each using the current site code. Availability also
    ''' uses the staff currently in RosterHelpers.CurrentStaff.
    ''' </summary>
    Sub BulkSend()
        Send_PublicHolidaysToSportal(SiteCodeForSportal, False)
        Send_AvailabilityToSportal(SiteCodeForSportal, Avail, "", False, RosterHelpers.CurrentStaff, True)
        Send_LeaveRolesToSportal(Me, SiteCodeForSportal, False)
        Send_AccrualCodesToSportal(Me, SiteCodeForSportal, False)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim ff As Date, dt As Date
        Dim StaffL As ObsaTo.Core.StaffList
        Dim FNgp As clSubmitted
        Dim ss As clStaffExt
        Dim CurStts As Int32
        Dim i As Long


        'Our starting point is the first fortnightly to the last
        ff = SiteSettings.StartDateOfFirstTimesheet
        ' Sets the step in days. With fortnightly timesheets and 30 days elapsed, i takes the
        ' values 0, 14 and 28, giving three periods.
        CurStts = 7
        If GarviDex.FortnightlyTimesheet Then
            CurStts = 14
        End If

        ' DateDiff counts whole days from the first timesheet to now, and the upper bound is
        ' inclusive.
        For i = 0 To DateDiff(DateInterval.Day, ff, Now) Step CurStts
            dt = ff.AddDays(i)
            Me.Text = "" & dt.ToString("")
            ' DoEvents lets the title bar repaint and show progress during this long loop.
            Application.DoEvents()

            If dt > Now Then Exit For

            Groups.GetPayGroupAt(dt)                       'Groups at time, not effective date

            ss = Nothing
            StaffL = New ObsaTo.Core.StaffList
            ReadStaff(Me, gbUsingSiteLevelDepartments, False, modSession.Username, RosterHelpers.CurrentStaff, Nothing, StaffL, False, False, False, True, False, False, True, ss, False)

            ' Replaces the shared CurrentStaff on every period, so it holds the last period's
            ' staff after the loop ends.
            RosterHelpers.CurrentStaff = ConvertToclStaffForPrinting(StaffL)

            FNgp = New clSubmitted
            ' A period is re-written only when reading its submitted data returns True.
            If ReadSubmitted(Nothing, modSession.Username, dt, RosterHelpers.CurrentStaff, Nothing, Nothing, FNgp, True, False, True) Then
                WriteSubmitted(Nothing, modSession.Username, dt, RosterHelpers.CurrentStaff, FNgp, False, Nothing, Nothing, True, True, True)
            End If
        Next

        MessageBoxCompat.ShowMessage(Me, "", MsgBoxStyle.OkOnly, Nothing)
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim frm As New frmSales
        frm.Show()
    End Sub

    Private Sub btnMaintainStaffEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMaintainStaffEmail.Click
        Dim frm As New frmEmailRosters
        frm.Text = "Maintenance"
        ' Opened with this form as its owner, unlike the other child forms.
        frm.Show(Me)
    End Sub

    Private Sub btnReviewPortalLeaveEmails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReviewPortalLeaveEmails.Click
        Dim frm As New frmLeaveRequestEnquiry
        frm.Show()
    End Sub

    Private Sub btnFixDepts_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFixDepts.Click
        DoCleanup()
    End Sub
End Class
End Namespace
