' Checks the staff edit form before it is saved, running a fixed sequence of checks across the
' tabs and stopping at the first one that fails. Each failing check shows a message, usually
' switches tbcMain to the tab holding the offending control and focuses it, then returns False;
' True is returned only after every check passes. The checks read state held elsewhere in the
' partial class, such as mOrig for the staff record as loaded, the permission flags
' mbCanEditStaffExt, mbStoreReq and mbForEdit, and the cached data in _comodFiles. Order matters:
' the required-store check ensures cboStore has a selection before the site-removal check casts
' its SelectedKey. Being Overridable, a derived form can replace or extend the whole sequence.
Imports MessageDialogs
Imports WelroDex.StaffUtilsv2_0

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits Form


#Region " Standard Form Code "

#Region " Validation "

    'returns True if all OK, False if any error is found on any form,
    'focusing on the error tab, if necessary
    Protected Overridable Function ErrorFocus() As Boolean
        ' Only the first failing check is reported per call, so the user fixes problems one at a
        ' time in the order the checks appear below.
        Dim sError As String
        Dim sName As String
        Dim iPayGroup As Integer
        Dim iRow As Integer
        Dim iQual As Integer
        Dim bNoShifts As Boolean
        Dim iShift As Integer
        Dim iDay As Integer
        Dim dtTemplateStart As Date
        Dim dtPeriodStart As Date
        Dim iPayLevel As Integer
        Dim iSite As Integer
        Dim iPayrollSite As Integer
        Dim dtDOB As Date
        Dim oSite As SiteDetail
        Dim bCodeChanged As Boolean
        Dim bSiteChanged As Boolean
        Dim bNotTerminated As Boolean
        Dim sStaffCode As String
        Dim sPeriod As String
        Dim iRate As Integer
        Dim lKeepSites As List(Of String)
        Dim lRemovedSites As List(Of String)
        Dim iOther As Integer
        Dim iRemoved As Integer
        Dim oUsage As modAPIStaffv2_0.SiteUsage
        Dim sUsageText As String
        Dim iUsage As Integer
        Dim oUsageItem As modAPIStaffv2_0.SiteUsage.Item
        Dim sPayGroupBatch As String

        ' The payroll and HR checks run first; when they fail this returns at once and shows
        ' nothing further, leaving any message and focus to that function.
        If Not PayrollOrHRErrorFocus() Then
            ErrorFocus = False
            Exit Function
        End If

        If cboPayGroup.SelectedIndex = -1 Then
            MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(420946)), MsgBoxStyle.OkOnly, Nothing)
            tbcMain.SelectedTab = tabPayDetails
            cboPayGroup.Focus()
            ErrorFocus = False
            Exit Function
        End If

        ' Qualification renewal dates are checked only when extended staff details are editable or
        ' qualifications are centrally controlled. Rows start at 1, so row 0 is never checked, and
        ' a grid holding only that row is skipped by the Count guard.
        If mbCanEditStaffExt OrElse mPayDetails.QualsControlledByCentral Then
            If grdQualifications.Rows.Count > 1 Then
                For iRow = 1 To grdQualifications.Rows.Count - 1
                    ' The qualification name in column 0 is resolved to an index through
                    ' CallByName with a method name looked up at runtime; -1 means no match, and
                    ' such rows are not checked.
                    iQual = CInt(CallByName(_comodFiles.Qualification, CStr(ResolveControlIndex(16690)), CallType.Method, grdQualifications(iRow, 0)))
                    If iQual <> -1 AndAlso _comodFiles.Qualification(iQual).RequiresRenewal Then
                        ' The renewal date in column 3 counts as missing when it is DBNull or
                        ' equals New Date, the default date value.
                        If (IsDate(grdQualifications(iRow, 3)) AndAlso grdQualifications(iRow, 3) = New Date) OrElse grdQualifications(iRow, 3) Is DBNull.Value Then
                            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(378980) & _comodFiles.Qualification(iQual).Name & StringTable.StringTable.GetMessageText(421046), MsgBoxStyle.OkOnly, Nothing)
                            tbcMain.SelectedTab = tabQualifications
                            grdQualifications.Select(iRow, 0)
                            ErrorFocus = False
                            Exit Function
                        End If
                    End If
                Next
            End If
        End If

        If mbCanEditStaffExt Then
            ' bNoShifts stays True unless the leave-template tab is present and at least one day
            ' of a standard shift has a split; the template start date is only checked when a
            ' split exists.
            bNoShifts = True
            If tbcMain.TabPages.Contains(tabLeaveTemplate) Then
                For iShift = 0 To mStandardShifts.Count - 1
                    For iDay = 0 To mStandardShifts(iShift).Days.Count() - 1
                        If mStandardShifts(iShift).Days(iDay).Splits.Count > 0 Then
                            bNoShifts = False
                            Exit For
                        End If
                    Next
                    ' The inner Exit For only leaves the day loop, so this line is needed to also
                    ' stop scanning the remaining shifts.
                    If Not bNoShifts Then Exit For
                Next
            End If

            If Not bNoShifts Then
                dtTemplateStart = CDate(Format(dtpStartTemplateFrom.Value, CStr(ResolveControlIndex(17108))))
                ' Weekday with Monday as first day gives 1 to 7, so subtracting 1 makes Monday 0
                ' to match StartingWeekDayIndex; a Wednesday gives 3, index 2. WeekdayName adds
                ' the 1 back to name the required day in the message.
                If Weekday(dtTemplateStart, FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex Then
                    MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(421152) & WeekdayName(_comodFiles.GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday) & StringTable.StringTable.GetMessageText(17374), MsgBoxStyle.OkOnly, Nothing)
                    tbcMain.SelectedTab = tabLeaveTemplate
                    dtpStartTemplateFrom.Select()
                    ErrorFocus = False
                    Exit Function
                End If

                ' With a fortnightly roster the template must start on a timesheet boundary.
                ' Stepping 14 days from the first timesheet start: if that is day 1 and the
                ' template starts on day 15, the loop reaches 15 and passes; a start on day 8
                ' overshoots to 15 and fails. A template start before the first timesheet skips
                ' the loop and fails unless the dates are equal.
                If _comodFiles.GarviDex.FortnightlyRoster Then
                    dtPeriodStart = _comodFiles.SiteSettings.StartDateOfFirstTimesheet
                    Do While dtPeriodStart < dtTemplateStart
                        dtPeriodStart = dtPeriodStart.AddDays(14)
                    Loop
                    If dtPeriodStart <> dtTemplateStart Then
                        MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(421236)), MsgBoxStyle.OkOnly, Nothing)
                        tbcMain.SelectedTab = tabLeaveTemplate
                        dtpStartTemplateFrom.Focus()
                        ErrorFocus = False
                        Exit Function
                    End If
                End If
            End If
        End If

        ' An empty date of birth is allowed unless the chosen pay level is age based. The pay
        ' group batch comes from the separate payroll site when the store names one, otherwise
        ' from the store's own site, and stays empty if the store is blank or unknown.
        If dteDOB.Value = "" Then
            sPayGroupBatch = ""
            If cboStore.Text <> "" Then
                iSite = _comodFiles.GarviDex.Sites.IndexOf(cboStore.Text)
                If iSite <> -1 Then
                    If _comodFiles.GarviDex.Sites(iSite).SeparatePayrollForMainSite <> "" Then
                        iPayrollSite = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(iSite).SeparatePayrollForMainSite)
                        If iPayrollSite <> -1 Then
                            sPayGroupBatch = _comodFiles.GarviDex.Sites(iPayrollSite).PayGroupBatch
                        End If
                    Else
                        sPayGroupBatch = _comodFiles.GarviDex.Sites(iSite).PayGroupBatch
                    End If
                End If
            End If

            ' The pay level is matched on level, group and batch; an unmatched level returns -1
            ' and passes this check.
            iPayLevel = FindPayLevelIndex(_comodFiles.PayLevels, cboPayLevel.Text, cboPayGroup.Text, sPayGroupBatch)
            If iPayLevel <> -1 AndAlso _comodFiles.PayLevels(iPayLevel).IsAgeBased Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(421428), MsgBoxStyle.OkOnly, Nothing)
                dteDOB.Focus()
                ErrorFocus = False
                Exit Function
            End If
        Else
            Try
                ' CDate throws on text that is not a date, and the exception is turned into the
                ' same message used for a date that is too late.
                dtDOB = CDate(dteDOB.Value)
            Catch ex As Exception
                MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(421578)), MsgBoxStyle.Exclamation, Nothing)
                dteDOB.Focus()
                ErrorFocus = False
                Exit Function
            End Try

            ' Now includes the time of day, so the limit is 24 hours before the current moment: a
            ' birth date of yesterday passes, while today or a future date fails.
            If dtDOB >= Now.AddDays(-1) Then
                MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(421578)), MsgBoxStyle.Exclamation, Nothing)
                dteDOB.Focus()
                ErrorFocus = False
                Exit Function
            End If
        End If

        ' Locations are only prompted for staff shown on the clock list and not using the new
        ' mobile app; answering Yes returns to the locations tab, while No lets validation
        ' continue with no locations ticked.
        If Not chkHideOnClockList.Checked AndAlso Not chkNewMobileApp(False) Then
            If mbCanEditStaffExt AndAlso RosterRules2.StaffRosterHelpers.UsesLocations() AndAlso lvwLocations.CheckedItems.Count = 0 Then
                If MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(421688)), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                    tbcMain.SelectedTab = tabLocations
                    lvwLocations.Focus()
                    ErrorFocus = False
                    Exit Function
                End If
            End If
        End If

        If mbOnboarding AndAlso txtEmail.Text = "" Then
            MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(422112)), MsgBoxStyle.OkOnly, Nothing)
            txtEmail.Focus()
            ErrorFocus = False
            Exit Function
        End If

        ' When the auto-adjust combo holds anything other than the text resolved here, an
        ' adjustment date is required, and the message names the selected option.
        If DirectCast(GetPayLevelAutoAdjustCombo(Me), Control).Text <> CStr(ResolveControlIndex(422186)) AndAlso dtePayLevelAutoAdjustDate.Value = "" Then
            WelroDex.MessageBox.modMessageBox.Show(Me, CStr(ResolveControlIndex(422206)) & DirectCast(GetPayLevelAutoAdjustCombo(Me), Control).Text & StringTable.StringTable.GetMessageText(422268), CStr(ResolveControlIndex(422458)), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            tbcMain.SelectedTab = tabPayDetails
            dtePayLevelAutoAdjustDate.Focus()
            ErrorFocus = False
            Exit Function
        End If

        ' Each ticked hours option below needs a non-zero value; the two override checks also
        ' require their override flag to be set before the inner check box is looked at.
        If DirectCast(GetLimitHoursCheck(Me), uctGroupCheck)(False) AndAlso updLimitHours.Value = 0 Then
            MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(422492)), MsgBoxStyle.OkOnly, Nothing)
            tbcMain.SelectedTab = tabPayDetails
            updLimitHours.Focus()
            ErrorFocus = False
            Exit Function
        End If

        If DirectCast(GetMinRosteredHoursCheck(Me), uctGroupCheck)(False) AndAlso updMinHrs.Value = 0 Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(422638), MsgBoxStyle.OkOnly, Nothing)
            tbcMain.SelectedTab = tabPayDetails
            updMinHrs.Focus()
            ErrorFocus = False
            Exit Function
        End If

        If chkOverrideLimitHoursSet(False) AndAlso DirectCast(GetOverrideLimitHoursCheckBox(Me), uctGroupCheck)(False) AndAlso DirectCast(GetOverrideLimitHoursUpDown(Me), NumericUpDown).Value = 0 Then
            MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(422492), MsgBoxStyle.OkOnly, Nothing)
            tbcMain.SelectedTab = tabPayDetails
            DirectCast(GetOverrideLimitHoursUpDown(Me), Control).Focus()
            ErrorFocus = False
            Exit Function
        End If

        If chkOverrideMinHoursSet(False) AndAlso DirectCast(GetOverrideMinHoursCheckBox(Me), uctGroupCheck)(False) AndAlso DirectCast(GetUpdOverrideMinHoursValue(Me), NumericUpDown).Value = 0 Then
            MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(422638)), MsgBoxStyle.OkOnly, Nothing)
            tbcMain.SelectedTab = tabPayDetails
            DirectCast(GetUpdOverrideMinHoursValue(Me), Control).Focus()
            ErrorFocus = False
            Exit Function
        End If

        ' When departments can be set, one must be chosen; this check switches tab but does not
        ' focus the combo.
        If mbAllowSetDept AndAlso DirectCast(GetDepartmentCombo(Me), ComboBox).SelectedIndex = -1 Then
            tbcMain.SelectedTab = tabPayDetails
            MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(422768)), MsgBoxStyle.OkOnly, Nothing)
            ErrorFocus = False
            Exit Function
        End If

        If mbStoreReq Then
            ' -1 from cboStore means no store is selected, which must be ruled out before
            ' SelectedKey is cast to SiteDetail below.
            If cboStore(False) = -1 Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(422870), MsgBoxStyle.OkOnly, Nothing)
                cboStore.Focus()
                ErrorFocus = False
                Exit Function
            End If

            oSite = DirectCast(cboStore.SelectedKey, SiteDetail)
            ' The payroll code is rechecked for duplicates only if it changed, the staff member
            ' had been terminated before, or the primary site moved to a site whose own name and
            ' main site name both differ from the original first site.
            bCodeChanged = txtPayrollCode.Text.Trim() <> "" AndAlso txtPayrollCode.Text.Trim() <> mOrig.ExternalPayrollCode
            bSiteChanged = mOrig.Sites.Count > 0 AndAlso oSite.SiteName <> mOrig.Sites(0) AndAlso oSite.MainSiteName <> mOrig.Sites(0)
            ' Comparing short date strings drops the time, so a termination dated today still
            ' counts as not terminated; terminated staff skip the duplicate code check.
            bNotTerminated = Not chkTerminate(False) OrElse CDate(dtpTerminate.Value.ToShortDateString()) >= CDate(Now.ToShortDateString())

            If bCodeChanged OrElse WasStaffTerminatedBefore(mOrig, Now) OrElse bSiteChanged Then
                If bNotTerminated Then
                    ' Looks for another staff member holding this payroll code at the selected
                    ' site; an empty result means none was found.
                    sStaffCode = modAPIStaffv2_0.GetStaffCodeForPayrollCode(mFullStaffList, txtPayrollCode.Text.Trim(), oSite.SiteName, -1, False)
                    ' A duplicate only blocks saving when the staff member was not already at that
                    ' site and duplicate payroll codes are not allowed.
                    If (sStaffCode <> "" AndAlso Not mOrig.Sites.Contains(oSite.SiteName)) And Not _comodFiles.GarviDex.AllowDuplicatePayrollCode Then
                        MessageBoxCompat.ShowMessage(Me, modAPIStaffv2_0.StaffName(msSiteName, mFullStaffList, False, True, sStaffCode, _comodMain.UsingXero(False), IsPayrollMode(), False, False, "", False, False) & StringTable.StringTable.GetMessageText(422974), MsgBoxStyle.OkOnly, Nothing)
                        ErrorFocus = False
                        Exit Function
                    End If
                End If
            End If

            oSite = Nothing
        End If

        ' The display name joins the trimmed first name and surname with a separator resolved at
        ' runtime, or uses whichever part is present; it is passed to the parent form's check,
        ' which returns message text or an empty string when the update is allowed.
        sName = ""
        If Trim(txtFirstName.Text) <> "" Then
            If Trim(txtSurname.Text) <> "" Then
                sName = Trim(txtFirstName.Text) & CStr(ResolveControlIndex(4832)) & txtSurname.Text.Trim()
            Else
                sName = Trim(txtFirstName.Text)
            End If
        Else
            sName = Trim(txtSurname.Text)
        End If

        ' Staff terminated before today skip the parent form's update check, using the same date
        ' rule as bNotTerminated.
        If Not chkTerminate(False) OrElse CDate(dtpTerminate.Value.ToShortDateString()) >= CDate(Now.ToShortDateString()) Then
            sError = CStr(mfrmParent.ExtCheckUpdateOK(cboStore.Text, sName, Not mbForEdit))
            If sError <> "" Then
                MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.Exclamation, Nothing)
                txtFirstName.Focus()
                ErrorFocus = False
                Exit Function
            End If
        End If

        ' The hours message wording follows the pay period: the alternative text is used for a
        ' weekly salary group, or when the group is not on fortnightly salary and timesheets are
        ' not fortnightly; otherwise the default text stays.
        iPayGroup = mpayUse.IndexOfGroup(cboPayGroup.Text)
        If mbHrsPerReq AndAlso updHours.Value = 0 Then
            sPeriod = StringTable.StringTable.GetMessageText(125882)
            If iPayGroup <> -1 AndAlso mpayUse.Groups(iPayGroup).UsesWeeklySalary() Then
                sPeriod = CStr(ResolveControlIndex(125904))
            ElseIf iPayGroup = -1 OrElse Not mpayUse.Groups(iPayGroup).UsesFortnightlySalary() Then
                If Not _comodFiles.GarviDex.FortnightlyTimesheet Then
                    sPeriod = CStr(ResolveControlIndex(125904))
                End If
            End If

            MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(338638)) & sPeriod & CStr(ResolveControlIndex(338700)), MsgBoxStyle.OkOnly, Nothing)
            tbcMain.SelectedTab = tabPayDetails
            updHours.Focus()
            ErrorFocus = False
            Exit Function
        End If

        If mbOverrideReq AndAlso DirectCast(GetOverrideCheck(Me), uctGroupCheck)(False) AndAlso updHrsBefOT.Value = 0 Then
            MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(423068)), MsgBoxStyle.OkOnly, Nothing)
            tbcMain.SelectedTab = tabPayDetails
            updHrsBefOT.Focus()
            ErrorFocus = False
            Exit Function
        End If

        ' Pay rates and cost centre are only checked when the user is not restricted to extended
        ' details.
        If Not mbCanOnlyEditStaffExt Then
            If Not _comodFiles.GarviDex.AllowZeroAltRates Then
                ' Rows start at 1; only visible rows whose tag is True need a non-zero rate in
                ' column 1, and column 0 supplies the rate's name for the message.
                For iRate = 1 To DirectCast(GetUsrRows(grdRates), uctGrid.rowAddInfo).Count - 1
                    If DirectCast(GetUsrRowAt(grdRates, iRate), uctGrid.rowInfo).Visible Then
                        If CBool(GetRowTag(GetUsrRowAt(grdRates, iRate))) Then
                            If GetCellValue(GetGridValue(grdRates, 1, iRate)) = 0 Then
                                MessageBoxCompat.ShowMessage(Me, CStr(StringTable.StringTable.GetMessageText(338750) & GetCellValue(GetGridValue(grdRates, 0, iRate)) & ResolveControlIndex(338700)), MsgBoxStyle.OkOnly, Nothing)
                                tbcMain.SelectedTab = tabPayDetails
                                grdRates.Focus()
                                ErrorFocus = False
                                Exit Function
                            End If
                        End If
                    End If
                Next
            End If

            If _comodFiles.GarviDex.UseCostCentres AndAlso cboCostCentre.SelectedIndex = -1 Then
                MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(423194), MsgBoxStyle.OkOnly, Nothing)
                tbcMain.SelectedTab = tabPayDetails
                cboCostCentre.Focus()
                ErrorFocus = False
                Exit Function
            End If
        End If

        ' For an edited record the sites to keep are the primary store, any ticked other stores
        ' when required, and the primary store's main site. Original sites not kept count as
        ' removed, e.g. original A, B, C with A and C kept leaves B.
        If mbForEdit AndAlso mbStoreReq Then
            lKeepSites = New List(Of String)
            lKeepSites.Add(DirectCast(cboStore.SelectedKey, SiteDetail).SiteName)
            If mbOtherStoresReq Then
                For iOther = 0 To lvwOtherStores.CheckedItems.Count - 1
                    lKeepSites.Add(CStr(lvwOtherStores.CheckedItems(iOther).Tag))
                Next
            End If
            If Not lKeepSites.Contains(DirectCast(cboStore.SelectedKey, SiteDetail).MainSiteName) Then
                lKeepSites.Add(DirectCast(cboStore.SelectedKey, SiteDetail).MainSiteName)
            End If

            lRemovedSites = modRosterPublishing._ToList(mOrig.Sites)
            ' The list is walked backwards so RemoveAt does not shift items that have not been
            ' visited yet.
            For iRemoved = lRemovedSites.Count - 1 To 0 Step -1
                If lKeepSites.Contains(lRemovedSites(iRemoved)) Then
                    lRemovedSites.RemoveAt(iRemoved)
                End If
            Next

            If lRemovedSites.Count > 0 Then
                oUsage = Nothing
                ' A False result stops the save with no message here; otherwise any existing usage
                ' of the removed sites is read from oUsage below, and any usage blocks the save.
                If Not modAPIStaffv2_0.ValidateSiteRemoval(Me, msSiteName, mOrig.Mongo_Id, lRemovedSites, oUsage, True) Then
                    ErrorFocus = False
                    Exit Function
                End If

                If oUsage.Count > 0 Then
                    sUsageText = ""
                    For iUsage = 0 To oUsage.Count - 1
                        oUsageItem = oUsage(iUsage)
                        ' Each site's line lists only paysheet start dates when it has no
                        ' timesheets, only timesheet start dates when it has no paysheets, and
                        ' both otherwise.
                        sUsageText = sUsageText & CStr(ResolveControlIndex(4824)) & CStr(_comodFiles.GarviDex.GetFullSiteName(oUsageItem.SiteName))
                        If oUsageItem.Timesheets.Count = 0 Then
                            sUsageText = sUsageText & CStr(ResolveControlIndex(423298)) & oUsageItem.GetPaysheetStartDatesString & StringTable.StringTable.GetMessageText(16844)
                        ElseIf oUsageItem.Paysheets.Count = 0 Then
                            sUsageText = sUsageText & CStr(ResolveControlIndex(423344)) & oUsageItem.GetTimesheetStartDatesString & CStr(ResolveControlIndex(16844))
                        Else
                            sUsageText = sUsageText & CStr(ResolveControlIndex(423344)) & oUsageItem.GetTimesheetStartDatesString & StringTable.StringTable.GetMessageText(423392) & oUsageItem.GetPaysheetStartDatesString & CStr(ResolveControlIndex(16844))
                        End If
                        oUsageItem = Nothing
                    Next

                    MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(423444)) & txtFirstName.Text & CStr(ResolveControlIndex(4832)) & txtSurname.Text & CStr(ResolveControlIndex(423476)) & sUsageText, MsgBoxStyle.OkOnly, Nothing)
                    ErrorFocus = False
                    Exit Function
                End If
            End If
        End If

        ' An onboarding status must be chosen for payroll staff when the Flare API key is set,
        ' onboarding is enabled and the staff member is not excluded, unless this location is the
        ' payroll bureau of a centralised bureau setup.
        If Not mbIsNonPayroll AndAlso _comodFiles.GarviDex.Flare.APIKey <> "" AndAlso _comodFiles.SiteSettings.StaffOnboardingEnabled AndAlso Not chkExcludeFromOnboarding.Checked Then
            If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                If DirectCast(GetFlareStatusCombo(Me), ComboBox).SelectedIndex = -1 Then
                    MessageBoxCompat.ShowMessage(Me, CStr(ResolveControlIndex(423624)), MsgBoxStyle.OkOnly, Nothing)
                    tbcMain.SelectedTab = tabOnboarding
                    DirectCast(GetFlareStatusCombo(Me), ComboBox).Focus()
                    ErrorFocus = False
                    Exit Function
                End If
            End If
        End If

        'all OK
        ErrorFocus = True
    End Function

#End Region

#End Region

End Class
End Namespace
