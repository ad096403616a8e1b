' Fills the portal setup form from the selected staff member's site record. `LoadInfo` first
' checks the security table and stops early if it has no rows. Otherwise it reads a
' `cls_WlCustomerSitesList` and copies its settings into checkboxes, radio pairs, text boxes and
' panel visibility. It then counts the existing admins to decide whether to offer admin setup, and
' finally calls three helpers that refresh the email grid and the mobile-app fields. Most flags
' are stored as strings and compared with resource string 12138, or sometimes 12132.
Option Explicit On
Imports MessageDialogs
Imports Support.LateBinding
Imports WelroDex.modSportal

Namespace WelroDex
Partial Public Class frmPortalSetup
    Inherits Form

    Sub LoadInfo()

        ' The security lookup query is built from resource strings plus the selected staff name,
        ' quoted by `Squote`.
        Dim securitytbl As DataTable = Get_SportalTable(StringResources2.StringTable.GetMessageText(726120) & LookupResourceString(89064) & _nameFormatter.Squote(_selectedStaffName))
        ' A null or empty table stops the load: a message is shown and the form is closed. No
        ' other field is filled and `_isSetupComplete` stays unchanged.
        If securitytbl Is Nothing OrElse securitytbl.Rows.Count = 0 Then

            MessageBoxCompat.ShowMessage(Me, LookupResourceString(732614), MsgBoxStyle.OkOnly, Nothing)
            Me.Close()

            Exit Sub
        End If

        Dim sqlConn As clsSqlConnection = VbInteropHelpers.CreateSqlConnection()
        ' The site record is tied to this connection and read by staff name. Every later field
        ' comes from what `DoRead` loads here.
        _customerSitesList = New cls_WlCustomerSitesList(GetSqlConnection(sqlConn), "", "", False)
        _customerSitesList.DoRead(_selectedStaffName)

        If _customerSitesList.SiteIsLive = LookupResourceString(12138) Then
            lblSiteName.Text = LookupResourceString(705228)
        Else
            lblSiteName.Text = LookupResourceString(732730)
        End If

        ' This default is overwritten further down, once the admin count decides which radio
        ' button applies.
        rd_No_setup_Admin_now.Checked = True

        chkStaffShiftSwapRequests(False) = modSportal_SharedClasses.YNToBool(_customerSitesList.EnableShiftSwapForStaff)
        chkUpdateRosterforShiftSwap.Checked = modSportal_SharedClasses.YNToBool(CStr(_customerSitesList.UpdateRosterOnShiftSwap))

        txtEmailEmpSwapRequestTo.Text = _customerSitesList.EmailSwapRequestTo
        txtPushEmpSwapRequestTo.Text = CStr(_customerSitesList.PushSwapRequestsTo)

        ' If there is neither an email nor a push target for swap requests, the flag set from
        ' `EnableShiftSwapForStaff` above is forced off.
        If _customerSitesList.EmailSwapRequestTo = "" AndAlso _customerSitesList.PushSwapRequestsTo = "" Then
            chkStaffShiftSwapRequests(False) = False
        End If

        Dim lateClockSettings As cls_WlCustomerSitesList.cls_LateClockSettings
        Try
            ' Bad or unreadable JSON is not an error here. It falls back to a default
            ' `cls_LateClockSettings`, so every later field reads that object's default values.
            lateClockSettings = ObsaTo.Core.JSONDeserialise(_customerSitesList.LateClockSettingsJSON, GetType(cls_WlCustomerSitesList.cls_LateClockSettings))
        Catch ex As Exception
            lateClockSettings = New cls_WlCustomerSitesList.cls_LateClockSettings()
        End Try

        ' The control is cleared while disabled and then re-enabled before its real value is
        ' assigned. Its final state therefore comes only from the late-clock settings.
        chkEnableClockAlerts.Enabled = False
        chkEnableClockAlerts(False) = False
        chkEnableClockAlerts.Enabled = True
        ' The master alert box is on if either check is on. For example, CheckClockIn True with
        ' CheckClockOut False gives True.
        chkEnableClockAlerts(False) = lateClockSettings.CheckClockIn OrElse lateClockSettings.CheckClockOut
        chkCheckClockins(False) = lateClockSettings.CheckClockIn
        chkCheckClockouts(False) = lateClockSettings.CheckClockOut
        updClockInTolerance.Value = lateClockSettings.ClockInMinutesDiff
        updClockOutTolerance.Value = lateClockSettings.ClockOutMinutesDiff
        txtLateClockEmailTo.Text = lateClockSettings.EmailAlertsTo
        txtLateClockPushTo.Text = lateClockSettings.PushAlertsTo
        ' Unlike the fields around it, this value comes from the global user settings, not from
        ' the site record.
        chkSendNotificationToEmp.Checked = _globalUserSettings.Portal.LateClkAlert.PNtoEmp

        With _customerSitesList

            ' The main and "Exp" radio groups are kept in step. The roster panel and the
            ' complete-roster checkbox are shown only when rosters are enabled.
            If .RosterEnabled = LookupResourceString(12138) Then
                rd_Yes_Roster.Checked = True
                rd_No_Roster.Checked = False
                rdExp_YesRosters.Checked = True
                rdExp_NoRosters.Checked = False
                Roster_Div.Visible = True
                chkexp_showcomplete.Visible = True
            Else
                rd_Yes_Roster.Checked = False
                rd_No_Roster.Checked = True
                rdExp_YesRosters.Checked = False
                rdExp_NoRosters.Checked = True
                chkexp_showcomplete.Visible = False
                Roster_Div.Visible = False
            End If

            chkViewCompleteRoster.Checked = .AllowViewCompleteRoster = LookupResourceString(12138)
            chkexp_showcomplete.Checked = chkViewCompleteRoster.Checked
            chkBackDateLeave.Checked = .AllowBackDatedLeave = LookupResourceString(12138)
            chkViewUnpublished.Checked = .AllowViewingOfUnpublishedRoster = LookupResourceString(12138)
            ' Index 0 is chosen only when the value equals resource 12132. Any other value,
            ' including empty, selects index 1.
            cmbFormatOfName.SelectedIndex = If(.RosterPrintSurnameFirst = LookupResourceString(12132), 0, 1)

            ' This is always checked, whatever the record holds.
            chkEmailStaffLeave.Checked = True
            chkEmailAdminLeave.Checked = .EmailLeaveRequestToAdmin = LookupResourceString(12138)

            txtAdminEmailsForLeave.Text = .EmailToReceiveLeaveRequests
            txtWorkdayLength.Text = .LengthOfDayHours
            ChkDeptEmails.Checked = .UseDeptLevelEmails = LookupResourceString(12138)
            txtSiteName.Text = .SiteName

            ' The start time is set only when the value is non-empty and differs from resource
            ' 67500. Otherwise the picker keeps its current value.
            If .DayStartsAt <> "" And .DayStartsAt <> StringResources2.StringTable.GetMessageText(67500) Then
                txtStartOfWorkday.Value = CDate(.DayStartsAt)
            End If

            rdyesactivate.Checked = .SiteIsLive = StringResources2.StringTable.GetMessageText(12138)
            updMaxLeaveCountForDay.Value = .MaxLeaveCountForDay
            chkAllowLVIntoPubRoster.Checked = .AllowLeaveRequestsIntoPublishedRoster = StringResources2.StringTable.GetMessageText(12138)
            Email_Admin_For_Requests_Div.Visible = chkEmailAdminLeave.Checked

            ' `ShowLeaveCalFor` drives two checkbox pairs. A value matching neither resource
            ' string leaves all four boxes unchecked.
            chkExpShowNames.Checked = .ShowLeaveCalFor = StringResources2.StringTable.GetMessageText(346128)
            chkShowOtherNames.Checked = .ShowLeaveCalFor = StringResources2.StringTable.GetMessageText(346128)
            chkEXPSupressnames.Checked = .ShowLeaveCalFor = LookupResourceString(732770)
            chkShowOtherCounts.Checked = .ShowLeaveCalFor = StringResources2.StringTable.GetMessageText(732770)

            showothersx.Visible = .LeaveBookingEnabled = StringResources2.StringTable.GetMessageText(12138)

            If .LeaveBookingEnabled = LookupResourceString(12138) Then
                rd_Yes_Allowleave.Checked = True
                rd_No_Allowleave.Checked = False
                rdExp_NoLeave.Checked = False
                rdExp_YesLeave.Checked = True
                Leave_Div.Visible = True
            Else
                rd_Yes_Allowleave.Checked = False
                rd_No_Allowleave.Checked = True
                rdExp_NoLeave.Checked = True
                rdExp_YesLeave.Checked = False
                Leave_Div.Visible = False
            End If

            ' The availability radios in both groups are set from one flag, the same way as the
            ' roster and leave pairs above.
            If .AllowAvailability = StringResources2.StringTable.GetMessageText(12138) Then
                rd_Yes_Unavailability.Checked = True
                rd_No_Unavailability.Checked = False
                rdExp_NoAvailability.Checked = False
                rdExp_YesAvailability.Checked = True
            Else
                rdExp_NoAvailability.Checked = True
                rdExp_YesAvailability.Checked = False
                rd_Yes_Unavailability.Checked = False
                rd_No_Unavailability.Checked = True
            End If

            chkDoNotAllowManualClockin.Checked = .DoNotAllowManualClockin = LookupResourceString(12138)
            chkAllowBlankLocOnManualClock.Checked = .AllowBlankLocOnManualClock = StringResources2.StringTable.GetMessageText(12138)
            txtMobileappDeptPromptText.Text = .MobileAppDeptPromptText.ToString()
            txtMobileappRolePromptText.Text = .MobileAppRolePromptText.ToString()
            chkShowClocktimesOnApp.Checked = .ShowClockTimesOnApp = LookupResourceString(12138)
            chkShowPaidtimesOnApp.Checked = .ShowPaidTimesOnApp = StringResources2.StringTable.GetMessageText(12138)
            chkAllowPrivateTravelRecording.Checked = .EnableLogBook = LookupResourceString(12138)

            Dim adminCount As Integer = 0

            ' The admins are fetched twice, with the flag False and then True. A null table counts
            ' as zero rows.
            Dim dtbAdmins As DataTable = CurrentAdminsList(_customerSitesList.SiteCode, False)

            Dim dtbAdminAdmins As DataTable = CurrentAdminsList(_customerSitesList.SiteCode, True)

            adminCount = If(dtbAdmins IsNot Nothing, dtbAdmins.Rows.Count, 0)

            ' The total adds both lists. For example, 2 rows plus 1 row gives 3, and "3" is placed
            ' between the two resource strings in the count label.
            Dim maxNoAdmins As Integer = If(dtbAdminAdmins IsNot Nothing, dtbAdminAdmins.Rows.Count, 0) + adminCount

            CurrentAdminCountDiv.Visible = maxNoAdmins <> 0

            Dim adminText As String = ""

            ' With no admins at all, the form selects the option to set up an admin now and shows
            ' the skip hint. With one or more, it selects the option not to and reports the count.
            If maxNoAdmins = 0 Then
                Admin_Entry_NonStaff_Div.Visible = False
                rd_Yes_Setup_Admin_Now.Checked = True
                rd_No_setup_Admin_now.Checked = False
                Admin_Selectionlist_Div.Visible = False
                Admin_Entry_NonStaff_Div.Visible = False
                adminText = LookupResourceString(732876)
                lblSkipSetup.Visible = True
                Admin_Selectionlist_Div.Visible = False
            Else
                rd_Yes_Setup_Admin_Now.Checked = False
                rd_No_setup_Admin_now.Checked = True
                adminText = LookupResourceString(732786) & maxNoAdmins.ToString() & StringResources2.StringTable.GetMessageText(732830)
                lblNoNeedSetup.Visible = True
                lblSkipSetup.Visible = False
                Admin_Details_Div.Visible = True
            End If

            CurrentAdminCountDiv.Text = adminText

            LoadStaffList_ForAdminSelection()

            ' This second branch on the same count runs after the staff list for admin selection
            ' is loaded. It sets the admin-entry controls: when admins exist, the staff-member
            ' option is preselected and the name and email boxes are emptied.
            If maxNoAdmins > 0 Then
                Admin_Access_Now_Div.Visible = False
                rd_Staffmember_Asadmin.Checked = True
                txtAdminStaffName.Text = ""
                txtemailaddressforadmin.Text = ""
            Else
                Admin_Access_Now_Div.Visible = True
                rd_Yes_Setup_Admin_Now.Checked = True
                rd_Staffmember_Asadmin.Enabled = True
                rd_NON_Staffmember_Asadmin.Enabled = True
                rd_Staffmember_Asadmin.Checked = False
                rd_NON_Staffmember_Asadmin.Checked = False
                Admin_Details_Div.Visible = False
                Admin_Entry_NonStaff_Div.Visible = False
            End If

            chkMultipleAuthDailyStf.Checked = .UseDeptLevelEmailsForNotes = LookupResourceString(12138)
            rdYesStaffNotes.Checked = .AllowStaffNotesToEmployer = StringResources2.StringTable.GetMessageText(12138)
            ' Yes and No are compared with different resource strings. A value matching neither
            ' leaves both radio buttons unchecked.
            rdNoStaffNotes.Checked = .AllowStaffNotesToEmployer = LookupResourceString(12132)

            txtAdminStaffnotes.Text = CStr(.StaffNotesToEmployerEmail)

            chkEmailStaffNotes.Checked = .EmailStaffNotesToEmployer = LookupResourceString(12138)

            StaffNotes_Div.Visible = rdYesStaffNotes.Checked
            ' The email section appears only when staff notes are allowed and emailing them is
            ' also ticked.
            EmailStaffNotes_Div.Visible = rdYesStaffNotes.Checked And chkEmailStaffNotes.Checked

            ' Any error while assigning the timezone is ignored, so the combo keeps its previous
            ' text.
            Try
                cmbTimzezones.Text = .SiteTimeOffsetID
            Catch ex As Exception
            End Try

            chkBatchLeaveEmails.Checked = .DelayLeaveRequestNotifications = LookupResourceString(12138)

            ' The delay date is applied only when its string form is non-empty and converts to a
            ' date. Conversion errors are ignored.
            If Not String.IsNullOrEmpty(.DelayLeaveRequestEmailingUntil.ToString()) Then
                Try
                    c1indleavedelay.Text = CDate(.DelayLeaveRequestEmailingUntil.ToString())
                Catch ex As Exception
                End Try
            End If

            ' This is set only after every site field above has been populated.
            _isSetupComplete = True

        End With

        ' These run after the `With` block so that they see the control states just assigned.
        LoadGrdEmailDetails()
        ShowHideMobileAppFields()
        EnableDisableMobileAppCheckbox()

    End Sub

End Class
End Namespace
