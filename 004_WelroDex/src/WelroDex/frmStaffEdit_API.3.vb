' Sets up the staff edit form before it is shown. Initialise stores the original and editable
' copies of the staff member, detail and note, plus the parent, site names and mode flags. It then
' adapts tabs and controls to the location's payroll settings and the user's permissions. Two
' flags worked out from the centralised-bureau settings, mbCanEditStaffExt and
' mbCanOnlyEditStaffExt, decide which tabs are removed, which controls show and which of two
' overridable disabling routines runs.
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmStaffEdit_API : Inherits System.Windows.Forms.Form

#Region "Methods"

    Protected Sub Initialise(ByVal stfMemberOrig As StaffListItem, _
                             ByVal stfMemberToChange As StaffListItem, _
                             ByVal stfDetailOrig As StaffDetailListItem, _
                             ByVal stfDetailToChange As StaffDetailListItem, _
                             ByVal FullStaffList As StaffList, _
                             ByVal origNote As String, _
                             ByVal noteToChange As String, _
                             ByVal ForEdit As Boolean, _
                             ByVal ParentForm As iParent, _
                             ByVal MainSiteName As String, _
                             ByVal SiteName As String, _
                             ByVal IsNonPayroll As Boolean, _
                             ByVal Onboarding As Boolean, _
                             ByVal PayDetails As PayDetails)

        ' The pay group is taken as the one in force at the current time.
        mpayUse = _comodFiles.Groups.GetPayGroupAt(Now)

        IsLoadingData = (modSession.Username = "" OrElse modSession.Username = "" OrElse modSession.Username = "")

        mPayDetails = PayDetails

        GetPnlTabsLoc(Me).Visible = IsLoadingData AndAlso modSession.Username <> ""

        ' When the surname is not shown last, the first-name and surname rows swap vertical
        ' positions. The first-name tops are saved first because the first pair of SetBounds calls
        ' overwrites them. With BoundsSpecified.Y only Top changes, so the zero x, width and
        ' height arguments have no effect.
        If Not _comodFiles.LocOpts.ShowSurnameLast Then
            Dim firstNameLabelTop As Integer = GetLblFirstName(Me).Top
            Dim firstNameTop As Integer = GetTxtFirstName(Me).Top
            GetLblFirstName(Me).SetBounds(0, GetLblSurname(Me).Top, 0, 0, BoundsSpecified.Y)
            GetTxtFirstName(Me).SetBounds(0, GetTxtSurname(Me).Top, 0, 0, BoundsSpecified.Y)
            GetLblSurname(Me).SetBounds(0, firstNameLabelTop, 0, 0, BoundsSpecified.Y)
            Me.txtSurname.SetBounds(0, firstNameTop, 0, 0, BoundsSpecified.Y)
        End If

        mStaffMemberOrig = stfMemberOrig
        mStaffMemberToChange = stfMemberToChange

        mStaffDetailOrig = stfDetailOrig
        mStaffDetailToChange = stfDetailToChange

        mFullStaffList = FullStaffList
        mNoteOrig = origNote
        mNoteToChange = noteToChange
        mfrmParent = ParentForm

        mbForEdit = ForEdit

        mbIsNonPayroll = IsNonPayroll

        mbOnboarding = Onboarding

        _siteKey = MainSiteName
        msSiteName = SiteName

        ' The accrual as-at date starts at today.
        SetDateValue(GetAccrueAsAtPicker(Me), DateToString(Now))

        ' Non-payroll and onboarding staff always lose the overrides tab and get full extended
        ' editing. Other staff keep that tab only when payroll is centralised and this location is
        ' the bureau.
        If IsNonPayroll OrElse mbOnboarding Then
            If GetMainTabControl(Me).TabPages.Contains(GetTabOverrides(Me)) Then
                GetMainTabControl(Me).TabPages.Remove(GetTabOverrides(Me))
            End If
            mbCanEditStaffExt = True
            mbCanOnlyEditStaffExt = False
        Else
            If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                If Me.tbcMain.TabPages.Contains(GetTabOverrides(Me)) Then
                    GetMainTabControl(Me).TabPages.Remove(GetTabOverrides(Me))
                End If
            End If
            ' Example: centralised=True and bureau=False give CanEdit=True; if the site also
            ' cannot create staff, OnlyEdit=True. Centralised=True and bureau=True give
            ' CanEdit=False and OnlyEdit=False.
            mbCanEditStaffExt = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau
            mbCanOnlyEditStaffExt = _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau AndAlso Not _comodFiles.GarviDex.Custom.SiteUnderCentralCanCreateStaff
        End If

        ' The bureau location never shows the notes tab.
        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            If Me.tbcMain.TabPages.Contains(GetTabNotes(Me)) Then
                GetMainTabControl(Me).TabPages.Remove(Me.tabNotes)
            End If
        End If

        If Not mbCanEditStaffExt Then
            Me.tbcMain.TabPages.Remove(GetContactInfoTab(Me))
        End If

        ' With fortnightly rosters the hour-limit and minimum-hour labels are blanked.
        If _comodFiles.GarviDex.FortnightlyRoster Then
            GetLimitHoursLabel(Me).Text = ""
            Me.lblOverrideLimitHoursValue.Text = ""
            Me.lblMinRosteredHrs.Text = ""
            Me.lblOverrideMinHoursValue.Text = ""
        End If

        ' The cost-centre panel appears only when cost centres are in use and at least one exists.
        If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.CostCentres.Count > 0 Then
            GetPanelThree(Me).Visible = True
            Me.cboCostCentre.Visible = True
            GetCostCentreLabel(Me).Visible = True
        End If

        ' Extended fields are hidden or made read-only unless extended editing is allowed. The
        ' mobile-app panel also needs the mobile app enabled, and the mobile email button appears
        ' only when editing an existing member.
        GetLblDisplayName(Me).Visible = mbCanEditStaffExt
        Me.txtDisplayName.Visible = mbCanEditStaffExt
        GetTxtMobile(Me).ReadOnly = Not mbCanEditStaffExt
        Me.txtEmail.ReadOnly = Not mbCanEditStaffExt
        GetLimitHoursCheck(Me).Visible = mbCanEditStaffExt
        GetMinRosteredHoursCheck(Me).Visible = mbCanEditStaffExt
        GetExcludeFromBudgetsCheck(Me).Visible = mbCanEditStaffExt
        GetMinRosteredHoursLabel(Me).Visible = mbCanEditStaffExt
        Me.lblLimitHours.Visible = mbCanEditStaffExt
        Me.updLimitHours.Visible = mbCanEditStaffExt
        GetUpdMinHrs(Me).Visible = mbCanEditStaffExt
        GetHideOnClockListCheck(Me).Visible = mbCanEditStaffExt
        GetUsePasswordCheck(Me).Visible = mbCanEditStaffExt
        GetHideOnPrintedRosterCheck(Me).Visible = mbCanEditStaffExt
        GetPnlMobileApp(Me).Visible = mbCanEditStaffExt AndAlso _comodFiles.GarviDex.EnableMobileApp
        GetHideFromNonAdminCheckBox(Me).Visible = mbCanEditStaffExt
        GetMobileEmailButton(Me).Visible = ForEdit

        ' The cost-centre combo is filled only for users who are not restricted to extended
        ' fields.
        If Not mbCanOnlyEditStaffExt Then
            If _comodFiles.GarviDex.UseCostCentres Then
                GetCostCentreLabel(Me).Visible = True
                GetCostCentreCombo(Me).Visible = True
                For i As Integer = 0 To _comodFiles.GarviDex.CostCentres.Count - 1
                    GetCostCentreCombo(Me).Items.Add(_comodFiles.GarviDex.CostCentres(i))
                Next
            End If
        End If

        ' Restricted sites hide both refresh buttons. Accruals count as site-maintained when the
        ' site setting says so or the staff member being changed is non-payroll.
        If mbCanOnlyEditStaffExt Then
            GetRefreshButton(Me).Visible = False
            GetParallelRefreshButton(Me).Visible = False
            DisableControlsUnavailableAtSiteUnderCentral(_comodFiles.GarviDex.SiteMaintainsAccruals OrElse stfMemberToChange.IsNonPayroll)
        Else
            ' A refresh button is shown only if its payroll format opens and supports refreshing
            ' timesheet column codes. If the format cannot be opened, the button keeps its
            ' designed visibility.
            Dim payrollApp As PayrollExporter.IAppInfo = OpenPayrollFormat(Me, _comodFiles.GarviDex.PayrollFormat)
            If payrollApp IsNot Nothing Then
                GetRefreshButton(Me).Visible = CanRefreshTimesheetColumnCodes(payrollApp)
            End If

            ' The parallel format is checked only when parallel payrolls run.
            If _comodFiles.GarviDex.RunningParallelPayrolls Then
                Dim parallelApp As PayrollExporter.IAppInfo = OpenPayrollFormat(Me, _comodFiles.GarviDex.ParallelPayrollFormat)
                If parallelApp IsNot Nothing Then
                    Me.btnDBParallelRefresh.Visible = CanRefreshTimesheetColumnCodes(parallelApp)
                End If
            End If

            DisableControlsUnavailableToSites()
        End If

        ' The mobile client box is always disabled here.
        GetMobileClientBox(Me).Enabled = False

        ' For users without admin financial permission who are editing a member hidden from
        ' non-admins, the rates grid and budget exclusion are hidden. In edit mode these users
        ' also cannot change the hide flag.
        If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            If mbForEdit Then
                If mStaffMemberToChange.HideFromNonAdminUsers Then
                    GetRatesGrid(Me).Visible = False
                    Me.chkExcludeFromBudgets.Visible = False
                End If
                Me.HideFromNonAdminCheck.Enabled = False
            End If
        End If

        GetBtnEditOnboard(Me).Visible = False

    End Sub

    ''' <summary>
    ''' Overridable so a subclass can choose how allowances are hidden.
    ''' </summary>
    Protected Overridable Sub HideAllowances()
        Me.tbcMain.TabPages.Remove(Me.tabAllow)
    End Sub

    ''' <summary>
    ''' The form-level call lists the general group, the tab control and the OK and Cancel buttons.
    ''' Later calls pass the general group, pay details tab, allowances tab and display-options
    ''' panel, each with its own list.
    ''' </summary>
    Protected Overridable Sub DisableControlsUnavailableAtSiteUnderCentral(ByVal AccrualsMaintainedAtSite As Boolean)
        SelectiveDisable(Me, New Control() {Me.grpGeneral, Me.tbcMain, Me.btnOK, GetBtnCancel(Me)})

        ' When accruals are kept at the site, the start date picker and its label join the general
        ' group's list; otherwise they are left out.
        If AccrualsMaintainedAtSite Then
            SelectiveDisable(Me.grpGeneral, New Control() {GetLblDisplayName(Me), GetTxtDisplayName(Me), GetEmailLabel(Me), GetTxtEmail(Me), GetTxtMobile(Me), GetLabel2(Me), GetDteStart(Me)})
        Else
            SelectiveDisable(Me.grpGeneral, New Control() {Me.lblDisplayName, GetTxtDisplayName(Me), Me.EmailLabel, GetTxtEmail(Me), Me.txtMobile})
        End If

        SelectiveDisable(Me.tabPayDetails, New Control() {GetUpdMinHrs(Me), GetUpdLimitHours(Me), Me.chkLimitHours, GetMinRosteredHoursCheck(Me), GetLimitHoursLabel(Me), GetMinRosteredHoursLabel(Me), Me.updLimitHours, Me.updMinHrs, GetDepartmentLabel(Me), Me.cboDepartment, Me.grdDepts, Me.lblWDL, GetWdlHoursLabel(Me), GetWdlUpDown(Me)})
        ' The allowances tab is passed with no controls listed.
        SelectiveDisable(Me.tabAllow, Nothing)
        SelectiveDisable(Me.pnlWhereToShow, New Control() {Me.chkExcludeFromBudgets, GetHideOnClockListCheck(Me), Me.chkHideOnPrintedRoster, GetUsePasswordCheck(Me), GetChkMobile(Me), GetHideFromNonAdminCheckBox(Me)})
    End Sub

    ''' <summary>
    ''' Used for unrestricted users. When the mobile app is disabled, the mobile checkbox is passed
    ''' with only the new-mobile-app checkbox listed.
    ''' </summary>
    Protected Overridable Sub DisableControlsUnavailableToSites()
        If Not _comodFiles.GarviDex.EnableMobileApp Then
            SelectiveDisable(Me.chkMobile, {Me.chkNewMobileApp})
        End If
    End Sub

#End Region

End Class
End Namespace
