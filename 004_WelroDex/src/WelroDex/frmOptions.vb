' Shows and saves per-location and per-user options for timesheet summaries, sorting, onboarding
' and payroll printing. Me_Shown loads the user settings into locUser and linkedUser and the
' location options into LocOpts, then copies them onto the checkboxes. btnOK_Click reverses that
' mapping, saving LocOpts locally and to the server before writing the user settings. If the user
' settings cannot be read, the form closes before OK can use linkedUser.
Imports WelroDex.Cloud.Session

Namespace WelroDex
Public Class frmOptions

    ''' <summary>
    ''' Filled by ReadUserSettingsAPI2_0 and handed back to WriteUserSettingsAPI2_0 on OK; this form
    ''' edits only linkedUser's fields.
    ''' </summary>
    Dim locUser As ObsaTo.Core.UserSettings
    Dim linkedUser As ObsaTo.Core.UserSettings

    Sub New()
        MyBase.New()
        InitializeComponent()

    End Sub

    Private Sub Me_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown

        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Return
        End If

        If Not ReadUserSettingsAPI2_0(Me, Username, locUser, linkedUser, True, False) Then
            Close()
            Return
        End If

        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            chkByStaffCode.Visible = True
        End If

        ReadLocOpts(Me, "", "")

        chkEnableOnboarding.Checked = linkedUser.EnableOnboarding

        chkByStaffCode.Checked = LocOpts.Control.PrintByPayrollCode

        ' The stored flag is inverted while a capture is in progress, and btnOK_Click applies the
        ' same inversion, so saving without changes keeps the stored value.
        chkHideEmptyTSCols.Checked = If(AppSettings.ControlHelpers.CaptureInProgress, Not LocOpts.Control.HideEmptyTSCols, LocOpts.Control.HideEmptyTSCols)

        chkDollarsOnTSSummary.Checked = GlobalSettings.DollarsOnTSSummary

        If UsingXero(False) OrElse UsingXero(True) Then
            Me.chkHrsAndCodesOnSummary.Text = "Show Number of Hours on Timesheets Summary and Roster"
        End If

        chkHrsAndCodesOnSummary.Checked = GlobalSettings.HrsAndCodesOnTSSummary

        chkShowPayGroupsOnTSSummary.Checked = GlobalSettings.PayGroupOnTSSummary
        chkMinHoursOnTS.Checked = GlobalSettings.MinimumHoursOnTSSummary

        ' When MYOB or Parallel already costs by role, the checkbox is hidden and left unread, and
        ' btnOK_Click keeps the global value instead.
        If GlobalSettings.MYOB.ByRole OrElse GlobalSettings.Parallel.ByRole Then
            chkJobCostByRole.Visible = False
        Else
            chkJobCostByRole.Checked = GlobalSettings.JobCostByRole
        End If

        gchkSortFirst(False) = LocOpts.ShowSurnameLast

        ' Sorting timesheets by first name applies only when surnames are shown last, so otherwise
        ' it loads as unchecked.
        chkTimeSort.Checked = If(LocOpts.ShowSurnameLast, LocOpts.SortTimesheetsbyFirst, False)

        btnUpdateStaffPortal.Visible = (Not (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau)) AndAlso (SiteUsingPortal(Username))

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub

    Protected Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Reloads LocOpts before applying the checkboxes, so fields this form does not edit are
        ' written back as just loaded.
        ReadLocOpts(Me, "", "")

        LocOpts.Control.PrintByPayrollCode = chkByStaffCode.Checked

        LocOpts.Control.HideEmptyTSCols = If(AppSettings.ControlHelpers.CaptureInProgress, Not chkHideEmptyTSCols.Checked, chkHideEmptyTSCols.Checked)

        LocOpts.ShowSurnameLast = gchkSortFirst(False)
        LocOpts.SortTimesheetsbyFirst = If(gchkSortFirst(False), chkTimeSort.Checked, False)

        WriteLocOpts(Me)
        UploadLocOptsToServer(Me)

        linkedUser.EnableOnboarding = chkEnableOnboarding.Checked

        linkedUser.DollarsOnTSSummary = chkDollarsOnTSSummary.Checked
        linkedUser.HrsAndCodesOnTSSummary = chkHrsAndCodesOnSummary.Checked
        linkedUser.PayGroupOnTSSummary = chkShowPayGroupsOnTSSummary.Checked
        linkedUser.MinimumHoursOnTSSummary = chkMinHoursOnTS.Checked

        linkedUser.JobCostByRole = If(GlobalSettings.MYOB.ByRole OrElse GlobalSettings.Parallel.ByRole, GlobalSettings.JobCostByRole, chkJobCostByRole.Checked)

        WriteUserSettingsAPI2_0(Me, Username, locUser, linkedUser, True, False)

        Close()

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Keeps the rule that chkTimeSort can be checked only while gchkSortFirst is on.
    ''' </summary>
    Private Sub gchkSortFirst_CheckedChanged(sender As Object, e As EventArgs) Handles gchkSortFirst.CheckedChanged
        If Not gchkSortFirst(False) Then
            chkTimeSort.Checked = False
        End If
    End Sub

    Private Sub btnUpdateStaffPortal_Click(sender As Object, e As EventArgs) Handles btnUpdateStaffPortal.Click
        ' This local shadows the locUser field. The lambda captures it along with errMsg and
        ' success, which the send call sets and which are checked once ShowDialog returns.
        Dim locUser As String = Username
        Dim errMsg As String = ""
        Dim success As Boolean = False

        Dim feedbackDlg As ProgressDlg
        feedbackDlg = New ProgressDlg("Updating Staff Portal", Sub()
                                                                   success = Send_UpdateStaffForSportal(locUser, errMsg)
                                                               End Sub,
                                       False)
        Helpers2.SkinModule.SkinFormAndFitScreen(feedbackDlg, True)
        feedbackDlg.ShowDialog(Me)
        If success Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Your Staff Portal should be reflect changes soon ...", MsgBoxStyle.OkOnly, Nothing)
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, errMsg, MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub
End Class
End Namespace
