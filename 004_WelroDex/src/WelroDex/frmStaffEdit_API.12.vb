' Copies every field of the staff edit form into a StaffListItem and saves it, returning False at
' the first validation, write or save that fails. SaveInfo works in stages: three validation
' gates, then picking the record to fill, then general fields, rates, sites, hours, site info,
' allowances and entitlements. Extended fields follow when allowed, then qualifications for the
' location that owns them, then central overrides that rebuild SiteInfo to match Sites. It ends
' with the write, an optional background portal update and SaveStaff. mbOnboardingFailed links
' calls: a failed SaveStaff makes the next call reuse mStaffMemberToChange and skip the write.
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.Staff_OnBoarding

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits Form

    Public Function SaveInfo() As Boolean

        ' The three checks run in this order, and each returns False before the staff object is
        ' touched, so a failed validation changes nothing.
        If Not ValidateRequiredNames() Then
            Return False
        End If

        If Not ValidateStaffEntry() Then
            Return False
        End If

        If Not ErrorFocus() Then
            Return False
        End If

        Dim objStaff As StaffListItem

        ' When editing, or when retrying after a failed save, the existing mStaffMemberToChange is
        ' changed in place rather than copied. The assignment to it near the end of the method
        ' then refers to the same object.
        If mbForEdit Then
            objStaff = mStaffMemberToChange
        ElseIf mbOnboardingFailed Then
            objStaff = mStaffMemberToChange
        Else
            objStaff = New StaffListItem
        End If

        Dim sFlareId As String

        With objStaff

            .Surname = txtSurname.Text.Trim
            .FirstName = txtFirstName.Text.Trim
            retFirstName = .FirstName
            retSurname = .Surname
            ' The Set flag guards the CDate conversion, so an empty date control leaves DOB unset
            ' instead of converting an empty value.
            .DOB.Set = dteDOB.Value <> ""
            If .DOB.Set Then
                .DOB.Value = CDate(dteDOB.Value)
            End If
            .Gender = cmbgender.Text
            .PayGroup = cboPayGroup.Text
            ' Row 0 of grdRates holds the base hourly rate in column 1. The alternative rates come
            ' from rows 1 onward in the loop below.
            .BaseHourlyRate = CSng(grdRates(1, 0).Value)
            .PayLevel = GetSelectedPayLevel()

            'Paylevel auto adjust
            .PayLevelAdjust = GetSelectedAutoAdjustCode()
            .PayLevelAdjustDate.Set = CStr(dtePayLevelAutoAdjustDate.Value) <> ""
            If .PayLevelAdjustDate.Set Then
                ' Only the date part is kept, so any time of day in the control is dropped.
                .PayLevelAdjustDate.Value = CDate(dtePayLevelAutoAdjustDate.Value).Date
            End If

            ' AltRates is cleared and then refilled from the grid, one entry per row from row 1,
            ' keyed by the Tag of that row's column 0 cell.
            .AltRates.Clear()
            .LengthofWorkDayForLeave = CSng(updWDL.Value)

            If GarviDex.UseCostCentres Then
                .CostCentre = cboCostCentre.Text
            End If

            For x As Integer = 1 To grdRates.Rows.Count - 1
                Dim sRateKey As String = CStr(grdRates(0, x).Tag)
                .AltRates(sRateKey).Rate = CSng(grdRates(1, x).Value)

                ' For the listed payroll formats, the column 2 cell holds an object whose
                ' property, named by a string-table text, is read late-bound through CallByName.
                ' For other formats the cell value is used directly.
                Select Case GarviDex.PayrollFormat
                    Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_V7, enmPayrollFormat.TALDETEC, enmPayrollFormat.ATTACHE_BI, enmPayrollFormat.TALDETEC_CROSS_CHARGING
                        .AltRates(sRateKey).PayrollCode = CStr(CallByName(grdRates(2, x).Value, Global.StringTable.StringTable.GetMessageText(335608), CallType.Get))
                    Case Else
                        .AltRates(sRateKey).PayrollCode = CStr(grdRates(2, x).Value)
                End Select

                ' Column 3 is read only when parallel payrolls run; otherwise ParallelPayrollCode
                ' is not touched.
                If GarviDex.RunningParallelPayrolls Then
                    Select Case GarviDex.ParallelPayrollFormat
                        Case enmPayrollFormat.ATTACHE, enmPayrollFormat.ATTACHE_V7, enmPayrollFormat.TALDETEC, enmPayrollFormat.ATTACHE_BI, enmPayrollFormat.TALDETEC_CROSS_CHARGING
                            .AltRates(sRateKey).ParallelPayrollCode = CStr(CallByName(grdRates(3, x).Value, Global.StringTable.StringTable.GetMessageText(335608), CallType.Get))
                        Case Else
                            .AltRates(sRateKey).ParallelPayrollCode = CStr(grdRates(3, x).Value)
                    End Select
                End If
            Next

            ' Sites is rebuilt in a fixed order, and Contains prevents duplicates. Example:
            ' selected store A with main site M, and checked store B whose separate payroll site P
            ' exists in GarviDex.Sites, gives Sites A, B, P, M.
            If mbStoreReq Then
                .Sites.Clear()
                .Sites.Add(CType(cboStore.SelectedKey, SiteDetail).SiteName)

                If mbOtherStoresReq Then
                    For iStore As Integer = 0 To lvwOtherStores.CheckedItems.Count - 1
                        Dim sStore As String = CStr(lvwOtherStores.CheckedItems(iStore).Tag)
                        If Not .Sites.Contains(sStore) Then
                            .Sites.Add(sStore)
                        End If

                        ' IndexOf returns -1 for a store missing from GarviDex.Sites; the AndAlso
                        ' stops that store's separate payroll site from being looked up.
                        Dim iSiteIndex As Integer = GarviDex.Sites.IndexOf(sStore)
                        If iSiteIndex <> -1 AndAlso GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite <> "" Then
                            Dim sPayrollSite As String = GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite
                            ' A separate payroll site is added only if it also exists in
                            ' GarviDex.Sites.
                            If Not .Sites.Contains(sPayrollSite) AndAlso GarviDex.Sites.IndexOf(sPayrollSite) <> -1 Then
                                If Not .Sites.Contains(sPayrollSite) Then
                                    .Sites.Add(sPayrollSite)
                                End If
                            End If
                        End If
                    Next
                End If

                If Not .Sites.Contains(CType(cboStore.SelectedKey, SiteDetail).MainSiteName) Then
                    .Sites.Add(CType(cboStore.SelectedKey, SiteDetail).MainSiteName)
                End If

                ' Only for a new staff member, the selected store is saved to local options. The
                ' options are read, then updated, then written back, in that order.
                If Not mbForEdit Then
                    ReadLocOpts(Me, "", "")
                    LocOpts.Control.LastSiteStaffMemberWasCreatedIn = CType(cboStore.SelectedKey, SiteDetail).SiteName
                    _comodSerialise.WriteLocOpts(Me)
                End If

            ElseIf mbForEdit Then
                .Sites.Clear()
                For iSite As Integer = 0 To mOrig.Sites.Count - 1
                    .Sites.Add(mOrig.Sites(iSite))
                Next
            Else
                .Sites.Clear()
                .Sites.Add(Cloud.Session.modSession.Username)
            End If

            .DOB.Set = CStr(dteDOB.Value) <> ""
            .ExternalPayrollCode = txtPayrollCode.Text.Trim

            If GarviDex.RunningParallelPayrolls Then
                .ParallelPayrollCode = txtParallelPayrollCode.Text.Trim
            End If

            .HideOnReports = chkHideOnPayroll.Checked
            ' IsContractor stays False for any payroll format other than
            ' MICROPAY_DALSALIO, whatever the checkbox says.
            .IsContractor = chkContractor.Checked AndAlso GarviDex.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO
            .AutoPay = chkAutoPay.Checked
            .HideOnTimesheet = chkHideOnTimesheet.Checked
            ' ContractHrs.Value is stored even when the checkbox is clear; only Set says whether
            ' it applies.
            .ContractHrs.Set = chkContractedHours.Checked
            .ContractHrs.Value = CSng(updContractedHours.Value)

            ' ExternalPayrollLoc is taken from the form only while IsLoadingData is true;
            ' otherwise the record keeps its current value.
            If IsLoadingData Then
                .ExternalPayrollLoc = txtTABSLoc.Text.Trim
            End If

            If mbHrsPerReq Then
                .UseManualMins = chkManualHours.Checked
                If chkManualHours.Checked Then
                    .ManualMins = CType(btnManualHours.Tag, HoursTotal).GetDailyMinutes()
                End If

                ' The entered hours are halved only for a fortnightly timesheet whose pay group is
                ' not a weekly or fortnightly salary group. Example: 76 entered becomes FixedHours
                ' 38, while a salaried group stores 76. A pay group that is not found (-1) falls
                ' through to the timesheet test.
                Dim iGroup As Integer = mpayUse.IndexOfGroup(cboPayGroup.Text)
                If iGroup <> -1 AndAlso (mpayUse.Groups(iGroup).UsesWeeklySalary() OrElse mpayUse.Groups(iGroup).UsesFortnightlySalary()) Then
                    .FixedHours = CSng(updHours.Value)
                ElseIf GarviDex.FortnightlyTimesheet Then
                    .FixedHours = CSng(updHours.Value / 2)
                Else
                    .FixedHours = CSng(updHours.Value)
                End If

                If chkOverride.Checked Then
                    .OverrideOvertimeHours = CSng(updHrsBefOT.Value)
                Else
                    ' Zero here means no override of the overtime threshold.
                    .OverrideOvertimeHours = 0
                End If

            ElseIf mbOverrideReq Then
                If chkOverride.Checked Then
                    .FixedHours = CSng(updHrsBefOT.Value)
                Else
                    .FixedHours = 0
                End If
            End If

            ' TerminationDate.Value is copied even when unchecked, whereas StartDate.Value is
            ' assigned further down only when its Set flag is true.
            .TerminationDate.Set = chkTerminate.Checked
            .TerminationDate.Value = dtpTerminate.Value
            .StartDate.Set = CStr(dteStart.Value) <> ""

            ' Location names come from the Tags of the checked items and are stored only on the
            ' SiteInfo for _siteKey.
            If RosterRules2.StaffRosterHelpers.UsesLocations() Then
                Dim colLocNames As New APIUnorderedUniqueList(Of String)
                For iLoc As Integer = 0 To lvwLocations.CheckedItems.Count - 1
                    colLocNames.Add(lvwLocations.CheckedItems(iLoc).Tag)
                Next
                .SiteInfo(_siteKey).LocNames = colLocNames
            End If

            ' A string-table text is removed from the label. If nothing else remains, FlareId is
            ' left as it was; any remainder is converted with CLng.
            sFlareId = lblFlareId.Text.Replace(Global.StringTable.StringTable.GetMessageText(420318), "")
            If sFlareId <> "" Then
                .SiteInfo(_siteKey).FlareId = CLng(sFlareId)
            End If

            ' Exclusion always wins. With no Flare id, the record becomes available only if the
            ' original (mOrig) status was the default. With a Flare id, it becomes onboarded only
            ' if the current status is still the default. Any other case leaves the status
            ' unchanged.
            If chkExcludeFromOnboarding.Checked Then
                .SiteInfo(_siteKey).Onboarding = OnboardingStatus.DO_NOT_ONBOARD
            ElseIf sFlareId = "" AndAlso mOrig.SiteInfo(_siteKey).Onboarding = Nothing Then
                .SiteInfo(_siteKey).Onboarding = OnboardingStatus.AVAILABLE_FOR_ONBOARDING
            ElseIf sFlareId <> "" AndAlso .SiteInfo(_siteKey).Onboarding = Nothing Then
                .SiteInfo(_siteKey).Onboarding = OnboardingStatus.ONBOARDED
            End If

            .SiteInfo(_siteKey).FlareEmployStatus = CStr(cbFlareStatus.SelectedItem)

            If .StartDate.Set Then
                .StartDate.Value = CDate(dteStart.Value)
            End If

            ' DefaultAllows is rebuilt from every grid row. Empty or non-numeric cells are
            ' replaced by a string-table default before CSng, and a Nothing cell is also
            ' overwritten in the grid itself.
            .DefaultAllows.Clear()
            For i As Integer = 0 To dgvAllow.Rows.Count - 1
                If dgvAllow.Rows(i).Cells(1).Value Is Nothing Then
                    dgvAllow.Rows(i).Cells(1).Value = Global.StringTable.StringTable.GetMessageText(5324)
                End If

                Dim objValue As Object = If(dgvAllow.Rows(i).Cells(1).Value.ToString <> "", dgvAllow.Rows(i).Cells(1).Value, Global.StringTable.StringTable.GetMessageText(5324))
                If Not IsNumeric(objValue) Then
                    objValue = Global.StringTable.StringTable.GetMessageText(5324)
                End If
                objValue = CSng(objValue)
                .DefaultAllows(CStr(dgvAllow.Rows(i).Tag)) = CSng(objValue)
            Next

            .IsNonPayroll = mbIsNonPayroll

            ' NotAllowed is rebuilt from the unchecked entitlements only when entitlements are
            ' required; otherwise the existing list is kept.
            If mbEntReq Then
                .NotAllowed = New APIUnorderedUniqueList(Of String)
                For i As Integer = 0 To lvwEntitlements.Items.Count - 1
                    If Not lvwEntitlements.Items(i).Checked Then
                        .NotAllowed.Add(lvwEntitlements.Items(i).Tag)
                    End If
                Next
            End If

            .UseLogBook = chkUseLogBook.Checked
            .AvgWeeklyHrs = CSng(updAvgWeeklyHrs.Value)

        End With

        ' A finalised onboarding record triggers the staff email with its PIN at this point. That
        ' is before Write and SaveStaff, so the email goes out even if those later fail.
        If OnboardingStaffList.Count > 0 Then
            Dim objOnBoardingInfo As OnBoardingStaffInfo = Global.MailServices.OnboardingEmailHelper.FindOnboardingStaffByEmail(txtEmail.Text.Trim, OnboardingStaffList, IsPayrollMode())
            If objOnBoardingInfo.OnBoardingStatus = OnBoardingStaffInfo.eOnboardingStatus.Finalised Then
                Global.OnBoardingSupport.SportalHelpers.SendStaffEmail(CStr(GetPinCode(objOnBoardingInfo)), objOnBoardingInfo, OnBoardingConfig.eUpdateactions.Save)
            End If
        End If

        ' The extended fields are saved only with this permission. Their per-site values go under
        ' msSiteName, while the location and Flare data above use _siteKey.
        If mbCanEditStaffExt Then
            objStaff.SiteInfo(msSiteName).AlwaysShowOnEOD = chkAlwaysShowOnEndOfDay.Checked
            objStaff.SiteInfo(msSiteName).HideOnEOD = chkHideOnEndOfDay.Checked
            objStaff.MaxHours.Set = chkLimitHours.Checked
            objStaff.MinHours.Set = chkMinRosteredHrs.Checked
            objStaff.MaxHours.Value = CSng(updLimitHours.Value)
            objStaff.MinHours.Value = CSng(updMinHrs.Value)
            objStaff.SiteInfo(msSiteName).ExcludeFromBudget = chkExcludeFromBudgets.Checked
            objStaff.SiteInfo(msSiteName).DispName = txtDisplayName.Text.Trim

            'Mobile Number
            objStaff.MobileNo = NormalizeNumber(txtMobile.Text.Trim)
            objStaff.Email = txtEmail.Text.Trim
            objStaff.SiteInfo(msSiteName).HideOnClockList = chkHideOnClockList.Checked
            objStaff.ClockWithPassword = chkUsePassword.Checked
            objStaff.SiteInfo(msSiteName).HideOnPrintedRoster = chkHideOnPrintedRoster.Checked
            ' Mobile clocking is allowed when either mobile checkbox is ticked.
            objStaff.AllowMobileClock = chkMobile.Checked Or chkNewMobileApp.Checked
            objStaff.LengthofWorkDayForLeave = CSng(updWDL.Value)
            objStaff.MobileClockUsername = txtMobileUsername.Text

            ' For the new mobile app, a password without the expected string-table ending is
            ' replaced by a new GUID followed by a string-table text. The textbox is updated too,
            ' so the form shows the value that gets stored.
            If chkNewMobileApp.Checked Then
                If Not txtMobilePassword.Text.EndsWith(Global.StringTable.StringTable.GetMessageText(420246)) Then
                    txtMobilePassword.Text = Guid.NewGuid.ToString & Global.StringTable.StringTable.GetMessageText(420228)
                End If
            End If
            objStaff.MobileClockPassword = txtMobilePassword.Text

            objStaff.MaxShiftsPerWeek.Value = CInt(updShiftPerWeek.Value)
            objStaff.MaxShiftsPerWeek.Set = chkShiftPerWeek.Checked
            objStaff.HideFromNonAdminUsers = HideFromNonAdminCheck.Checked
            objStaff.SiteInfo(msSiteName).ShiftTemplateStartDate = dtpStartTemplateFrom.Value
            ' The stored templates are the result of _comodMain.Clone on mStandardShifts, not the
            ' form's own list object.
            objStaff.SiteInfo(msSiteName).ShiftTemplates = _comodMain.Clone(Of List(Of ShiftTemplate))(mStandardShifts)

            ' The combo's department is added first, then each department whose grid row is ticked
            ' in column 1.
            objStaff.SiteInfo(msSiteName).Departments = New APIUnorderedUniqueList(Of String)
            objStaff.SiteInfo(msSiteName).Departments.Add(cboDepartment.Text)
            ' The note is captured only here, so without extended edit rights mNoteToChange is
            ' whatever it already was when passed to Write.
            mNoteToChange = txtNotes.Text

            For iDept As Integer = 0 To grdDepts.Rows.Count - 1
                If CBool(grdDepts(1, iDept).Value) Then
                    objStaff.SiteInfo(msSiteName).Departments.Add(grdDepts(0, iDept).Value)
                End If
            Next

            ' Only one emergency contact is kept. The first existing one is reused, or a new one
            ' is created, and any others are removed.
            Dim objContact As Contact = If(objStaff.Contacts.Count <> 0, objStaff.Contacts(0), New Contact)
            objStaff.Contacts.Clear()
            objStaff.Contacts.Add(objContact)
            objContact.Name = txtEmpContactName.Text
            objContact.Address = txtEmpContactAddress.Text
            objContact.Email = txtEmpContactEmail.Text
            objContact.Mobile = txtEmpContactMobile.Text
            objContact.Phone = txtEmpContactPhNumber.Text
            objContact.Relation = txtempContactRelationship.Text

            ' EmpJob is created when missing. If reading the service item text throws, an empty
            ' value is stored instead.
            If GlobalSettings.MYOB.EmpJobCost Then
                If objStaff.EmpJob Is Nothing Then
                    objStaff.EmpJob = New OptionalString
                End If
                objStaff.EmpJob.Set = chkEnableServiceItemsPerEmp.Checked
                Try
                    objStaff.EmpJob.Value = cboServiceItems.Text
                Catch ex As Exception
                    objStaff.EmpJob.Value = ""
                End Try
            End If

            objStaff.IsSupplier = chkCreateTSAsSupplier.Checked

            ' For non-payroll staff, the unchecked entitlements are also passed to
            ' SetNotAllowedList, keyed by the staff code.
            If mbIsNonPayroll AndAlso mbEntReq Then
                Dim lstNotAllowed As New List(Of String)
                For i As Integer = 0 To lvwEntitlements.Items.Count - 1
                    If Not lvwEntitlements.Items(i).Checked Then
                        lstNotAllowed.Add(CStr(lvwEntitlements.Items(i).Tag))
                    End If
                Next
                Global.RosterRules2.StaffRosterHelpers.SetNotAllowedList(CStr(GetStaffListItemCode(objStaff)), lstNotAllowed)
            End If
        End If

        ' Qualifications are rewritten only where they are controlled: with no central bureau, at
        ' a non-bureau location when quals are not central, or at the bureau when they are.
        ' Example: the bureau with quals not central skips this block.
        If Not GarviDex.CentralisedPayrollBureau OrElse (Not GarviDex.ThisLocationIsPayrollBureau AndAlso Not mPayDetails.QualsControlledByCentral) OrElse (GarviDex.ThisLocationIsPayrollBureau AndAlso mPayDetails.QualsControlledByCentral) Then

            If objStaff.SiteInfo Is Nothing Then
                objStaff.SiteInfo = New APIDictionaryList(Of String, SiteInfo)
            End If

            If objStaff.SiteInfo(msSiteName).Qualifications Is Nothing Then
                objStaff.SiteInfo(msSiteName).Qualifications = New APIDictionaryList(Of String, Qualification)
            End If
            objStaff.SiteInfo(msSiteName).Qualifications.Clear()

            ' The loop starts at index 1. Index 0 gives the qualification key, 2 the attained date
            ' and 3 the expiry; a DBNull cell leaves that date unset.
            For iQual As Integer = 1 To grdQualifications.Rows.Count - 1
                With objStaff.SiteInfo(msSiteName).Qualifications(CStr(grdQualifications(iQual, 0)))
                    If grdQualifications(iQual, 2) IsNot DBNull.Value Then
                        .Attained.Set = True
                        .Attained.Value = CDate(grdQualifications(iQual, 2))
                    End If
                    If grdQualifications(iQual, 3) IsNot DBNull.Value Then
                        .Expiry.Set = True
                        .Expiry.Value = CDate(grdQualifications(iQual, 3))
                    End If
                End With
            Next

            If GarviDex.ThisLocationIsPayrollBureau Then
                ' The bureau copies the same qualifications to Sites from index 1, so Sites(0)
                ' gets no copy in this loop.
                For iSite As Integer = 1 To objStaff.Sites.Count - 1
                    If objStaff.SiteInfo(CStr(objStaff.Sites(iSite))).Qualifications Is Nothing Then
                        objStaff.SiteInfo(CStr(objStaff.Sites(iSite))).Qualifications = New APIDictionaryList(Of String, Qualification)
                    End If
                    objStaff.SiteInfo(CStr(objStaff.Sites(iSite))).Qualifications.Clear()

                    For iQual As Integer = 1 To grdQualifications.Rows.Count - 1
                        With objStaff.SiteInfo(CStr(objStaff.Sites(iSite))).Qualifications(CStr(grdQualifications(iQual, 0)))
                            If grdQualifications(iQual, 2) IsNot DBNull.Value Then
                                .Attained.Set = True
                                .Attained.Value = CDate(grdQualifications(iQual, 2))
                            End If
                            If grdQualifications(iQual, 3) IsNot DBNull.Value Then
                                .Expiry.Set = True
                                .Expiry.Value = CDate(grdQualifications(iQual, 3))
                            End If
                        End With
                    Next
                Next
            End If
        End If

        With objStaff.CentralOverrides
            .ExcludeFromBudget = chkOverrideExcludeFromBudgetsSet.Checked
            .HideOnClockList = chkOverrideHideOnClockListSet.Checked

            ' SiteInfo is copied into colSiteInfo, through APIClone or a JSON round trip depending
            ' on Core.FASTER. It is then cleared and refilled only for the keys in Sites, so
            ' entries for sites no longer listed are dropped.
            Dim colSiteInfo As New APIDictionaryList(Of String, SiteInfo)
            For iSite As Integer = 0 To objStaff.SiteInfo.Count - 1
                Dim sKey As String = objStaff.SiteInfo.Keys(iSite)
                If Core.FASTER Then
                    colSiteInfo(sKey) = Core.APIClone(Of SiteInfo)(objStaff.SiteInfo(sKey))
                Else
                    colSiteInfo(sKey) = Core.JSONDeserialise(Of SiteInfo)(CStr(SerialiseToJson(objStaff.SiteInfo(sKey), New String() {})))
                End If
            Next

            objStaff.SiteInfo.Clear()

            For iSite As Integer = 0 To objStaff.Sites.Count - 1
                Dim sSite As String = CStr(objStaff.Sites(iSite))
                If colSiteInfo.ContainsKey(sSite) Then
                    objStaff.SiteInfo(sSite) = colSiteInfo(sSite)
                End If

                ' The site override values are applied to every listed site, but only where the
                ' matching central override flag is on.
                With objStaff.SiteInfo(sSite)
                    If objStaff.CentralOverrides.ExcludeFromBudget Then
                        .ExcludeFromBudget = chkOverrideExcludeFromBudgetsValue.Checked
                    End If
                    If objStaff.CentralOverrides.HideOnClockList Then
                        .HideOnClockList = OverrideHideOnClockListCheck.Checked
                    End If
                End With
            Next

            ' Each override flag is stored first. Only when it is on does its value replace the
            ' staff-level value set earlier, such as MaxHours from the extended section, because
            ' this runs later.
            .MaxHours = chkOverrideLimitHoursSet.Checked
            If .MaxHours Then
                objStaff.MaxHours.Set = chkOverrideLimitHoursValue.Checked
                objStaff.MaxHours.Value = CSng(updOverrideLimitHoursValue.Value)
            End If

            .MinHours = chkOverrideMinHoursSet.Checked
            If .MinHours Then
                objStaff.MinHours.Set = chkOverrideMinHoursValue.Checked
                objStaff.MinHours.Value = CSng(updOverrideMinHoursValue.Value)
            End If

            .HideFromNonAdminUsers = chkOverrideHideFromNonAdminSet.Checked
            If .HideFromNonAdminUsers Then
                objStaff.HideFromNonAdminUsers = OverrideHideFromNonAdminCheck.Checked
            End If

            .Mobile = chkOverrideMobileSet.Checked
            If .Mobile Then
                objStaff.MobileNo = NormalizeNumber(txtOverrideMobileValue.Text)
            End If

            .Email = chkOverrideEmailSet.Checked
            If .Email Then
                objStaff.Email = OverrideEmailTextBox.Text
            End If
        End With

        ' From here, later failures still leave the updated object in mStaffMemberToChange for a
        ' retry.
        mStaffMemberToChange = objStaff

        ' The original name and email are captured before Write runs, and the portal change test
        ' below compares against these copies.
        Dim sFirstName As String = mStaffMemberOrig.FirstName
        Dim sSurname As String = mStaffMemberOrig.Surname
        Dim sEmail As String = mStaffMemberOrig.Email

        ' After an earlier failed SaveStaff, detail persistence and Write are skipped, and only
        ' SaveStaff is retried below.
        If Not mbOnboardingFailed Then
            PersistStaffDetail(mStaffDetailToChange)

            If WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.Write(Me, _siteKey, mbOnboarding, mStaffMemberOrig, mStaffMemberToChange, Access.AllowedPayrollOrHR(), mStaffDetailOrig, mStaffDetailToChange, mNoteOrig, mNoteToChange, True) = False Then
                Return False
            End If
        End If

        ' The portal update runs on a background thread that is not waited for, so it runs
        ' alongside SaveStaff. It starts only when the portal is live and the name, email or
        ' mobile clock setting changed.
        If modSportal.SitePortalIsLive(_siteKey) Then
            If sFirstName <> mStaffMemberToChange.FirstName OrElse sSurname <> mStaffMemberToChange.Surname OrElse sEmail <> mStaffMemberToChange.Email OrElse mStaffMemberOrig.AllowMobileClock <> mStaffMemberToChange.AllowMobileClock Then
                Dim thrPortal As New System.Threading.Thread(AddressOf UpdatePortalStaff)
                thrPortal.IsBackground = True
                thrPortal.Start()
            End If
        End If

        ' The result is kept so that a failure makes the next call reuse mStaffMemberToChange and
        ' skip Write.
        mbOnboardingFailed = Not SaveStaff(mStaffMemberToChange)

        If mbOnboardingFailed Then
            Return False
        End If

        Return True

    End Function

End Class
End Namespace
