' Saves the portal setup wizard's choices in a fixed order. First a staff update is sent to the
' portal, and the form's controls are copied into the customer site record, which is then stored.
' Next, depending on the chosen admin option, it creates, updates or removes the portal logins and
' the site-to-staff links for one outside administrator or for every row of the staff grid. Last,
' it runs a server-side SQL command, writes the portal user settings and moves the wizard to its
' finished tab. A shared helper mails new logins their welcome, and the steps are ordered so that
' the later ones read the site values that were stored earlier.
Imports ObsaTo

Namespace WelroDex
    Partial Public Class frmPortalSetup
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The whole save runs as one pass inside a Try. If an exception is thrown partway, the
        ''' steps already done stay stored, and the Catch shows only one generic message. Each early
        ''' exit (blank site name, failed link mirror, server changes disabled) resets the cursor
        ''' itself.
        ''' </summary>
        Sub SaveInfo()

            Dim oSite As cls_WlCustomerSitesList
            Dim oSiteStaff As cls_SiteStaffLink
            Dim oStaff As clPortalLoginRec
            Dim intMaxLeavePerDay As Integer
            Dim strLateClkAlert As String
            Dim strSQL As String
            Dim blnPNtoEmp As Boolean
            Dim strDoneMsg As String
            Dim oStaffBFS As clPortalLoginRec
            Dim strStfEmailBfrSave As String
            Dim strSurname As String
            Dim strFirstName As String
            Dim intColAdmin As Integer
            Dim intColStaffCode As Integer
            Dim strStaffCode As String
            Dim strStaffEmail As String
            Dim intColEmail As Integer
            Dim intColSurname As Integer
            Dim intColFirstName As Integer
            Dim intLastRow As Integer
            Dim intRow As Integer
            Dim blnRemoteAccess As Boolean
            Dim strBlankStaffID As String
            Dim blnRemoteAccessOther As Boolean
            Dim strStaffID As String
            Dim strErr As String

            Try

                ' The wait cursor is set first, and every exit path below sets it back by hand,
                ' because no Finally block restores it.
                Cursor = Cursors.WaitCursor

                strErr = ""
                ' A failed staff update only shows its error text. The save carries on regardless.
                If Not modSportal.Send_UpdateStaffForSportal(_selectedStaffName, strErr) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, strErr, MsgBoxStyle.OkOnly, Nothing)
                End If

                oSite = _customerSitesList
                oSiteStaff = New cls_SiteStaffLink
                oStaff = New clPortalLoginRec

                With oSite

                    ' The roster flag is taken from the Advanced or the Express radio group,
                    ' whichever mode is checked. If neither mode is checked, the site keeps its
                    ' current value. Flags throughout are stored as the strings "-1" and "0",
                    ' matching the integer values of VB's True and False.
                    If rdAdvanced.Checked Then
                        .RosterEnabled = If(rd_Yes_Roster.Checked, "-1", "0")
                    ElseIf rdExpress.Checked Then
                        .RosterEnabled = If(rdExp_YesRosters.Checked, "-1", "0")
                    End If

                    If chkBackDateLeave.Checked Then
                        .AllowBackDatedLeave = "-1"
                    Else
                        .AllowBackDatedLeave = "0"
                    End If

                    .AllowViewCompleteRoster = If(chkViewCompleteRoster.Checked, "-1", "0")
                    .AllowViewingOfUnpublishedRoster = If(chkViewUnpublished.Checked, "-1", "0")
                    ' The first entry in the name-format list stores "0", and any other selection
                    ' stores "-1".
                    .RosterPrintSurnameFirst = If(cmbFormatOfName.SelectedIndex = 0, "0", "-1")
                    ' This flag is always stored as "-1", whatever the controls show.
                    .EmailStaffOnLeaveChanges = "-1"
                    .EmailLeaveRequestToAdmin = If(chkEmailAdminLeave.Checked, "-1", "0")
                    .EmailToReceiveLeaveRequests = txtAdminEmailsForLeave.Text

                    ' Text that is empty, non-numeric or longer than 24 characters is replaced in
                    ' the text box with a string-table default. The stored day length and the text
                    ' the user sees therefore always agree.
                    If Not (IsNumeric(txtworkdaylength.Text) And Len(txtworkdaylength.Text) > 0 And Len(txtworkdaylength.Text) <= 24) Then
                        txtworkdaylength.Text = StringTable.GetMessageText(50710)
                    End If

                    .LengthOfDayHours = txtworkdaylength.Text
                    ' The start time is stored as text: two-digit day, abbreviated month name,
                    ' four-digit year and 24-hour time. The month name follows the current
                    ' culture.
                    .DayStartsAt = txtstartofworkday.Value.ToString("dd MMM yyyy HH:mm:ss")
                    .UseDeptLevelEmails = If(ChkDeptEmails.Checked, "-1", "0")

                    ' A blank site name stops the save here, before DoUpdate, so none of the site
                    ' fields reach the store. The portal staff update above has already been sent
                    ' by then.
                    If txtSiteName.Text = "" Then
                        Cursor = Cursors.Default
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.GetMessageText(738616), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If

                    .SiteName = txtSiteName.Text
                    .SiteIsLive = If(rdYesActivate.Checked, "-1", "0")

                    ' Leave booking follows the same mode rule as the roster flag: with neither
                    ' mode checked, the stored value is left as it was.
                    If rdAdvanced.Checked Then
                        .LeaveBookingEnabled = If(rd_Yes_Allowleave.Checked, "-1", "0")
                    ElseIf rdExpress.Checked Then
                        .LeaveBookingEnabled = If(rdExp_YesLeave.Checked, "-1", "0")
                    End If

                    .AllowLeaveRequestsIntoPublishedRoster = If(chkAllowLVIntoPubRoster.Checked, "-1", "0")
                    .AllowAvailability = If(rd_Yes_Unavailability.Checked, "-1", "0")

                    ' The three assignments run in order, and the last matching one wins. For
                    ' example, with both a names box and a counts box ticked, the counts text is
                    ' stored.
                    .ShowLeaveCalFor = StringTable.GetMessageText(50836)
                    If chkEXPShowNames.Checked Or chkShowOtherNames.Checked Then
                        .ShowLeaveCalFor = StringTable.GetMessageText(346128)
                    End If
                    If chkEXPSupressnames.Checked Or chkShowOtherCounts.Checked Then
                        .ShowLeaveCalFor = StringTable.GetMessageText(732770)
                    End If

                    .WhoChanged = _comodFiles.Access.UserName
                    .WhenChanged = Now

                    ' With nothing selected in the time-zone list, the stored offset is kept.
                    If cmbTimzezones.SelectedIndex >= 0 Then
                        .SiteTimeOffsetID = cmbTimzezones.SelectedItem
                    End If

                    .DelayLeaveRequestNotifications = If(chkBatchLeaveEmails.Checked, "-1", "0")
                    ' The emailing delay is a fixed two seconds, whatever the batching checkbox
                    ' says.
                    .DelayLeaveRequestEmailingUntil = TimeSpan.FromSeconds(2.0)

                    intMaxLeavePerDay = 0
                    If rdExpress.Checked Then
                        intMaxLeavePerDay = CInt(updMaxLeavePerDay.Value)
                    Else
                        intMaxLeavePerDay = CInt(updMaxLeavePerDay.Value)
                    End If
                    ' Negative spinner values are clamped to zero before they are stored.
                    If intMaxLeavePerDay < 0 Then intMaxLeavePerDay = 0
                    .MaxLeaveCountForDay = intMaxLeavePerDay

                    .DoNotAllowManualClockin = If(chkDoNotAllowManualClockin.Checked, "-1", "0")
                    .AllowBlankLocOnManualClock = If(chkAllowBlankLocOnManualClock.Checked, "-1", "0")

                    ' A blank or whitespace-only prompt falls back to a string-table default. Any
                    ' other text is stored untrimmed.
                    If Trim(txtMobileappDeptPromptText.Text) = "" Then
                        .MobileappDeptPromptText = StringTable.GetMessageText(738694)
                    Else
                        .MobileappDeptPromptText = txtMobileappDeptPromptText.Text
                    End If

                    If Trim(txtMobileappRolePromptText.Text) = "" Then
                        .MobileappRolePromptText = StringTable.GetMessageText(50880)
                    Else
                        .MobileappRolePromptText = txtMobileappRolePromptText.Text
                    End If

                    .ShowClockTimesOnApp = If(chkShowClocktimesOnApp.Checked, "-1", "0")
                    .ShowPaidTimesOnApp = If(chkShowPaidtimesOnApp.Checked, "-1", "0")
                    .EnableLogBook = If(chkAllowPrivateTravelRecording.Checked, "-1", "0")
                    .UseDeptLevelEmailsForNotes = If(chkMultipleAuthDailyStf.Checked, "-1", "0")
                    .AllowStaffNotesToEmployer = If(rdYesStaffNotes.Checked, "-1", "0")
                    .EmailStaffNotesToEmployer = If(chkEmailStaffNotes.Checked, "-1", "0")
                    .StaffNotesToEmployerEmail = txtAdminStaffnotes.Text
                    ' These two shift-swap fields are converted with BoolToYN rather than the
                    ' "-1"/"0" pattern used elsewhere.
                    .UpdateRosterOnShiftSwap = modSportal_SharedClasses.BoolToYN(chkUpdateRosterforShiftSwap.Checked)
                    .EnableShiftSwapForStaff = modSportal_SharedClasses.BoolToYN(chkStaffShiftSwapRequests(False))
                    .EmailSwapRequestTo = txtEmailEmpSwapRequestTo.Text.Trim
                    .PushSwapRequestsTo = Trim(txtPushEmpSwapRequestTo.Text)

                    ' Shift swapping is switched off when there is neither an email recipient nor
                    ' a push recipient, even if its checkbox is ticked. Both values were trimmed,
                    ' so whitespace alone counts as empty.
                    If .EmailSwapRequestTo = "" AndAlso .PushSwapRequestsTo = "" Then
                        .EnableShiftSwapForStaff = "0"
                    End If

                    ' The late-clock options are gathered into one settings object and serialised
                    ' to JSON, which is stored in a single site field. The tolerance spinners are
                    ' converted to whole minutes with CInt, which rounds.
                    strLateClkAlert = SerialiseToJson(New cls_WlCustomerSitesList.cls_LateClockSettings() With {
                                            .CheckClockIn = chkCheckClockins(False),
                                            .CheckClockOut = chkCheckClockouts(False),
                                            .ClockInMinutesDiff = CInt(updClockInTolerance.Value),
                                            .ClockOutMinutesDiff = CInt(updClockOutTolerance.Value),
                                            .EmailAlertsTo = Trim(txtLateClockEmailTo.Text),
                                            .PushAlertsTo = Trim(txtLateClockPushTo.Text)
                                        }, New String() {})

                    .LateClockSettingsJson = strLateClkAlert

                    ' The site is written as an edit only after every field is set. The live-site
                    ' check and the settings conversion further down read these values.
                    oSite.DoUpdate(clsDbUpdate.UpdateTypes.Edit)

                End With

                UpdateSiteEditEmailAuthPeople()

                UpdateSiteEditEmailStaffNotesPeople()

                ' Admin accounts are handled only when the "set up now" option is chosen. One
                ' branch handles a single person outside the staff list; the other walks the staff
                ' grid.
                If rd_Yes_Setup_Admin_Now.Checked Then

                    If rd_NON_Staffmember_Asadmin.Checked Then

                        oStaffBFS = oStaff

                        ' A login is created only when none exists for the admin's email. An
                        ' existing login is reused as it is found.
                        If Not oStaffBFS.ReadByEmail(txtemailaddressforadmin.Text, "") Then

                            strSurname = Trim(txtAdminStaffName.Text)
                            strFirstName = Trim(txtAdminStaffName.Text)

                            ' The surname is taken from one character past where the last
                            ' separator occurrence starts, and the first name is everything before
                            ' that occurrence. With no separator, the whole trimmed name becomes
                            ' the first name and the surname is empty.
                            If strFirstName.Contains(StringTable.GetMessageText(4832)) Then
                                strSurname = Mid(strSurname, InStrRev(strSurname, StringTable.GetMessageText(4832), -1, CompareMethod.Binary) + 1, 9999)
                                strFirstName = Strings.Left(strFirstName, InStrRev(strFirstName, StringTable.GetMessageText(4832), -1, CompareMethod.Binary) - 1)
                            Else
                                strFirstName = Trim(txtAdminStaffName.Text)
                                strSurname = ""
                            End If

                            With oStaffBFS
                                .StaffEmail = txtemailaddressforadmin.Text
                                .Surname = strSurname
                                .FirstName = strFirstName
                                .Enabled = "-1"
                                ' A random GUID is set as the password, so the new login starts
                                ' with no password anyone knows.
                                .StaffPassword = Guid.NewGuid.ToString
                                .IsSystemAdmin = "0"
                                .WhoChanged = _comodFiles.Access.UserName
                                .WhoCreated = _comodFiles.Access.UserName
                                .WhenChanged = CStr(Now)
                                .WhenCreated = CStr(Now)
                                .EmailSent = ""
                                ' Logins created here are marked Migrated "0", while logins
                                ' created from the staff grid get "-1".
                                .Migrated = "0"

                                .DoAddUpdate()

                                ' The login is read back by email after saving, so the record
                                ' carries its stored values, such as ReturnedID, rather than only
                                ' the fields set above.
                                .ReadByEmail(.StaffEmail, "")
                                Dim lngAdminID = .ReturnedID
                            End With

                        End If

                        strStfEmailBfrSave = oStaffBFS.StaffEmail

                        ' The link is keyed by the site code and the admin's email. An existing
                        ' link is promoted to an enabled admin who can approve leave, and its
                        ' other rights are left untouched.
                        If oSiteStaff.DoRead(_selectedStaffName, strStfEmailBfrSave) Then

                            With oSiteStaff
                                .IsAdmin = "-1"
                                .IsEnabled = "-1"
                                .CanApproveLeave = "-1"
                                .InvalidEmail = "0"
                                .WhenChanged = CStr(Now)
                                .WhoChanged = _comodFiles.Access.UserName
                                .DoAddUpdate()
                            End With

                        Else

                            ' A new link makes the person an admin and leave approver but not
                            ' staff, with no roster, availability or sales rights. The email
                            ' doubles as the staff code on this site.
                            With oSiteStaff
                                .AllowAvailability = "0"
                                .AllowLeaveBooking = "-1"
                                .AllowRosterViewAll = "0"
                                .AllowRosterViewSingle = "0"
                                .AllowViewSales = "0"
                                .CanApproveLeave = "-1"
                                .InvalidEmail = "0"
                                .IsAdmin = "-1"
                                .IsEnabled = "-1"
                                .IsStaff = "0"
                                .StaffID = CStr(oStaff.StaffID)
                                .LinkedSiteCode = _selectedStaffName
                                .MainSiteCode = _selectedStaffName
                                .NonPayRollStaff = "0"
                                .PayGroup = ""
                                .RecordStatus = "Current"
                                .StaffCodeForSite = strStfEmailBfrSave
                                .StaffEmailForSite = strStfEmailBfrSave
                                .StaffFirstNameForSite = oStaff.FirstName
                                .StaffSurnameForSite = oStaff.Surname
                                .StaffTerminated = "0"
                                .WhenChanged = CStr(Now)
                                .WhoChanged = _comodFiles.Access.UserName
                                .WhenCreated = CStr(Now)
                                .WhoCreated = _comodFiles.Access.UserName
                                .DoAddUpdate()
                            End With

                        End If

                        strErr = ""
                        ' The link is mirrored before the welcome mail is sent. If mirroring
                        ' fails, the save stops here, so no mail, SQL command or settings write
                        ' follows.
                        If Not BridaToStaffLinkSync.StaffLinkMirror.MirrorSiteStaffLink(oSiteStaff, strErr) Then
                            Cursor = Cursors.Default
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, strErr, MsgBoxStyle.OkOnly, Nothing)
                            Exit Sub
                        End If

                        ' On this path the welcome mail goes out whether the login was just
                        ' created or already existed.
                        SendWelcomeEmail(_customerSitesList, oStaff)

                        oStaffBFS = Nothing

                    ElseIf rd_Staffmember_Asadmin.Checked Then

                        '  NOW DO STAFF LOGINs TIED TO THE PORTAL - That appear in the staff listing
                        intColAdmin = grdStaff.Cols(StringTable.GetMessageText(320574)).Index
                        ' Column positions are looked up by heading once, before the loop, so
                        ' every row reads the same columns.
                        intColStaffCode = grdStaff.Cols(StringTable.GetMessageText(45362)).Index

                        strStaffCode = ""
                        strStaffEmail = ""

                        intColEmail = grdStaff.Cols("EMAIL").Index
                        intColSurname = grdStaff.Cols("SURNAME").Index
                        intColFirstName = grdStaff.Cols("PREF_NAME").Index

                        intLastRow = grdStaff.Rows.Count - 1

                        ' Rows are read from 1 to the last row, so row 0 is never read. A grid
                        ' with only one row runs no iterations.
                        For intRow = 1 To intLastRow

                            ' Each row branches on whether its admin cell equals the string-table
                            ' marker. Unmarked rows can only update or remove existing links;
                            ' marked rows may also create logins.
                            If grdStaff.GetData(intRow, intColAdmin).ToString <> StringTable.GetMessageText(323056) Then

                                strStaffEmail = grdStaff(intRow, intColEmail).ToString
                                blnRemoteAccessOther = False
                                strBlankStaffID = ""

                                ' Rows with a blank email are skipped entirely on this path.
                                If strStaffEmail <> "" Then

                                    ' When no login exists for the email, nothing is done for the
                                    ' row. A login is never created for an unmarked row.
                                    If oStaff.ReadByEmail(strStaffEmail, "") Then

                                        strStaffCode = grdStaff(intRow, intColStaffCode).ToString
                                        oSiteStaff.DoRead(_selectedStaffName, strStaffCode)

                                        ' Rows reach this point only when they are not marked, so
                                        ' this test sets IsAdmin to "0".
                                        If grdStaff.GetData(intRow, intColAdmin).ToString = StringTable.GetMessageText(323056) Then
                                            oSiteStaff.IsAdmin = "-1"
                                        Else
                                            oSiteStaff.IsAdmin = "0"
                                        End If

                                        ' The link's StaffID is filled from the login only when it
                                        ' is null, empty or numerically zero. An existing non-zero
                                        ' ID is kept.
                                        If IsDBNull(oSiteStaff.StaffID) OrElse String.IsNullOrEmpty(oSiteStaff.StaffID) OrElse Val(oSiteStaff.StaffID) = 0 Then
                                            oSiteStaff.StaffID = oStaff.ReadStaffID(strStaffEmail, "")
                                        End If

                                        ' A link survives if the person is an admin, is staff or
                                        ' can view sales. Otherwise it is deleted, so removing the
                                        ' admin mark from a non-staff person removes their link to
                                        ' the site.
                                        If oSiteStaff.IsAdmin = "-1" Or oSiteStaff.IsStaff = "-1" Or oSiteStaff.AllowViewSales = "-1" Or blnRemoteAccessOther Then
                                            oSiteStaff.DoAddUpdate()
                                        Else
                                            oSiteStaff.DoDelete(_selectedStaffName, strStaffCode)
                                        End If

                                    End If

                                End If

                            Else

                                strStaffEmail = grdStaff(intRow, intColEmail).ToString
                                blnRemoteAccess = False
                                strStaffID = ""

                                If strStaffEmail <> "" Then

                                    ' An existing login is reused, and only its staff ID is read.
                                    If oStaff.ReadByEmail(strStaffEmail, "") Then

                                        strStaffID = oStaff.ReadStaffID(strStaffEmail, "")

                                    Else

                                        With oStaff
                                            .StaffEmail = strStaffEmail
                                            .Surname = grdStaff.GetData(intRow, intColSurname).ToString
                                            .FirstName = grdStaff(intRow, intColFirstName).ToString
                                            .Enabled = "-1"
                                            .StaffPassword = Guid.NewGuid.ToString
                                            .IsSystemAdmin = "0"
                                            .WhoChanged = _comodFiles.Access.UserName
                                            .WhoCreated = _comodFiles.Access.UserName
                                            .WhenChanged = CStr(Now)
                                            .WhenCreated = CStr(Now)
                                            .EmailSent = ""
                                            ' Logins created from the grid are marked Migrated
                                            ' "-1".
                                            .Migrated = "-1"

                                            .DoAddUpdate()

                                            Dim lngStaffRecID = .ReturnedID
                                            strStaffID = CStr(.StaffID)
                                        End With

                                        strStaffCode = grdStaff(intRow, intColStaffCode).ToString
                                        ' Single quotes in the staff code are doubled before the
                                        ' link is read.
                                        strStaffCode = Replace(strStaffCode, "'", "''")
                                        oSiteStaff.DoRead(_selectedStaffName, strStaffCode)

                                        ' On this path, welcome mail goes only to logins created
                                        ' just now.
                                        SendWelcomeEmail(_customerSitesList, oStaff)

                                    End If

                                    ' The remote-access flag comes from the login record, whether
                                    ' it was read or just created. For a blank email it stays
                                    ' False.
                                    blnRemoteAccess = (oStaff.AllowRemoteAppAccess = "-1")

                                End If

                                ' The link is re-read on every marked row, even when it was read
                                ' just above, so the flags below are applied to a freshly loaded
                                ' link.
                                strStaffCode = grdStaff(intRow, intColStaffCode).ToString
                                strStaffCode = Replace(strStaffCode, "'", "''")
                                oSiteStaff.DoRead(_selectedStaffName, strStaffCode)

                                If grdStaff.GetData(intRow, intColAdmin).ToString = StringTable.GetMessageText(323056) Then
                                    oSiteStaff.IsAdmin = "-1"
                                Else
                                    oSiteStaff.IsAdmin = "0"
                                End If

                                If IsDBNull(oSiteStaff.StaffID) OrElse String.IsNullOrEmpty(oSiteStaff.StaffID) OrElse Val(oSiteStaff.StaffID) = 0 Then
                                    ' When the row had no email, strStaffID is still empty, so a
                                    ' link without an ID stays without one.
                                    oSiteStaff.StaffID = strStaffID
                                End If

                                ' A marked row always has IsAdmin "-1" at this point, so its link
                                ' is always saved, never deleted.
                                If oSiteStaff.IsAdmin = "-1" Or oSiteStaff.IsStaff = "-1" Or oSiteStaff.AllowViewSales = "-1" Or blnRemoteAccess Then
                                    oSiteStaff.DoAddUpdate()
                                Else
                                    oSiteStaff.DoDelete(_selectedStaffName, strStaffCode)
                                End If

                            End If

                        Next

                    End If

                End If

                ' When server changes are disabled, the save stops after the local records and
                ' links. It skips the SQL command, the settings write, the completion message and
                ' the tab move.
                If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer Then
                    Cursor = Cursors.Default
                    Exit Sub
                End If

                ' The server command is built from string-table fragments. Live sites get extra
                ' fragments, with the escaped and single-quoted site code inserted at two points.
                strSQL = ""
                strSQL &= StringTable.GetMessageText(738724)
                strSQL &= StringTable.GetMessageText(738866)
                strSQL &= StringTable.GetMessageText(739022)
                strSQL &= StringTable.GetMessageText(739188)
                strSQL &= StringTable.GetMessageText(739300)

                ' The check reads SiteIsLive as it was saved above, so the activate radio button
                ' decides which fragments are added.
                If oSite.SiteIsLive = "-1" Then
                    strSQL &= StringTable.GetMessageText(739404)
                    strSQL &= StringTable.GetMessageText(739456)
                    strSQL &= StringTable.GetMessageText(739510)
                    strSQL &= StringTable.GetMessageText(739562)
                    strSQL &= StringTable.GetMessageText(739724)
                    strSQL &= StringTable.GetMessageText(739816)
                    strSQL = strSQL & StringTable.GetMessageText(81306) & _nameFormatter.Squote(_nameFormatter.EscapeSql(_selectedStaffName))
                    strSQL &= StringTable.GetMessageText(739864)
                    strSQL &= StringTable.GetMessageText(739976)
                    strSQL &= StringTable.GetMessageText(740036)
                    strSQL &= StringTable.GetMessageText(740094)
                    strSQL &= StringTable.GetMessageText(739724)
                    strSQL &= StringTable.GetMessageText(740202)
                    strSQL = strSQL & StringTable.GetMessageText(81306) & _nameFormatter.Squote(_nameFormatter.EscapeSql(_selectedStaffName))
                End If

                ' The command is sent even for a site that is not live, and then carries only the
                ' base fragments.
                modSportal.Run_SportalSqlCmd(strSQL)

                blnPNtoEmp = chkSendNotificationToEmp.Checked

                ' The push-notification choice is not a site-record field. It is placed into the
                ' global portal settings before the conversion, so it is written with them.
                _globalUserSettings.Portal.LateClkAlert.PNtoEmp = blnPNtoEmp

                WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ConvertPortalSiteSettingsToUserSettings(_globalUserSettings.Portal, _customerSitesList)

                ' The local settings copies are updated only when the write succeeds. On failure
                ' the completion message is still shown.
                If WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, _selectedStaffName, _userSettings, _globalUserSettings, True) Then
                    _comodFiles.UserSettings.Portal = _comodMain.BridatoAPIClone(Of ObsaTo.Core.SitePortalSettings)(_globalUserSettings.Portal)
                    _comodFiles.SiteSettings.Portal.LateClkAlert.PNtoEmp = blnPNtoEmp
                End If

                Cursor = Cursors.Default

                strDoneMsg = StringTable.GetMessageText(740252)
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, strDoneMsg, MsgBoxStyle.OkOnly, Nothing)

                ' The finished tab is added only if it is missing. The selection then moves
                ' exactly one tab forward.
                If Not tbsPortalSetup.Contains(tabFinished) Then
                    tbsPortalSetup.TabPages.Add(tabFinished)
                End If

                tbsPortalSetup.SelectedIndex = tbsPortalSetup.SelectedIndex + 1

                oSite = Nothing

            Catch ex As Exception
                ' The exception's details are not shown; the user sees one fixed string-table
                ' message.
                Dim strMsg As String

                strMsg = ""
                strMsg = StringTable.GetMessageText(740378)

                MessageDialogs.MessageBoxCompat.ShowMessage(Me, strMsg, MsgBoxStyle.OkOnly, Nothing)

                Cursor = Cursors.Default

            End Try

        End Sub

        ' The welcome e-mail's sender, subject and wording are hidden texts and
        ' are not rebuilt: they stay empty.
        Private Shared ReadOnly WelcomeEmailFrom As String = String.Empty
        Private Shared ReadOnly WelcomeEmailSubject As String = String.Empty
        Private Shared ReadOnly WelcomeEmailBody As String = String.Empty

        ''' <summary>
        ''' Mails a new portal login its welcome through the portal's mail service, to the login's
        ''' e-mail address. Nothing is sent for a login without an address, or while changes to
        ''' server data are disabled.
        ''' </summary>
        Private Sub SendWelcomeEmail(ByVal sites As cls_WlCustomerSitesList, ByVal login As clPortalLoginRec)
            ' A missing login or a login with an empty email address returns before the mail
            ' service is called.
            If login Is Nothing OrElse String.IsNullOrEmpty(login.StaffEmail) Then Exit Sub
            modSportal.Send_Emails_ViaSportal(login.StaffEmail, WelcomeEmailFrom, WelcomeEmailSubject, WelcomeEmailBody, Cloud.Session.modSession.DisableChangesToDataOnServer)
        End Sub

    End Class
End Namespace
