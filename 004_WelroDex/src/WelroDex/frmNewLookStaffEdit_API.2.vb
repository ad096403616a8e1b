' Builds the restyled staff edit form by swapping each original control for a restyled
' counterpart, then setting visibility, enabled state and tab captions from global, site, user and
' access settings. For plain controls the constructor passes the original to
' ControlHelpers.ReplaceControl first and the restyled control second, then keeps both reachable:
' the restyled one goes into its own field and the original is written back to its field. Numeric
' boxes, grids and lists are not replaced; instead their settings are copied onto restyled
' controls the form already has. After the tab list is built, Initialise receives the caller's
' staff data, then tax, super fund and bank account fields are filled and one tab caption is
' dropped when no role allows booking.
Imports ObsaTo.Core
Imports AppSettings

Namespace WelroDex
Partial Public Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    ''' <summary>
    ''' The parameters go unchanged to Initialise, but PayDetails, stfDetailToChange and its
    ''' Taxation, SuperFunds and Payment members are also read directly here, so a Nothing value
    ''' among them fails with NullReferenceException during construction. stfDetailToChange can be
    ''' changed here, because a missing super fund is added to it.
    ''' </summary>
    Sub New(ByVal stfMemberOrig As StaffListItem, ByVal stfMemberToChange As StaffListItem, ByVal stfDetailOrig As StaffDetailListItem, ByVal stfDetailToChange As StaffDetailListItem, ByVal FullStaffList As StaffList, ByVal origNote As String, ByVal noteToChange As String, ByVal ForEdit As Boolean,
                   ByVal ParentForm As iParent, ByVal MainSiteName As String, ByVal SiteName As String, ByVal IsNonPayroll As Boolean, ByVal Onboarding As Boolean, ByVal PayDetails As PayDetails)
        InitializeComponent()
        ' Layout is applied to the designer-built form before any control is swapped, so it runs
        ' while the original controls are still in place.
        ApplyFormLayout(Me)

        ' These temporaries are reused by every swap block below. ctlA and ctlB do not keep a
        ' fixed meaning: in each block the first argument to ReplaceControl is the original
        ' control, and that same variable is later cast back to the original type. Read each block
        ' by its ReplaceControl call, not by the variable names.
        Dim ctlA As Control
        Dim ctlB As Control
        Dim oldUpDown As NumericUpDown
        Dim newUpDown As NewNumericUpDown
        Dim oldGrid As uctGrid
        Dim newGrid As NewuctGrid
        Dim oldList As ListView
        Dim newList As NewListView
        Dim oldDataGrid As DataGridView
        Dim newDataGrid As NewDataGridView
        Dim oldFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim newFlexGrid As NewFlexGrid

        ' Each block has the same three steps: fetch the original and restyled control, swap them,
        ' then store both. The restyled field is set second, and the original is written back last
        ' with its own type.
        ctlA = txtPayrollCode
        ctlB = CType(GetNewPayrollCodeTextBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewPayrollCodeTextBox(Me, CType(ctlB, NewTextBox))
        SetPayrollCodeTextBox(Me, CType(ctlA, TextBox))

        ctlB = txtEmail
        ctlA = CType(GetNewEmailTextBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewEmailBox(Me, CType(ctlA, NewTextBox))
        SetEmailBox(Me, CType(ctlB, TextBox))

        ctlA = txtFirstName
        ctlB = CType(GetFirstNameTextBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        ' Some blocks assign the field directly instead of calling a Set helper. The pairing of
        ' restyled and original control is the same either way.
        ntbFirstName = CType(ctlB, NewTextBox)
        SetFirstNameBox(Me, CType(ctlA, TextBox))

        ' Date controls follow the same pattern: the original uctDate is swapped for a NewuctDate,
        ' and both references are stored.
        ctlB = CType(GetDateOfBirthPicker(Me), Control)
        ctlA = CType(GetDobDate(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewDateOfBirthPicker(Me, CType(ctlA, NewuctDate))
        SetDateOfBirthPicker(Me, CType(ctlB, uctDate))

        ctlA = CType(GetMobileTextBox(Me), Control)
        ctlB = CType(GetNewMobileTextBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewMobileBox(Me, CType(ctlB, NewTextBox))
        SetMobileBox(Me, CType(ctlA, TextBox))

        ctlB = CType(GetSurnameTextBox(Me), Control)
        ctlA = CType(GetSurnameTextBox2(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        ntbSurname = CType(ctlA, NewTextBox)
        SetSurnameBox(Me, CType(ctlB, TextBox))

        ' For combos the original goes back into cboPayGroup as a ComboBox, and the restyled
        ' NewCombo is stored through its setter.
        ctlA = CType(GetPayGroupCombo2(Me), Control)
        ctlB = CType(GetPayGroupCombo(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewPayGroupCombo(Me, CType(ctlB, NewCombo))
        cboPayGroup = CType(ctlA, ComboBox)

        ctlB = cboPayLevel
        ctlA = CType(GetPayLevelCombo3(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        ncoPayLevel = CType(ctlA, NewCombo)
        cboPayLevel = CType(ctlB, ComboBox)

        ctlA = cboPayLevelAutoAdjust
        ctlB = CType(ReadPayLevelAutoAdjust(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNcoPayLevelAutoAdjust(Me, CType(ctlB, NewCombo))
        cboPayLevelAutoAdjust = CType(ctlA, ComboBox)

        ctlB = CType(GetPayLevelAutoAdjustDatePicker(Me), Control)
        ctlA = ndtPayLevelAutoAdjust
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewPayLevelAutoAdjustPicker(Me, CType(ctlA, NewuctDate))
        SetPayLevelAutoAdjustDatePicker(Me, CType(ctlB, uctDate))

        ctlA = CType(GetHoursLabel2(Me), Control)
        ctlB = CType(GetHoursLabel3(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nlbHours = CType(ctlB, NewLabel)
        SetHoursLabel(Me, CType(ctlA, Label))

        ' Numeric up-downs are not passed to ReplaceControl. The original is passed first and the
        ' restyled box second to CopyNumericUpDownSettings, and the restyled box is one the form
        ' already has. Both fields are then written back.
        oldUpDown = CType(GetUpdHours2(Me), NumericUpDown)
        newUpDown = nudHours
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        nudHours = newUpDown
        updHours = oldUpDown

        ctlB = CType(ReadManualHoursCheck(Me), Control)
        ctlA = CType(ReadNckManualHours(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        nckManualHours = CType(ctlA, NewGroupCheck)
        SetManualHoursCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = CType(GetManualHoursButton2(Me), Control)
        ctlB = nbtManualHours
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewManualHoursButton(Me, CType(ctlB, NewButton))
        SetManualHoursButton(Me, CType(ctlA, Button))

        ' Group checks are swapped like plain controls. The original is kept as a uctGroupCheck
        ' and the replacement is stored as a NewGroupCheck.
        ctlB = chkOverride
        ctlA = nckOverrideHours
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        nckOverrideHours = CType(ctlA, NewGroupCheck)
        SetOverrideCheck(Me, CType(ctlB, uctGroupCheck))

        oldUpDown = CType(ReadUpdHrsBefore(Me), NumericUpDown)
        newUpDown = CType(GetOverrideHoursNumeric(Me), NewNumericUpDown)
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetNudOverrideHours(Me, newUpDown)
        updHrsBefOT = oldUpDown

        ' Grids, list views, data grids and flex grids each use their own ControlHelpers copy
        ' routine with the original first, the restyled control second and a True third argument.
        ' They do not go through ReplaceControl.
        oldGrid = CType(GetRatesGrid2(Me), uctGrid)
        newGrid = CType(GetRatesGrid3(Me), NewuctGrid)
        ControlHelpers.CopyUctGridSettings(oldGrid, newGrid, True)
        SetNewRatesGrid(Me, newGrid)
        SetRatesGrid(Me, oldGrid)

        oldList = lvwEntitlements
        newList = nlvEntitlements
        ControlHelpers.CopyListViewSettings(oldList, newList, True)
        nlvEntitlements = newList
        SetEntitlementsListView(Me, oldList)

        oldDataGrid = CType(GetAllowGridView(Me), DataGridView)
        newDataGrid = CType(GetAllowDeductGroupBox(Me), NewDataGridView)
        ControlHelpers.CopyDataGridViewSettings(oldDataGrid, newDataGrid, True)
        SetNewAllowGridView(Me, newDataGrid)
        SetAllowGridView(Me, oldDataGrid)

        ctlA = CType(GetCasLoadedLabel(Me), Control)
        ctlB = CType(GetCasLoadLabel(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nlbCasLoad = CType(ctlB, NewLabel)
        SetCasLoadedLabel(Me, CType(ctlA, Label))

        ctlB = btnDBRefresh
        ctlA = nbtRefreshMYOB
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewRefreshMyobButton(Me, CType(ctlA, NewButton))
        btnDBRefresh = CType(ctlB, Button)

        ctlA = CType(GetDbParallelRefreshButton(Me), Control)
        ctlB = CType(GetRefreshParallelButton(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewRefreshParallelButton(Me, CType(ctlB, NewButton))
        SetDbParallelRefreshButton(Me, CType(ctlA, Button))

        ' The location panel and the text box in the next block are swapped in separate blocks,
        ' each with its own pair of fields.
        ctlB = CType(ReadTabsLocationPanel(Me), Control)
        ctlA = CType(GetTabLocations2(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNpaTabsLoc(Me, CType(ctlA, Panel))
        pnlTABSLoc = CType(ctlB, Panel)

        ctlA = CType(GetTabsLocationBox(Me), Control)
        ctlB = CType(GetTabsLocationTextBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNtbTabsLoc(Me, CType(ctlB, NewTextBox))
        txtTABSLoc = CType(ctlA, TextBox)

        ctlB = dteStart
        ctlA = CType(GetStartDatePicker(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewStartDatePicker(Me, CType(ctlA, NewuctDate))
        SetStartDatePicker(Me, CType(ctlB, uctDate))

        ctlA = CType(GetChkTerminate2(Me), Control)
        ctlB = CType(GetTerminateGroupBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewTerminateCheck(Me, CType(ctlB, NewGroupCheck))
        SetTerminateCheck(Me, CType(ctlA, uctGroupCheck))

        ctlB = CType(GetTerminateDatePicker(Me), Control)
        ctlA = CType(GetTerminateDatePicker2(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        ndtTerminate = CType(ctlA, NewDateTimePicker)
        dtpTerminate = CType(ctlB, DateTimePicker)

        ctlA = cmbgender
        ctlB = CType(GetGenderCombo(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewGenderCombo(Me, CType(ctlB, NewCombo))
        cmbgender = CType(ctlA, ComboBox)

        ctlB = CType(GetDisplayNameBox(Me), Control)
        ctlA = ntbDisplayName
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewDisplayNameBox(Me, CType(ctlA, NewTextBox))
        txtDisplayName = CType(ctlB, TextBox)

        ctlA = CType(GetCostCentreLabel3(Me), Control)
        ctlB = CType(GetCostCentreLabel2(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewCostCentreLabel(Me, CType(ctlB, NewLabel))
        lblCostCentre = CType(ctlA, Label)

        ctlB = CType(GetCostCentreCombo3(Me), Control)
        ctlA = CType(GetCostCentreCombo2(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewCostCentreCombo(Me, CType(ctlA, NewCombo))
        SetCostCentreCombo(Me, CType(ctlB, ComboBox))

        ctlA = CType(GetStoreCombo(Me), Control)
        ctlB = CType(GetMainStoreCombo(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        ncoMainStore = CType(ctlB, NewSortedCombo)
        cboStore = CType(ctlA, uctSortedCombo)

        oldList = lvwOtherStores
        newList = CType(GetAlsoWorksAtListView(Me), NewListView)
        ControlHelpers.CopyListViewSettings(oldList, newList, True)
        SetNewOtherStoresListView(Me, newList)
        SetOtherStoresListView(Me, oldList)

        ' The qualifications flex grid follows the grid pattern: settings are copied onto
        ' ngrQualifications, and then both references are stored.
        oldFlexGrid = CType(GetQualificationsGrid3(Me), C1.Win.C1FlexGrid.C1FlexGrid)
        newFlexGrid = ngrQualifications
        ControlHelpers.CopyFlexGridSettings(oldFlexGrid, newFlexGrid, True)
        SetNewQualificationsGrid(Me, newFlexGrid)
        SetQualificationsGrid(Me, oldFlexGrid)

        ctlB = btnRemoveQualification
        ctlA = nbtDelQual
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewRemoveQualificationButton(Me, CType(ctlA, NewButton))
        btnRemoveQualification = CType(ctlB, Button)

        ctlA = btnAddQualification
        ctlB = CType(GetAddQualificationButton2(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nbtAddQual = CType(ctlB, NewButton)
        btnAddQualification = CType(ctlA, Button)

        ctlB = chkLimitHours
        ctlA = CType(GetLimitHoursCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNckLimitHours(Me, CType(ctlA, NewGroupCheck))
        chkLimitHours = CType(ctlB, uctGroupCheck)

        oldUpDown = updLimitHours
        newUpDown = CType(GetLimitHoursNumeric(Me), NewNumericUpDown)
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetNudLimitHours(Me, newUpDown)
        SetLimitHoursUpDown(Me, oldUpDown)

        ctlA = chkMinRosteredHrs
        ctlB = CType(GetMinHoursCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNckMinHours(Me, CType(ctlB, NewGroupCheck))
        SetMinRosteredHoursCheck(Me, CType(ctlA, uctGroupCheck))

        oldUpDown = CType(GetMinHrsUpDown(Me), NumericUpDown)
        newUpDown = nudMinHours
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetNudMinHours(Me, newUpDown)
        SetMinHoursUpDown(Me, oldUpDown)

        ctlB = CType(GetDepartmentCombo2(Me), Control)
        ctlA = ncoDepartment
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNcoDepartment(Me, CType(ctlA, NewCombo))
        SetDepartmentCombo(Me, CType(ctlB, ComboBox))

        oldGrid = CType(GetDepartmentsGrid(Me), uctGrid)
        newGrid = CType(ReadDepartmentsGroup(Me), NewuctGrid)
        ControlHelpers.CopyUctGridSettings(oldGrid, newGrid, True)
        SetNgrDepartments(Me, newGrid)
        SetDepartmentsGrid(Me, oldGrid)

        ctlA = dteAccrueAsAt
        ctlB = CType(GetBalanceAsAtDate(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        ndtBalanceAsAt = CType(ctlB, NewuctDate)
        dteAccrueAsAt = CType(ctlA, uctDate)

        oldList = CType(GetAccrualsListView2(Me), ListView)
        newList = CType(GetAccrualsListView3(Me), NewListView)
        ControlHelpers.CopyListViewSettings(oldList, newList, True)
        SetNewAccrualsListView(Me, newList)
        SetAccrualsListView(Me, oldList)

        ctlB = CType(GetAdjustButton3(Me), Control)
        ctlA = CType(GetAdjustButton2(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewAdjustButton(Me, CType(ctlA, NewButton))
        SetAdjustButton(Me, CType(ctlB, Button))

        ctlA = btnPrintAccruals
        ctlB = nbtPrint
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nbtPrint = CType(ctlB, NewButton)
        SetPrintAccrualsButton(Me, CType(ctlA, Button))

        oldUpDown = CType(GetAvgWeeklyHoursUpDown(Me), NumericUpDown)
        newUpDown = CType(GetAvgWeeklyHrsNumeric(Me), NewNumericUpDown)
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetNewAvgWeeklyHoursUpDown(Me, newUpDown)
        SetAvgWeeklyHoursUpDown(Me, oldUpDown)

        ' Here the restyled field nlpAvgWeeklyHrs is cast to Panel, not to a New* type, so both
        ' fields of this pair hold Panel references.
        ctlB = pnlAvgWeeklyHrs
        ctlA = nlpAvgWeeklyHrs
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        nlpAvgWeeklyHrs = CType(ctlA, Panel)
        pnlAvgWeeklyHrs = CType(ctlB, Panel)

        oldUpDown = CType(ReadUpdWdl(Me), NumericUpDown)
        newUpDown = CType(GetWorkdayNumeric(Me), NewNumericUpDown)
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetNewWorkdayUpDown(Me, newUpDown)
        updWDL = oldUpDown

        ctlA = CType(GetCreateLeaveTemplateButton(Me), Control)
        ctlB = CType(GetCreateTemplateButton(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nbtCreateTemplate = CType(ctlB, NewButton)
        SetCreateLeaveTemplateButton(Me, CType(ctlA, Button))

        ctlB = CType(GetDeleteLeaveTemplateButton(Me), Control)
        ctlA = CType(GetDeleteTemplateButton(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewDeleteTemplateButton(Me, CType(ctlA, NewButton))
        btnDeleteLeaveTemplate = CType(ctlB, Button)

        ctlA = CType(GetTemplateNameComboBox2(Me), Control)
        ctlB = CType(GetTemplateWeekCombo(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        ncoTemplateWeek = CType(ctlB, NewCombo)
        SetTemplateNameCombo(Me, CType(ctlA, ComboBox))

        ctlB = CType(GetStartTemplateFromPicker2(Me), Control)
        ctlA = CType(GetTemplateFromPicker(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewTemplateFromPicker(Me, CType(ctlA, NewDateTimePicker))
        SetStartTemplateFromPicker(Me, CType(ctlB, DateTimePicker))

        ctlA = CType(GetLeaveStripsPanel(Me), Control)
        ctlB = CType(GetNonLeaveStripsPanel(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        pnlNLLeaveStrips = CType(ctlB, Panel)
        SetLeaveStripsPanel(Me, CType(ctlA, Panel))

        ctlB = btnCopyFromAnotherWeek
        ctlA = CType(GetCopyTemplateWeekButton(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewCopyFromAnotherWeekButton(Me, CType(ctlA, NewButton))
        SetCopyFromAnotherWeekButton(Me, CType(ctlB, Button))

        ctlA = btnCopyFromEmployee
        ctlB = nbtCopyTemplEmp
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewCopyTemplateEmployeeButton(Me, CType(ctlB, NewButton))
        btnCopyFromEmployee = CType(ctlA, Button)

        ctlB = chkHideOnEndOfDay
        ctlA = CType(GetHideOnEndOfDayCheck(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewHideOnEndOfDayCheck(Me, CType(ctlA, NewCheckBox))
        SetHideOnEndOfDayCheck(Me, CType(ctlB, CheckBox))

        ctlA = CType(GetHideOnTimesheetCheck2(Me), Control)
        ctlB = nckNotToPayroll
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewHideOnTimesheetCheck(Me, CType(ctlB, NewCheckBox))
        chkHideOnTimesheet = CType(ctlA, CheckBox)

        ctlB = CType(GetHideOnPayrollCheck2(Me), Control)
        ctlA = CType(GetHideOnPayrollReportsCheck(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        nckHideOnPayrollReports = CType(ctlA, NewCheckBox)
        SetHideOnPayrollCheck(Me, CType(ctlB, CheckBox))

        ctlA = CType(GetExcludeFromBudgetsCheck3(Me), Control)
        ctlB = CType(GetExcludeFromBudgetsCheck2(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewExcludeFromBudgetsCheck(Me, CType(ctlB, NewCheckBox))
        SetExcludeFromBudgetsCheck(Me, CType(ctlA, CheckBox))

        ctlB = CType(GetHideOnClockListCheck2(Me), Control)
        ctlA = CType(GetNoClockInCheck(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewHideOnClockListCheck(Me, CType(ctlA, NewCheckBox))
        SetHideOnClockListCheck(Me, CType(ctlB, CheckBox))

        ctlA = CType(GetHideOnPrintedRosterCheck2(Me), Control)
        ctlB = CType(GetNoRosterPrintCheck(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nckNoRosterPrint = CType(ctlB, NewCheckBox)
        SetHideOnPrintedRosterCheck(Me, CType(ctlA, CheckBox))

        ctlB = CType(GetUsePasswordCheck2(Me), Control)
        ctlA = CType(GetClockOnWithPasswordCheck(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewClockOnPasswordCheck(Me, CType(ctlA, NewCheckBox))
        SetUsePasswordCheck(Me, CType(ctlB, CheckBox))

        ctlA = CType(GetHideFromNonAdminCheck(Me), Control)
        ctlB = nckHideFromNonAdmin
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewHideFromNonAdminCheck(Me, CType(ctlB, NewCheckBox))
        SetHideFromNonAdminCheck(Me, CType(ctlA, CheckBox))

        ctlB = CType(GetContractorCheckBox(Me), Control)
        ctlA = CType(GetContractorCheck2(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewContractorCheck(Me, CType(ctlA, NewCheckBox))
        SetContractorCheck(Me, CType(ctlB, CheckBox))

        ctlA = CType(GetMobileClientBox2(Me), Control)
        ctlB = CType(GetMobileOldClientTextBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        ntbMobileOldClient = CType(ctlB, NewTextBox)
        SetMobileClientBox(Me, CType(ctlA, TextBox))

        ctlB = CType(GetMobileUsernameTextBox(Me), Control)
        ctlA = CType(GetMobileOldUsernameTextBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewMobileUsernameBox(Me, CType(ctlA, NewTextBox))
        SetMobileUsernameBox(Me, CType(ctlB, TextBox))

        ctlA = CType(GetMobilePasswordBox2(Me), Control)
        ctlB = ntbMobileOldPassword
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewMobileOldPasswordBox(Me, CType(ctlB, NewTextBox))
        SetMobilePasswordBox(Me, CType(ctlA, TextBox))

        ctlB = btnMobileEmail
        ctlA = CType(GetMobileOldSendEmailButton(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewMobileEmailButton(Me, CType(ctlA, NewButton))
        btnMobileEmail = CType(ctlB, Button)

        ctlA = CType(GetNewMobileAppCheckBox(Me), Control)
        ctlB = CType(GetMobileNewGroupCheck(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewMobileAppGroupCheck(Me, CType(ctlB, NewGroupCheck))
        SetNewMobileAppCheck(Me, CType(ctlA, uctGroupCheck))

        ctlB = chkMobile
        ctlA = CType(GetMobileOldGroupBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        ngcMobileOld = CType(ctlA, NewGroupCheck)
        SetMobileCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = CType(GetSendMobileAppEmailButton(Me), Control)
        ctlB = nbtMobileNewSendEmail
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewSendMobileAppEmailButton(Me, CType(ctlB, NewButton))
        btnsendmobileappemail = CType(ctlA, Button)

        ' The form's cancel and OK buttons are swapped in the same way as the other controls. The
        ' original Button references stay in their fields after the restyled buttons take their
        ' place.
        ctlB = CType(GetCancelButton(Me), Control)
        ctlA = CType(GetCancelButton2(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNbtCancel(Me, CType(ctlA, NewButton))
        SetCancelButton(Me, CType(ctlB, Button))

        ctlA = CType(GetOKButton(Me), Control)
        ctlB = CType(GetDoneButton(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nbtDone = CType(ctlB, NewButton)
        btnOK = CType(ctlA, Button)

        ' Each override setting has two parts: a "set" group check and a value control, either a
        ' check box, text box or numeric box. Both parts are swapped, and the set check is always
        ' handled before its value control.
        ctlB = CType(GetChkOverrideExcludeFromBudgetsSet2(Me), Control)
        ctlA = CType(ReadOverrideExcludeFromBudgetsSet(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNchkOverrideExcludeFromBudgetsSet(Me, CType(ctlA, NewGroupCheck))
        SetOverrideExcludeFromBudgetsSetCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = chkOverrideExcludeFromBudgetsValue
        ctlB = CType(ReadOverrideExcludeFromBudgetsValue(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNchkOverrideExcludeFromBudgetsValue(Me, CType(ctlB, NewCheckBox))
        SetOverrideExcludeFromBudgetsValueCheck(Me, CType(ctlA, CheckBox))

        ctlB = CType(GetChkOverrideHideFromNonAdminSet2(Me), Control)
        ctlA = CType(GetOverrideHideFromNonAdminSetCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewOverrideHideFromNonAdminSetCheck(Me, CType(ctlA, NewGroupCheck))
        SetOverrideHideFromNonAdminSetCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = CType(GetHideFromNonAdminCheckBox2(Me), Control)
        ctlB = nchkOverrideHideFromNonAdminValue
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNchkOverrideHideFromNonAdminValue(Me, CType(ctlB, NewCheckBox))
        OverrideHideFromNonAdminCheck = CType(ctlA, CheckBox)

        ctlB = chkOverrideMobileSet
        ctlA = CType(ReadOverrideMobileSet(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        nchkOverrideMobileSet = CType(ctlA, NewGroupCheck)
        SetOverrideMobileCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = CType(GetOverrideMobileTextBox2(Me), Control)
        ctlB = CType(ReadOverrideMobileValue(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNtxtOverrideMobileValue(Me, CType(ctlB, NewTextBox))
        txtOverrideMobileValue = CType(ctlA, TextBox)

        ctlB = chkOverrideEmailSet
        ctlA = CType(GetOverrideEmailSetCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNchkOverrideEmailSet(Me, CType(ctlA, NewGroupCheck))
        SetOverrideEmailCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = OverrideEmailTextBox
        ctlB = CType(ReadOverrideEmailValue(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        ntxtOverrideEmailValue = CType(ctlB, NewTextBox)
        OverrideEmailTextBox = CType(ctlA, TextBox)

        ctlB = CType(GetChkOverrideLimitHoursSet2(Me), Control)
        ctlA = CType(GetOverrideLimitHoursSetCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        nchkOverrideLimitHoursSet = CType(ctlA, NewGroupCheck)
        SetOverrideLimitHoursCheck(Me, CType(ctlB, uctGroupCheck))

        ' Both sides of this pair are group checks: the original uctGroupCheck is replaced by a
        ' NewGroupCheck, not by a plain check box.
        ctlA = chkOverrideLimitHoursValue
        ctlB = nchkOverrideLimitHoursValue
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nchkOverrideLimitHoursValue = CType(ctlB, NewGroupCheck)
        chkOverrideLimitHoursValue = CType(ctlA, uctGroupCheck)

        oldUpDown = CType(GetUpdOverrideLimitHoursValue(Me), NumericUpDown)
        newUpDown = CType(GetOverrideLimitHoursValueNumeric(Me), NewNumericUpDown)
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        nupdOverrideLimitHoursValue = newUpDown
        updOverrideLimitHoursValue = oldUpDown

        ctlB = chkOverrideMinHoursSet
        ctlA = CType(GetOverrideMinHoursSetCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNchkOverrideMinHoursSet(Me, CType(ctlA, NewGroupCheck))
        SetOverrideMinHoursCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = chkOverrideMinHoursValue
        ctlB = CType(GetOverrideMinHoursValueCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewOverrideMinHoursValue(Me, CType(ctlB, NewGroupCheck))
        SetOverrideMinHoursValueCheck(Me, CType(ctlA, uctGroupCheck))

        oldUpDown = updOverrideMinHoursValue
        newUpDown = nupdOverrideMinHoursValue
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetNupdOverrideMinHoursValue(Me, newUpDown)
        SetOverrideMinHoursValueBox(Me, oldUpDown)

        ctlB = CType(GetChkOverrideHideOnClockListSet2(Me), Control)
        ctlA = CType(GetOverrideHideOnClockListSetCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNchkOverrideHideOnClockListSet(Me, CType(ctlA, NewGroupCheck))
        SetOverrideHideOnClockListCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = CType(GetOverrideHideOnClockListValueCheckBox(Me), Control)
        ctlB = CType(ReadOverrideHideOnClockListValue(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nchkOverrideHideOnClockListValue = CType(ctlB, NewCheckBox)
        OverrideHideOnClockListCheck = CType(ctlA, CheckBox)

        ctlB = CType(GetSelectDeselectAllDocumentsCheck(Me), Control)
        ctlA = nckSelectDeselectAllDocuments
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewSelectDeselectAllDocumentsCheck(Me, CType(ctlA, NewCheckBox))
        SetSelectDeselectAllDocumentsCheck(Me, CType(ctlB, CheckBox))

        oldList = lvwDocuments
        newList = CType(GetDocumentsListView(Me), NewListView)
        ControlHelpers.CopyListViewSettings(oldList, newList, True)
        SetNewDocumentsListView(Me, newList)
        lvwDocuments = oldList

        ctlA = btnDownloadDocuments
        ctlB = nbtDownloadDocuments
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nbtDownloadDocuments = CType(ctlB, NewButton)
        btnDownloadDocuments = CType(ctlA, Button)

        ctlB = CType(GetFlareIdLabel2(Me), Control)
        ctlA = CType(GetFlareIdLabel(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewFlareIdLabel(Me, CType(ctlA, NewLabel))
        SetFlareIdLabel(Me, CType(ctlB, Label))

        ctlA = CType(GetExcludeFromOnboardingCheck(Me), Control)
        ctlB = CType(GetExcludeFromOnboardingCheck2(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nckExcludeFromOnboarding = CType(ctlB, NewCheckBox)
        chkExcludeFromOnboarding = CType(ctlA, CheckBox)

        ctlB = lblExportedForPayroll
        ctlA = CType(GetExportedForPayrollLabel2(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        nlblExportedForPayroll = CType(ctlA, NewLabel)
        lblExportedForPayroll = CType(ctlB, Label)

        ctlA = lblFlareBasis
        ctlB = CType(GetFlareBasisLabel2(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewFlareBasisLabel(Me, CType(ctlB, NewLabel))
        lblFlareBasis = CType(ctlA, Label)

        ctlB = CType(GetFlareStatusCombo2(Me), Control)
        ctlA = CType(GetFlareEmploymentBasisCombo(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewFlareStatusCombo(Me, CType(ctlA, NewCombo))
        SetFlareStatusCombo(Me, CType(ctlB, ComboBox))

        ' The locations list view copies its settings onto nlvLocations in the same way as the
        ' other list views. The original goes back through SetLocationsList.
        oldList = lvwLocations
        newList = nlvLocations
        ControlHelpers.CopyListViewSettings(oldList, newList, True)
        nlvLocations = newList
        SetLocationsList(Me, oldList)

        ctlA = CType(GetShiftPerWeekCheckBox(Me), Control)
        ctlB = CType(GetShiftPerWeekLabel(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNlchkShiftPerWeek(Me, CType(ctlB, NewGroupCheck))
        SetShiftPerWeekCheck(Me, CType(ctlA, uctGroupCheck))

        oldUpDown = CType(GetShiftPerWeekUpDown(Me), NumericUpDown)
        newUpDown = CType(ReadShiftPerWeekUpDown(Me), NewNumericUpDown)
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        nlupdShiftPerWeek = newUpDown
        SetShiftPerWeekBox(Me, oldUpDown)

        ctlB = chkContractedHours
        ctlA = ngcContractedHours
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewContractedHoursCheck(Me, CType(ctlA, NewGroupCheck))
        chkContractedHours = CType(ctlB, uctGroupCheck)

        oldUpDown = CType(GetContractedHoursUpDown(Me), NumericUpDown)
        newUpDown = CType(GetContractedHoursNumeric(Me), NewNumericUpDown)
        ControlHelpers.CopyNumericUpDownSettings(oldUpDown, newUpDown)
        SetNewContractedHoursBox(Me, newUpDown)
        updContractedHours = oldUpDown

        ctlA = CType(GetParallelPayrollCodeLabel(Me), Control)
        ctlB = CType(GetParallelPayrollCodeLabel2(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewParallelPayrollCodeLabel(Me, CType(ctlB, NewLabel))
        SetParallelPayrollCodeLabel(Me, CType(ctlA, Label))

        ctlB = txtParallelPayrollCode
        ctlA = CType(GetParallelPayrollCodeTextBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewParallelPayrollCodeTextBox(Me, CType(ctlA, NewTextBox))
        txtParallelPayrollCode = CType(ctlB, TextBox)

        ctlA = txtNotes
        ctlB = CType(ReadStaffNotes(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNtbStaffNotes(Me, CType(ctlB, NewTextBox))
        SetNotesTextBox(Me, CType(ctlA, TextBox))

        ctlB = CType(GetEnableServiceItemsPerEmpCheck(Me), Control)
        ctlA = CType(GetEnableServiceItemsPerEmpCheckBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewEnableServiceItemsCheck(Me, CType(ctlA, NewGroupCheck))
        SetEnableServiceItemsPerEmpCheck(Me, CType(ctlB, uctGroupCheck))

        ctlA = CType(GetServiceItemsCombo(Me), Control)
        ctlB = CType(GetServiceItemsComboBox(Me), Control)
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        SetNewServiceItemsCombo(Me, CType(ctlB, NewCombo))
        SetServiceItemsCombo(Me, CType(ctlA, ComboBox))

        ctlB = CType(GetDownloadServiceItemsButton2(Me), Control)
        ctlA = CType(GetDownloadServiceItemsButton3(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewDownloadServiceItemsButton(Me, CType(ctlA, NewButton))
        SetDownloadServiceItemsButton(Me, CType(ctlB, Button))

        ' This is the last swap before the settings-driven rules below. Those rules refer to
        ' restyled controls such as nckCreateTSAsSupplier, which is why they come after the swaps.
        ctlA = CType(GetCreateTSAsSupplierCheck(Me), Control)
        ctlB = nckCreateTSAsSupplier
        ControlHelpers.ReplaceControl(ctlA, ctlB)
        nckCreateTSAsSupplier = CType(ctlB, NewCheckBox)
        chkCreateTSAsSupplier = CType(ctlA, CheckBox)

        ' The supplier check is shown only when suppliers are enabled in global settings and the
        ' payroll format is one of the two hosted formats. For example, suppliers enabled with any
        ' other format leaves it hidden.
        SetVisible(nckCreateTSAsSupplier, _comodFiles.GlobalSettings.MYOB.EnableSuppliers AndAlso (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE))
        nckEnableServiceItemsPerEmp.Visible = _comodFiles.GlobalSettings.MYOB.EmpJobCost AndAlso (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE)
        ' Enabled is Not centralised OrElse this location is the bureau. With no centralised
        ' bureau it is enabled. With a centralised bureau it is enabled only at the bureau
        ' location: centralised=True and bureau=False gives False.
        CType(GetCreateTsAsSupplier(Me), Control).Enabled = Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau
        SetControlEnabled9(GetEnableServiceItemsPerEmpCheckBox(Me), Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau)

        ' The notes box is made visible only when there is no centralised bureau and this location
        ' is not a bureau. In any other case its visibility is left as it was.
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            SetVisible(ntbStaffNotes, True)
        End If

        ' The log book check is swapped here. Its swap does not depend on the visibility rules
        ' above it.
        ctlB = chkUseLogBook
        ctlA = CType(GetUseLogBookCheck(Me), Control)
        ControlHelpers.ReplaceControl(ctlB, ctlA)
        SetNewUseLogBookCheck(Me, CType(ctlA, NewCheckBox))
        SetUseLogBookCheck(Me, CType(ctlB, CheckBox))

        ' The parallel payroll code label and box are shown only when parallel payrolls run.
        ' Otherwise this code leaves their visibility unchanged.
        If _comodFiles.GarviDex.RunningParallelPayrolls Then
            SetVisible(GetParallelPayrollCodeLabel2(Me), True)
            CType(GetParallelPayrollCodeTextBox(Me), Control).Visible = True
        End If

        ' The contracted hours group is hidden first, so it stays hidden unless the custom flag is
        ' on. When shown, it is editable everywhere without a centralised bureau, and only at the
        ' bureau location with one. For example, flag on, centralised, not bureau gives visible
        ' but disabled.
        SetVisible(GetContractedHoursGroupBox(Me), False)
        If _comodFiles.GarviDex.Custom.ShowContractedHours Then
            SetVisible(GetContractedHoursGroupBox(Me), True)
            If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                SetControlEnabled9(GetContractedHoursGroupBox(Me), _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
            Else
                SetControlEnabled9(GetContractedHoursGroupBox(Me), True)
            End If
        End If

        ' The contractor box appears when the payroll format's enum value is 0. It also appears
        ' when a parallel payroll runs in MICROPAY_DALSALIO format.
        SetVisible(nckContractor, CInt(_comodFiles.GarviDex.PayrollFormat) = 0 OrElse (_comodFiles.GarviDex.RunningParallelPayrolls AndAlso _comodFiles.GarviDex.ParallelPayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO))

        ' The same Tag value is set on both accruals list views, the restyled one and the original
        ' lvwAccruals.
        SetControlTag2(GetAccrualsListView3(Me), True)
        SetControlTag2(lvwAccruals, True)

        ' Reading Count means PayDetails.Qualifications must be a list and not Nothing. An empty
        ' list gives False, so no qualifications caption is added.
        Dim hasQualifications As Boolean = PayDetails.Qualifications.Count > 0
        Dim tabNames As New List(Of String)
        Dim payrollTabs As New List(Of String)

        ' The three payroll captions are collected only with payroll or HR access and a payroll
        ' staff member. Otherwise payrollTabs stays empty, and adding it in either branch below
        ' adds nothing.
        If CheckAllowedPayrollOrHR(_comodFiles.Access) AndAlso Not IsNonPayroll Then
            payrollTabs.AddRange(New String() {StringTable.StringTable.GetMessageText(969216), StringTable.StringTable.GetMessageText(969226), StringTable.StringTable.GetMessageText(743914)})
        End If

        ' In the bureau branch the display name label and both mobile groups are hidden. The
        ' captions are the payroll ones, four fixed ones, an optional qualifications one, then
        ' three more. For example, no payroll access and no qualifications gives 4 + 3 = 7
        ' captions, and payroll access with centrally controlled qualifications gives 3 + 4 + 1 +
        ' 3 = 11.
        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            nlbDisplayName.Visible = False
            SetVisible(GetMobileNewGroupCheck(Me), False)
            SetVisible(GetMobileOldGroupBox(Me), False)
            tabNames.AddRange(payrollTabs)
            tabNames.AddRange(New String() {StringTable.StringTable.GetMessageText(40184), StringTable.StringTable.GetMessageText(964320), StringTable.StringTable.GetMessageText(969240), StringTable.StringTable.GetMessageText(289208)})
            ' In this branch the qualifications caption needs both at least one qualification and
            ' QualsControlledByCentral to be True.
            If hasQualifications AndAlso PayDetails.QualsControlledByCentral Then
                tabNames.Add(StringTable.StringTable.GetMessageText(378648))
            End If
            tabNames.AddRange(New String() {StringTable.StringTable.GetMessageText(354794), StringTable.StringTable.GetMessageText(310908), StringTable.StringTable.GetMessageText(321170)})
        Else
            ' In the other branch the four fixed captions begin with a different one (id 969256).
            ' Qualifications need only a non-zero count. The tail is three or four captions
            ' depending on leave templates. For example, payroll access, qualifications and
            ' templates off gives 3 + 4 + 1 + 4 = 12.
            tabNames.AddRange(payrollTabs)
            tabNames.AddRange(New String() {StringTable.StringTable.GetMessageText(969256), StringTable.StringTable.GetMessageText(40184), StringTable.StringTable.GetMessageText(964320), StringTable.StringTable.GetMessageText(289208)})
            If hasQualifications Then
                tabNames.Add(StringTable.StringTable.GetMessageText(378648))
            End If
            ' With leave templates in use, the caption with id 78944 is left out. With them off,
            ' it is the second of four tail captions. This matters for the removal at the end of
            ' the constructor.
            If _comodFiles.UserSettings.LeaveTemplates.Use Then
                tabNames.AddRange(New String() {StringTable.StringTable.GetMessageText(310908), StringTable.StringTable.GetMessageText(321170), StringTable.StringTable.GetMessageText(245450)})
            Else
                tabNames.AddRange(New String() {StringTable.StringTable.GetMessageText(310908), StringTable.StringTable.GetMessageText(78944), StringTable.StringTable.GetMessageText(321170), StringTable.StringTable.GetMessageText(245450)})
            End If
        End If

        ' The onboarding caption needs a non-empty API key and onboarding enabled for the site. It
        ' is appended after either branch's captions, and before the licensed caption.
        If _comodFiles.GarviDex.Flare.APIKey <> "" AndAlso _comodFiles.SiteSettings.StaffOnboardingEnabled Then
            tabNames.Add(StringTable.StringTable.GetMessageText(243254))
        End If
        ' When licensed, this caption is always appended last, after every other caption.
        If IsLicensed() Then
            tabNames.Add(StringTable.StringTable.GetMessageText(419304))
        End If

        ' The scroll panel receives the finished list. ApplyPanelVisibility runs only after
        ' SetItems, so it sees the final captions.
        CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel).SetItems(tabNames)
        ApplyPanelVisibility()

        ' With no pay levels, the pay level label and its restyled combo are hidden.
        If GetLevelCount(_comodFiles.PayLevels) = 0 Then
            CType(GetPayLevelLabel2(Me), Control).Visible = False
            SetVisible(ncoPayLevel, False)
        End If
        ' With no auto-adjust entries, all four auto-adjust controls are hidden: the label, the
        ' combo, the date label and the date picker.
        If _comodFiles.PayLevelAutoAdjust.Count = 0 Then
            CType(GetPayLevelAutoAdjustLabel(Me), Control).Visible = False
            SetVisible(ReadPayLevelAutoAdjust(Me), False)
            SetVisible(GetPayLevelAutoAdjustDateLabel(Me), False)
            SetVisible(GetPayLevelAutoAdjustPicker(Me), False)
        End If

        ' The brand theme is applied only when the rebrand flag is on, and always before
        ' Initialise runs.
        If ModRebrand.ENABLE_REBRAND = True Then UpdateBrandTheme()
        ' Initialise runs after every swap and after the tab captions are set. It receives every
        ' constructor argument unchanged and in the same order.
        Initialise(stfMemberOrig, stfMemberToChange, stfDetailOrig, stfDetailToChange, FullStaffList, origNote, noteToChange, ForEdit, ParentForm, MainSiteName, SiteName, IsNonPayroll, Onboarding, PayDetails)

        ' mbCanEditStaffExt is read only after Initialise has run. Its value sets the enabled
        ' state of the restyled mobile and email boxes.
        SetControlEnabled9(GetNewMobileTextBox(Me), mbCanEditStaffExt)
        SetControlEnabled9(GetNewEmailTextBox(Me), mbCanEditStaffExt)

        ' canBook becomes True as soon as any role allows booking, and the loop stops at that
        ' first match. An empty role list leaves it False.
        Dim canBook As Boolean = False
        For roleIndex As Integer = 0 To mpayUse.Roles.Count - 1
            If mpayUse.Roles(roleIndex).AllowBook Then
                canBook = True
                Exit For
            End If
        Next

        ' This is the same access and payroll test that added the payroll captions. Tax, super and
        ' bank fields are filled only when those tabs exist. Combo items are loaded first, so the
        ' combos have items before any selection is set below.
        If CheckAllowedPayrollOrHR(_comodFiles.Access) AndAlso Not IsNonPayroll Then
            LoadComboBoxItems()

            With stfDetailToChange.Taxation
                ' A nine-character TFN is split into three groups of three, joined by the text for
                ' id 4832. For example, "123456789" becomes "123", separator, "456", separator,
                ' "789". Any other length, including empty, is shown unchanged.
                If .TFN.Length = 9 Then
                    SetTextBoxText6(GetTfnTextBox(Me), .TFN.Substring(0, 3) & StringTable.StringTable.GetMessageText(4832) & .TFN.Substring(3, 3) & StringTable.StringTable.GetMessageText(4832) & .TFN.Substring(6))
                Else
                    SetTextBoxText6(txtTFN, .TFN)
                End If
                ' The Basis enum value is used directly as the selected index, so the combo's item
                ' order must match the enum's order.
                SetNewComboSelectedIndex(cboEmploymentBasis, CInt(.Basis))
                CType(GetNoTfnCheck(Me), uctGroupCheck)(False) = CInt(.TFNStatus) <> 0
                ' A status of 0 shows Not_Provided as the reason. Any other status selects itself.
                ' The no-TFN check is on exactly when the status is non-zero.
                If CInt(.TFNStatus) = 0 Then
                    SetNewComboSelectedValue(GetNoTfnReasonBox(Me), ObsaTo.Core.TFNStatus.Not_Provided)
                Else
                    CType(GetNoTfnReasonBox(Me), NewCombo).SelectedValue = .TFNStatus
                End If
                ' The advised date is shown only for the lodged-application status. For every
                ' other status the picker is set to today's date, and it and its label are hidden.
                If .TFNStatus = ObsaTo.Core.TFNStatus.Employee_has_advised_application_or_enquiry_is_lodged Then
                    SetDateValue(GetNoTfnAdvisedDatePicker(Me), DateToText(.TFNStatusAdvisedOn))
                Else
                    dtpNoTFNAdvised.Value = CStr(DateToText(Now.Date))
                    SetVisible(GetNoTfnAdvisedLabel(Me), False)
                    SetVisible(GetNoTfnAdvisedDatePicker(Me), False)
                End If
                SetNewComboSelectedValue(GetPaygClassCombo(Me), .PAYGClass)
                SetCheckBoxChecked15(GetTaxFreeThresholdCheck(Me), .TaxFreeThreshClaimed)
                chkForeignResident.Checked = .ForeignResident
                CType(GetAtoLoanCheck(Me), CheckBox).Checked = .HasLoan
                ' The stored amount is in cents, and the check is on only when it is positive. For
                ' example, 1250 cents puts 12.5 in the up-down.
                chkWithholdExtra(False) = .ExtraWithholdingCentsPerPay > 0
                SetNumericUpDownValue(GetWithholdExtraUpDown(Me), New Decimal(.ExtraWithholdingCentsPerPay / 100))
                ' The offset check is on when there is any pensioner status or a positive offset.
                ' For example, status 0 with offset 0 leaves it off.
                CType(GetTaxOffsetCheckBox(Me), uctGroupCheck)(False) = CInt(.PensionerStatus) <> 0 OrElse .TaxOffset > 0
                SetNumericUpDownValue(updOffset, New Decimal(.TaxOffset))
                ' The pensioner check and combo are set only for a non-zero status. Otherwise they
                ' keep whatever state they already had.
                If CInt(.PensionerStatus) <> 0 Then
                    chkPensioner(False) = True
                    SetNewComboSelectedValue(GetPensionerCombo(Me), .PensionerStatus)
                End If
                ' The check is first set from a value greater than 0, but the Case Else branch
                ' clears it again. The check therefore ends on only for 100, 125 or 150, which
                ' select indexes 0, 1 and 2. For example, 200 selects index 0 with the check off.
                chkMedicareIncrease(False) = .MedicarePcntTimes100 > 0
                Select Case .MedicarePcntTimes100
                    Case 100
                        SetNewComboSelectedIndex(GetMedicareIncreaseBox(Me), 0)
                    Case 125
                        CType(GetMedicareIncreaseBox(Me), NewCombo).SelectedIndex = 1
                    Case 150
                        SetNewComboSelectedIndex(GetMedicareIncreaseBox(Me), 2)
                    Case Else
                        CType(GetMedicareIncreaseBox(Me), NewCombo).SelectedIndex = 0
                        CType(GetMedicareIncreaseCheckBox(Me), uctGroupCheck)(False) = False
                End Select
                CType(GetMedicareVariationCheckBox(Me), uctGroupCheck)(False) = CInt(.MedicareVariation) <> 0
                If CInt(.MedicareVariation) <> 0 Then
                    SetNewComboSelectedValue(GetMedicareVariationBox(Me), .MedicareVariation)
                End If
                SetCheckBoxChecked15(GetHasSpouseCheck(Me), .HasSpouse)
                ' The weekly income is stored in cents. For example, 123456 becomes 1234.56.
                SetNumericUpDownValue(updWeeklyIncome, New Decimal(.WklyIncomeWithSpouseCents / 100))
                SetNumericUpDownValue(updDependentChildren, New Decimal(.DependentChildren))
                ' The parent check is the OR of the increase and variation checks. It is computed
                ' last, after both of those have been set above.
                CType(GetMedicareCheckBox(Me), uctGroupCheck)(False) = CType(GetMedicareIncreaseCheckBox(Me), uctGroupCheck)(False) OrElse CType(GetMedicareVariationCheckBox(Me), uctGroupCheck)(False)
            End With

            ' When there is no fund, an empty SuperFund is added to the caller's
            ' stfDetailToChange. This guarantees SuperFunds(0) below exists, and it also changes
            ' the object that was passed in.
            If stfDetailToChange.SuperFunds.Count = 0 Then
                stfDetailToChange.SuperFunds.Add(New SuperFund())
            End If
            With stfDetailToChange.SuperFunds(0)
                ' An eleven-character ABN is grouped 2-3-3-3 with the same separator text as the
                ' TFN. For example, "12345678901" becomes "12", "345", "678" and "901" joined by
                ' separators. Any other length is shown as it is.
                If .ABN.Length = 11 Then
                    SetTextBoxText6(ReadFundAbn(Me), .ABN.Substring(0, 2) & StringTable.StringTable.GetMessageText(4832) & .ABN.Substring(2, 3) & StringTable.StringTable.GetMessageText(4832) & .ABN.Substring(5, 3) & StringTable.StringTable.GetMessageText(4832) & .ABN.Substring(8))
                Else
                    SetTextBoxText6(ReadFundAbn(Me), .ABN)
                End If
                CType(ReadFundName(Me), NewTextBox).Text = .Name
                SetTextBoxText6(ReadFundAddressLine1(Me), .Address.Line1)
                SetTextBoxText6(ReadFundAddressLine2(Me), .Address.Line2)
                CType(ReadFundSuburb(Me), NewTextBox).Text = .Address.Suburb
                SetNewComboSelectedValue(ReadFundState(Me), .Address.State)
                CType(ReadFundPostcode(Me), NewTextBox).Text = .Address.Postcode
                SetTextBoxText6(txtFundPhone, .Phone)
                SetCheckBoxChecked15(ReadSmsCheckbox(Me), .IsSMSF)
                txtFundUSIorESA.Text = .USIorESA
                CType(ReadFundAccountName(Me), NewTextBox).Text = .AccountName
                SetTextBoxText6(txtMemberNo, .MemberNo)
                SetTextBoxText6(ReadFundBsb(Me), .SMSF_BSB)
                SetTextBoxText6(txtFundAccountNo, .SMSF_AccountNo)
            End With

            With stfDetailToChange.Payment
                SetCheckBoxChecked15(ReadSplitByPercentCheck(Me), .PortionIsPercent)
                ' The split check is on only when there is more than one bank account. A single
                ' account or none leaves it off.
                CType(GetSplitCheckBox(Me), uctGroupCheck)(False) = GetBankAccountCount(.BankAccounts) > 1
                ' The loop runs once per bank account. With zero accounts it does nothing, so the
                ' account fields keep their current contents.
                For i As Integer = 0 To GetBankAccountCount(.BankAccounts) - 1
                    With .BankAccounts(i)
                        ' Account 0 uses fixed controls. For later accounts, the code finds a
                        ' container among the payment label's controls, named by the text for id
                        ' 969278 with the index appended. Inside it, each box is named by its own
                        ' text id with the same index appended, for example that text followed by
                        ' "2" for the third account.
                        CType(If(i = 0, ReadAccountNameTextBox0(Me), GetControlByName(GetControls42(GetControlByName(GetControls42(GetPaymentLabel(Me)), StringTable.StringTable.GetMessageText(969278) & CStr(i))), StringTable.StringTable.GetMessageText(969300) & CStr(i))), NewTextBox).Text = .Name
                        SetTextBoxText6(CType(If(i = 0, txtBSB_0, GetControlByName(CType(GetControlByName(GetControls42(GetPaymentLabel(Me)), StringTable.StringTable.GetMessageText(969278) & CStr(i)), Control).Controls, StringTable.StringTable.GetMessageText(969334) & CStr(i))), NewTextBox), .BSB)
                        SetTextBoxText6(CType(If(i = 0, ReadAccountNoTextBox0(Me), GetControlByName(CType(GetControlByName(GetControls42(GetPaymentLabel(Me)), StringTable.StringTable.GetMessageText(969278) & CStr(i)), Control).Controls, StringTable.StringTable.GetMessageText(969352) & CStr(i))), NewTextBox), .Number)
                        ' Only the first three accounts have a portion box. An account at index 3
                        ' or higher fills its name, BSB and number but not a portion.
                        If i < 3 Then
                            ' The portion is stored times 100. For example, 2500 shows as 25.
                            CType(If(i = 0, updSplit_0, CType(GetControls42(GetControlByName(GetControls42(GetPaymentLabel(Me)), StringTable.StringTable.GetMessageText(969278) & CStr(i))), Control.ControlCollection)(StringTable.StringTable.GetMessageText(969382) & CStr(i))), NewNumericUpDown).Value = New Decimal(.PortionTimes100 / 100)
                        End If
                    End With
                Next
            End With
        End If

        ' Without booking rights, the caption with id 78944 is removed and the list is sent again.
        ' When that caption was never added (bureau branch or leave templates in use), Remove
        ' finds nothing and the list is sent unchanged.
        If Not canBook Then
            tabNames.Remove(StringTable.StringTable.GetMessageText(78944))
            CType(GetMainScrollPanel(Me), ClientControls.ButtonListPanel).SetItems(tabNames)
        End If
    End Sub
End Class
End Namespace
