' Validates the staff edit form before it is saved. Checks run in a fixed order: payroll/HR, pay
' group, qualification renewal dates, shift template start, date of birth, locations, onboarding
' fields, hours limits, department, main store and payroll code, name, contracted and override
' hours, rates, cost centre, and removed sites. The first check that fails shows its message,
' usually brings the relevant section into view through the main scroll panel, focuses the
' offending control and returns False. Only the first problem is reported, so the order of the
' blocks decides which error the user sees. The checks read form fields such as mOrig,
' mbCanEditStaffExt and mbStoreReq, and settings under _comodFiles.
Imports WelroDex.StaffUtilsv2_0
Imports Win = System.Windows.Forms

Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
  Inherits frmStaffEdit_API

  ''' <summary>
  ''' Returns True only when every check passes. A False result means a message has already been
  ''' shown, except when the opening payroll/HR check fails, because this method shows nothing for
  ''' that case.
  ''' </summary>
  Protected Overrides Function ErrorFocus() As Boolean
    Dim sError As String, sFullName As String
    Dim iGroupIdx As Integer, iRow As Integer, iQual As Integer
    Dim bNoSplits As Boolean, iTmpl As Integer, iDay As Integer
    Dim dTemplateStart As Date, dFirstTs As Date, dDOB As Date
    Dim sPayGroupBatch As String, iPayLevelIndex As Integer
    Dim iMainSite As Integer, iPayrollSite As Integer
    Dim grDet As frmStaffEdit_API.SiteDetail
    Dim bCodeChanged As Boolean, bMainSiteChanged As Boolean, bNotTerminated As Boolean
    Dim sStaffCode As String, sMsg As String
    Dim iRateRow As Integer
    Dim colSites As List(Of String), colRemoved As List(Of String)
    Dim iChk As Integer, iSite As Integer
    Dim mUse As modAPIStaffv2_0.SiteUsage
    Dim sSiteList As String, iUse As Integer
    Dim siteItem As modAPIStaffv2_0.SiteUsage.Item
    Dim grdQuals As NewFlexGrid, oArgs As Object(), bCopyBack As Boolean(), oResult As Object

    ' A False result from FocusPayrollOrHRError stops validation at once, so none of the later
    ' checks run.
    If Not FocusPayrollOrHRError(Me) Then
      Return False
    End If

    'pay group
    If GetNewComboSelectedIndex(ncoPayGroup) = -1 Then
      ' Like most failing checks, this sets the main scroll panel's indexed property, or
      ' scrMain(True), to a section string before showing its message.
      CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = CStr(GetItemByIndex(40184))
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(420946), MsgBoxStyle.OkOnly, Nothing)
      FocusControl3(ncoPayGroup)
      Return False
    End If

    'qualifications that need renewal must have a date
    If mbCanEditStaffExt OrElse mPayDetails.QualsControlledByCentral Then
      ' Row 0 is the header row, so the check needs at least one data row, and the loop starts at
      ' 1.
      If CType(GetGridRows11(GetQualificationsGrid2(Me)), C1.Win.C1FlexGrid.RowCollection).Count > 1 Then
        For iRow = 1 To GetRowCount(GetGridRows11(GetQualificationsGrid2(Me))) - 1
          grdQuals = CType(GetQualificationsGrid2(Me), NewFlexGrid)
          oArgs = New Object() {GetGridCell4(grdQuals, iRow, 0)}
          bCopyBack = New Boolean() {True}
          ' This late-bound call passes the qualification name from column 0 as its argument. When
          ' bCopyBack(0) comes back True, the possibly changed argument is written back into the
          ' cell. The result is converted to an index, and -1 means no matching qualification, so
          ' that row is skipped.
          oResult = LateGetMember3(_comodFiles.Qualification, Nothing, GetItemByIndex(16690), oArgs, Nothing, Nothing, bCopyBack)
          If bCopyBack(0) Then
            grdQuals(iRow, 0) = GetObjectValueCopy(oArgs(0))
          End If
          iQual = ToInt(oResult)

          If iQual <> -1 Then
            If _comodFiles.Qualification(iQual).RequiresRenewal Then
              ' A renewal date counts as missing when column 3 holds the default Date value (New
              ' Date) or DBNull. Any other value, including an unparseable one, passes this test.
              If (IsDate(GetGridCell4(GetQualificationsGrid2(Me), iRow, 3)) AndAlso
                  IsObjectEqual(GetGridCell4(GetQualificationsGrid2(Me), iRow, 3), New Date, False)) OrElse
                  CType(GetQualificationsGrid2(Me), C1.Win.C1FlexGrid.C1FlexGridBase)(iRow, 3) Is DBNull.Value Then
                scrMain(True) = StringResources2.StringTable.GetMessageText(378648)
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(378980) & _comodFiles.Qualification(iQual).Name & CStr(GetItemByIndex(421046)), MsgBoxStyle.OkOnly, Nothing)
                CType(GetQualificationsGrid2(Me), C1.Win.C1FlexGrid.C1FlexGridBase).Select(iRow, 0)
                Return False
              End If
            End If
          End If
        Next
      End If
    End If

    'shift template start day
    If mbCanEditStaffExt Then
      ' The template checks run only if at least one day of a standard shift template has splits.
      ' If the leave template tab is not present, bNoSplits stays True and the checks are skipped.
      bNoSplits = True
      If TabPagesContain(GetTabPages2(GetMainTabControl2(Me)), GetLeaveTemplateTab2(Me)) Then
        For iTmpl = 0 To GetShiftTemplateCount2(mStandardShifts) - 1
          For iDay = 0 To mStandardShifts(iTmpl).Days.Count() - 1
            If GetSplitCount(mStandardShifts(iTmpl).Days(iDay).Splits) > 0 Then
              bNoSplits = False
              Exit For
            End If
          Next
          ' The inner Exit For leaves only the day loop, so this second exit stops the template
          ' loop once a split has been found.
          If Not bNoSplits Then Exit For
        Next
      End If

      If Not bNoSplits Then
        ' The picker value is formatted with a format string and parsed back before the weekday
        ' comparison.
        dTemplateStart = TextToDate(Format(GetPickerValue(GetTemplateFromPicker(Me)), CStr(GetItemByIndex(17108))))
        ' With Monday as the first day, GetWeekday gives 1 to 7, so subtracting 1 gives a
        ' Monday-based index from 0 to 6. For example, Wednesday gives 3 - 1 = 2. The message adds
        ' the 1 back for GetWeekdayName.
        If GetWeekday(dTemplateStart, FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex Then
          CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = CStr(GetItemByIndex(78944))
          MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(421152)) & CStr(GetWeekdayName(_comodFiles.GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday)) & CStr(GetItemByIndex(17374)), MsgBoxStyle.OkOnly, Nothing)
          SelectControl(GetTemplateFromPicker(Me))
          Return False
        End If

        ' For fortnightly rosters, the template must also start exactly on a timesheet boundary.
        ' Stepping 14 days from the first timesheet start gives the first boundary on or after the
        ' template start. For example, with the first timesheet on day 0, a template on day 14
        ' lands on day 14 and passes, while a template on day 21 lands on day 28 and fails. A
        ' first timesheet later than the template start never loops and fails unless the two dates
        ' are equal.
        If _comodFiles.GarviDex.FortnightlyRoster Then
          dFirstTs = _comodFiles.SiteSettings.StartDateOfFirstTimesheet
          Do While dFirstTs < dTemplateStart
            dFirstTs = dFirstTs.AddDays(14)
          Loop
          If CompareDates3(dFirstTs, dTemplateStart) <> 0 Then
            CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = StringResources2.StringTable.GetMessageText(78944)
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(421236)), MsgBoxStyle.OkOnly, Nothing)
            CType(GetTemplateFromPicker(Me), Control).Select()
            Return False
          End If
        End If
      End If
    End If

    'date of birth
    If CompareStrings20(GetDateValue(GetDobDate(Me)), "", False) <> 0 Then
      ' A date of birth that cannot be parsed is reported with the same message as one that is too
      ' recent.
      Try
        dDOB = TextToDate(GetDateValue(ndtDOB))
      Catch exDob As Exception
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(421578)), MsgBoxStyle.Exclamation, Nothing)
        FocusControl3(GetDobDate(Me))
        Return False
      End Try

      ' The date of birth must be earlier than this moment yesterday. A birth date of today is
      ' rejected, because its midnight is later than that moment.
      If dDOB >= GetNow().AddDays(-1) Then
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(421578)), MsgBoxStyle.Exclamation, Nothing)
        CType(GetDobDate(Me), Control).Focus()
        Return False
      End If
    Else
      ' With no date of birth, the pay group batch is taken from the main store's site. When that
      ' site names a separate payroll site, that site's batch is used instead. The batch stays
      ' empty when no store is chosen or a site is not found.
      sPayGroupBatch = ""
      If CompareStrings20(GetSortedComboText(ncoMainStore), "", False) <> 0 Then
        iMainSite = _comodFiles.GarviDex.Sites.IndexOf(CStr(GetSortedComboText(ncoMainStore)))
        If iMainSite <> -1 Then
          If CompareStrings20(_comodFiles.GarviDex.Sites(iMainSite).SeparatePayrollForMainSite, "", False) = 0 Then
            sPayGroupBatch = _comodFiles.GarviDex.Sites(iMainSite).PayGroupBatch
          Else
            iPayrollSite = IndexOfSite(_comodFiles.GarviDex.Sites, _comodFiles.GarviDex.Sites(iMainSite).SeparatePayrollForMainSite)
            If iPayrollSite <> -1 Then
              sPayGroupBatch = _comodFiles.GarviDex.Sites(iPayrollSite).PayGroupBatch
            End If
          End If
        End If
      End If

      ' Pay level, pay group and batch together identify the level. Age-based levels need a date
      ' of birth, so one here blocks the save.
      iPayLevelIndex = IndexOfLevel(_comodFiles.PayLevels, GetNewComboText(GetPayLevelCombo3(Me)), GetNewComboText(ncoPayGroup), sPayGroupBatch)
      If iPayLevelIndex <> -1 Then
        If _comodFiles.PayLevels(iPayLevelIndex).IsAgeBased Then
          MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(421428)), MsgBoxStyle.OkOnly, Nothing)
          CType(GetDobDate(Me), Control).Focus()
          Return False
        End If
      End If
    End If

    'locations
    If Not nckNoClockIn.Checked Then
      ' The locations prompt applies only to staff who may clock in, when the mobile group check
      ' is off and extended editing is allowed. Answering Yes returns to the locations list, and
      ' No lets validation continue.
      If Not CType(GetMobileNewGroupCheck(Me), uctGroupCheck)(False) AndAlso mbCanEditStaffExt Then
        If RosterRules2.StaffRosterHelpers.UsesLocations() AndAlso CType(GetLocationsListView2(Me), NewListView).CheckedItems().Count = 0 Then
          If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(970842), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
            scrMain(True) = CStr(GetItemByIndex(419304))
            FocusControl3(GetLocationsListView2(Me))
            Return False
          End If
        End If
      End If
    End If

    'email for onboarding
    If mbOnboarding AndAlso CompareStrings20(GetNewTextBoxText(ntbEmail), "", False) = 0 Then
      ' Staff being onboarded must have an email address.
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(422112), MsgBoxStyle.OkOnly, Nothing)
      FocusNewTextBox(GetNewEmailTextBox(Me))
      Return False
    End If

    'pay level auto adjust
    If CompareStrings20(CType(ReadPayLevelAutoAdjust(Me), NewCombo).Text, GetItemByIndex(422186), False) <> 0 AndAlso
        CompareStrings20(CType(GetPayLevelAutoAdjustPicker(Me), NewuctDate).Value, "", False) = 0 Then
      ' Any auto-adjust combo entry other than the one GetItemByIndex(422186) returns requires an
      ' adjustment date.
      CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = CStr(GetItemByIndex(40184))
      ' Unlike the other checks, this message goes through the ShowMessage overload that takes a
      ' caption, buttons and an icon.
      ShowMessage(Me, ConcatThreeStrings8(StringResources2.StringTable.GetMessageText(422206), GetComboText(cboPayLevelAutoAdjust), StringResources2.StringTable.GetMessageText(422268)), GetItemByIndex(422458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      FocusControl3(ndtPayLevelAutoAdjust)
      Return False
    End If

    'limit hours
    If CType(GetLimitHoursCheckBox(Me), uctGroupCheck)(False) AndAlso CompareDecimals(nudLimitHours.Value, 0D) = 0 Then
      ' CompareDecimals returns 0 for equal values, so a ticked limit with a value of zero is
      ' rejected.
      CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = CStr(GetItemByIndex(969256))
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(422492)), MsgBoxStyle.OkOnly, Nothing)
      FocusControl3(GetLimitHoursNumeric(Me))
      Return False
    End If

    'minimum hours
    If CType(GetMinHoursCheckBox(Me), uctGroupCheck)(False) AndAlso CompareDecimals(CType(ReadMinHoursUpDown(Me), NumericUpDown).Value, 0D) = 0 Then
      ' Same rule as the limit hours check, applied to minimum hours.
      scrMain(True) = StringResources2.StringTable.GetMessageText(969256)
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(422638), MsgBoxStyle.OkOnly, Nothing)
      nudMinHours.Focus()
      Return False
    End If

    'override limit hours
    If CType(GetOverrideLimitHoursSetCheckBox(Me), uctGroupCheck)(False) AndAlso
        CType(GetOverrideLimitHoursValueCheckBox(Me), uctGroupCheck)(False) AndAlso
        CompareDecimals(GetNumericValue2(GetOverrideLimitHoursValueNumeric(Me)), 0D) = 0 Then
      ' The override limit is checked only when both its set and value boxes are ticked. This
      ' check reuses the message from the limit hours check.
      scrMain(True) = CStr(GetItemByIndex(354794))
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(422492)), MsgBoxStyle.OkOnly, Nothing)
      FocusControl3(GetOverrideLimitHoursValueNumeric(Me))
      Return False
    End If

    'override minimum hours
    If nchkOverrideMinHoursSet(False) AndAlso
        CType(GetOverrideMinHoursValueCheckBox(Me), uctGroupCheck)(False) AndAlso
        GetNumericValue2(GetOverrideMinHoursValueNumeric(Me)) = 0D Then
      ' Like the override limit, this needs both boxes ticked and a zero value, and it reuses the
      ' minimum hours message.
      scrMain(True) = CStr(GetItemByIndex(354794))
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringResources2.StringTable.GetMessageText(422638), MsgBoxStyle.OkOnly, Nothing)
      FocusControl3(GetOverrideMinHoursValueNumeric(Me))
      Return False
    End If

    'department
    If mbAllowSetDept AndAlso CType(ReadDepartmentCombo(Me), NewCombo).SelectedIndex = -1 Then
      ' A department is required only when the form allows setting one. No control is focused for
      ' this check.
      CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = CStr(GetItemByIndex(969256))
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(422768)), MsgBoxStyle.OkOnly, Nothing)
      Return False
    End If

    'main store & payroll code
    If mbStoreReq Then
      ' The main store combo's indexed property returns -1 when no store is selected.
      If CType(GetMainStoreCombo(Me), uctSortedCombo)(False) = -1 Then
        CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = StringResources2.StringTable.GetMessageText(969240)
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(422870)), MsgBoxStyle.OkOnly, Nothing)
        CType(GetMainStoreCombo(Me), Control).Focus()
        Return False
      End If

      ' grDet is the SiteDetail stored as the key of the selected store entry. It supplies the
      ' site and main site names for the duplicate checks below.
      grDet = CType(GetSortedComboKey(cboStore), frmStaffEdit_API.SiteDetail)
      ' The code counts as changed only when it is non-empty after trimming and differs from the
      ' original external payroll code. Clearing the code does not count as a change.
      bCodeChanged = CompareStrings20(TrimText(CType(GetNewPayrollCodeTextBox(Me), NewTextBox).Text), "", False) <> 0 AndAlso
                     CompareStrings20(TrimText(GetNewTextBoxText(GetNewPayrollCodeTextBox(Me))), mOrig.ExternalPayrollCode, False) <> 0
      ' The main site counts as changed only when the original record had sites, and both the
      ' selected site and its main site differ from the first original site.
      bMainSiteChanged = ToBool(mOrig.Sites.Count > 0 AndAlso
                                grDet.SiteName <> GetUniqueItem(mOrig.Sites, 0) AndAlso
                                IsNotEqual(grDet.MainSiteName, mOrig.Sites(0), False))
      ' Staff count as not terminated when termination is unticked, or when the termination date
      ' is today or later.
      bNotTerminated = If(CType(GetTerminateGroupBox(Me), uctGroupCheck)(False),
                          TextToDate(CType(GetTerminateDatePicker2(Me), DateTimePicker).Value.ToShortDateString()) >= CDate(Now.ToShortDateString()),
                          True)

      ' The duplicate payroll code lookup runs only when the code or main site changed, or the
      ' original record was terminated before now. It also requires that the staff member is not
      ' being terminated in the past.
      If bCodeChanged OrElse WasStaffTerminatedBefore2(mOrig, Now) OrElse bMainSiteChanged Then
        If bNotTerminated Then
          sStaffCode = modAPIStaffv2_0.GetStaffCodeForPayrollCode(mStaffMemberToChange, txtPayrollCode.Text.Trim(), grDet.SiteName, False)
          ' A code is reported as a duplicate when the lookup returns a staff code, the selected
          ' site was not one of the original sites, and duplicate payroll codes are not allowed.
          If (CompareStrings20(sStaffCode, "", False) <> 0 AndAlso Not mOrig.Sites.Contains(grDet.SiteName)) And
              Not _comodFiles.GarviDex.AllowDuplicatePayrollCode Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatTwoStrings(modAPIStaffv2_0.StaffName(msSiteName, mStaffMemberToChange, False, True, sStaffCode, _comodMain.UsingXero(False), IsPayrollMode2(), False, False, "", False, False), GetItemByIndex(422974))), MsgBoxStyle.OkOnly, Nothing)
            Return False
          End If
        End If
      End If
      grDet = Nothing
    End If

    'name must not already exist
    sFullName = ""
    ' The full name is the surname alone, the first name alone, or both joined by a separator
    ' string. For example, first name "Ann" with a blank surname gives "Ann".
    If CStr(GetNewTextBoxText(GetFirstNameTextBox(Me))).Trim() = "" Then
      sFullName = TrimText(GetNewTextBoxText(ntbSurname))
    ElseIf CompareStrings20(ntbSurname.Text.Trim(), "", False) = 0 Then
      sFullName = CStr(GetNewTextBoxText(GetFirstNameTextBox(Me))).Trim()
    Else
      sFullName = CStr(ConcatThreeStrings8(TrimText(GetNewTextBoxText(ntbFirstName)), GetItemByIndex(4832), CType(GetSurnameTextBox2(Me), NewTextBox).Text.Trim()))
    End If

    ' The name check is skipped for staff terminated with a date before today. A termination date
    ' of today or later still checks the name.
    If Not ngcTerminate(False) OrElse
        CompareDates3(TextToDate(GetPickerValue(GetTerminateDatePicker2(Me)).ToShortDateString()), TextToDate(GetNow().ToShortDateString())) >= 0 Then
      ' CheckUpdateOk receives the parent form, the main store text, the full name and a flag that
      ' is True when adding. Any non-empty result is an error message.
      sError = CStr(CheckUpdateOk(mfrmParent, GetSortedComboText(GetMainStoreCombo(Me)), sFullName, Not mbForEdit))
      If sError <> "" Then
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, sError, MsgBoxStyle.Exclamation, Nothing)
        ntbFirstName.Focus()
        Return False
      End If
    End If

    'contracted hours per week
    iGroupIdx = FindGroupIndex(mpayUse, GetNewComboText(GetPayGroupCombo(Me)))
    ' Contracted hours of zero are rejected when hours are required. The message text in the
    ' middle depends on how the pay group is paid.
    If mbHrsPerReq AndAlso CompareDecimals(nudHours.Value, 0D) = 0 Then
      sMsg = StringResources2.StringTable.GetMessageText(125882)
      ' The default text stays only when the group does not use weekly salary, and either it uses
      ' fortnightly salary or the site uses fortnightly timesheets. Every other case uses the
      ' alternative text.
      If iGroupIdx <> -1 AndAlso GroupUsesWeeklySalary(mpayUse.Groups(iGroupIdx)) Then
        sMsg = CStr(GetItemByIndex(125904))
      ElseIf Not (iGroupIdx <> -1 AndAlso GroupUsesFortnightlySalary(mpayUse.Groups(iGroupIdx))) AndAlso
          Not _comodFiles.GarviDex.FortnightlyTimesheet Then
        sMsg = CStr(GetItemByIndex(125904))
      End If
      CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = CStr(GetItemByIndex(40184))
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatThreeStrings8(GetItemByIndex(338638), sMsg, GetItemByIndex(338700))), MsgBoxStyle.OkOnly, Nothing)
      FocusControl3(GetHoursUpDown(Me))
      Return False
    End If

    'override hours
    If mbOverrideReq AndAlso CType(GetOverrideHoursCheck(Me), uctGroupCheck)(False) AndAlso
        GetNumericValue2(GetOverrideHoursNumeric(Me)) = 0D Then
      ' Override hours of zero are rejected only when override hours are required and the override
      ' box is ticked.
      scrMain(True) = CStr(GetItemByIndex(40184))
      MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(423068)), MsgBoxStyle.OkOnly, Nothing)
      FocusControl3(nudOverrideHours)
      Return False
    End If

    ' Forms limited to extended editing skip the rate and cost centre checks.
    If Not mbCanOnlyEditStaffExt Then
      'rates
      If Not _comodFiles.GarviDex.AllowZeroAltRates Then
        ' Rows start at 1. A row is checked only when it is visible and its Tag converts to True.
        ' A zero in column 1 is reported with the row's column 0 text.
        For iRateRow = 1 To GetRowAddCount(CType(GetRatesGrid3(Me), uctGrid).usrRows) - 1
          If IsRowVisible(GetUsrRow(ngrRates, iRateRow)) AndAlso ToBool(CType(GetUsrRow(ngrRates, iRateRow), uctGrid.rowInfo).Tag) Then
            If GetCellValue5(GetCell(GetRatesGrid3(Me), 1, iRateRow)) = 0 Then
              CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = CStr(GetItemByIndex(964320))
              MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ToStringValue8(ConcatObjects(StringResources2.StringTable.GetMessageText(971262), CType(GetCell(GetRatesGrid3(Me), 0, iRateRow), uctGrid.cellInfo).Value) & GetItemByIndex(338700))), MsgBoxStyle.OkOnly, Nothing)
              CType(GetRatesGrid3(Me), Control).Focus()
              Return False
            End If
          End If
        Next
      End If

      'cost centre
      If _comodFiles.GarviDex.UseCostCentres AndAlso GetNewComboSelectedIndex(GetCostCentreCombo2(Me)) = -1 Then
        ' A cost centre is required only when the site uses cost centres.
        CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel)(True) = CStr(GetItemByIndex(321170))
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(423194)), MsgBoxStyle.OkOnly, Nothing)
        FocusControl3(GetCostCentreCombo2(Me))
        Return False
      End If
    End If

    'sites removed from this staff member
    If mbForEdit AndAlso mbStoreReq Then
      ' colSites collects every site the staff member will still work at. These are the selected
      ' store, the checked also-works-at sites when other stores are required, and the main
      ' store's main site if it is not already listed.
      colSites = New List(Of String)
      colSites.Add(CType(GetSortedComboKey(GetStoreCombo(Me)), frmStaffEdit_API.SiteDetail).SiteName)
      If mbOtherStoresReq Then
        For iChk = 0 To GetListViewItemCount2(CType(GetAlsoWorksAtListView(Me), NewListView).CheckedItems()) - 1
          colSites.Add(CStr(ToStringValue8(GetItemTag(nlvAlsoWorksAt.CheckedItems()(iChk)))))
        Next
      End If
      If Not colSites.Contains(CStr(GetMainSiteName2(CType(GetSortedComboKey(ncoMainStore), frmStaffEdit_API.SiteDetail)))) Then
        colSites.Add(CStr(GetMainSiteName2(CType(GetSortedComboKey(ncoMainStore), frmStaffEdit_API.SiteDetail))))
      End If

      ' colRemoved starts as the original sites and keeps only those absent from colSites. For
      ' example, original sites A, B and C with current sites A and C leave B. Walking backwards
      ' lets RemoveAt drop items without shifting the indexes that are still to be visited.
      colRemoved = modRosterPublishing._ToList(mOrig.Sites)
      For iSite = GetStringListCount(colRemoved) - 1 To 0 Step -1
        If colSites.Contains(colRemoved(iSite)) Then
          colRemoved.RemoveAt(iSite)
        End If
      Next

      If colRemoved.Count > 0 Then
        mUse = Nothing
        ' mUse is cleared before the call. A False result from ValidateSiteRemoval ends validation
        ' without a message from this method.
        If Not modAPIStaffv2_0.ValidateSiteRemoval(Me, msSiteName, mOrig.Mongo_Id, colRemoved, mUse, True) Then
          Return False
        End If

        ' Any usage items left in mUse after the call block the save, and each site's usage is
        ' listed in one message.
        If GetSiteItemCount(mUse) > 0 Then
          sSiteList = ""
          ' Each site line lists paysheet start dates when it has no timesheets, timesheet dates
          ' when it has no paysheets, and both when it has both.
          For iUse = 0 To GetSiteItemCount(mUse) - 1
            siteItem = CType(GetSiteUsageAt(mUse, iUse), modAPIStaffv2_0.SiteUsage.Item)
            sSiteList = sSiteList & CStr(GetItemByIndex(4824)) & CStr(GetFullSiteName10(_comodFiles.GarviDex, siteItem.SiteName))
            If GetSiteUsageDetailCount(siteItem.Timesheets) = 0 Then
              sSiteList = CStr(ConcatStrings13(sSiteList, StringResources2.StringTable.GetMessageText(423298), siteItem.GetPaysheetStartDatesString, GetItemByIndex(16844)))
            ElseIf GetSiteUsageDetailCount(siteItem.Paysheets) = 0 Then
              sSiteList = CStr(ConcatStrings13(sSiteList, StringResources2.StringTable.GetMessageText(423344), GetTimesheetStartDates(siteItem), GetItemByIndex(16844)))
            Else
              sSiteList = CStr(ConcatStringArray(New String() {sSiteList, CStr(GetItemByIndex(423344)), CStr(GetTimesheetStartDates(siteItem)), StringResources2.StringTable.GetMessageText(423392), CStr(GetPaysheetStartDates(siteItem)), CStr(GetItemByIndex(16844))}))
            End If
            siteItem = Nothing
          Next

          MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(423444)) & CType(GetFirstNameTextBox(Me), NewTextBox).Text & CStr(GetItemByIndex(4832)) & CStr(GetNewTextBoxText(GetSurnameTextBox2(Me))) & CStr(GetItemByIndex(423476)) & sSiteList, MsgBoxStyle.OkOnly, Nothing)
          Return False
        End If
      End If
    End If

    'employment basis for onboarding
    If Not mbIsNonPayroll AndAlso
        CompareStrings20(_comodFiles.GarviDex.Flare.APIKey, "", False) <> 0 AndAlso
        _comodFiles.SiteSettings.StaffOnboardingEnabled AndAlso
        Not IsCheckBoxChecked(GetExcludeFromOnboardingCheck2(Me)) Then
      ' The employment basis is required only for payroll staff not excluded from onboarding, when
      ' the Flare API key is set and onboarding is enabled. It is not required when this location
      ' is the payroll bureau of a centralised setup.
      If Not (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau) Then
        If CType(GetFlareEmploymentBasisCombo(Me), NewCombo).SelectedIndex = -1 Then
          scrMain(True) = CStr(GetItemByIndex(243254))
          MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetItemByIndex(423624)), MsgBoxStyle.OkOnly, Nothing)
          FocusControl3(GetFlareEmploymentBasisCombo(Me))
          Return False
        End If
      End If
    End If

    ' Reached only when every check has passed.
    Return True
  End Function

End Class 'frmNewLookStaffEdit_API

End Namespace
