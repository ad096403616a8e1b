Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits WelroDex.frmStaffEdit_API

    Friend WithEvents nupdOverrideLimitHoursValue As WelroDex.NewNumericUpDown
    Friend WithEvents nchkOverrideEmailSet As WelroDex.NewGroupCheck
    Friend WithEvents NewLabel11 As WelroDex.NewLabel
    Friend WithEvents ntxtOverrideEmailValue As WelroDex.NewTextBox
    Friend WithEvents nchkOverrideMobileSet As WelroDex.NewGroupCheck
    Friend WithEvents NewLabel10 As WelroDex.NewLabel
    Friend WithEvents ntxtOverrideMobileValue As WelroDex.NewTextBox
    Friend WithEvents nchkOverrideHideFromNonAdminSet As WelroDex.NewGroupCheck
    Friend WithEvents nchkOverrideHideFromNonAdminValue As WelroDex.NewCheckBox
    Friend WithEvents nchkOverrideExcludeFromBudgetsSet As WelroDex.NewGroupCheck
    Friend WithEvents nchkOverrideExcludeFromBudgetsValue As WelroDex.NewCheckBox
    Friend WithEvents pnlRostering As System.Windows.Forms.Panel
    Friend WithEvents ngrDepartments As WelroDex.NewuctGrid
    Friend WithEvents nlbDept As WelroDex.NewLabel
    Friend WithEvents ncoDepartment As WelroDex.NewCombo
    Friend WithEvents nckLimitHours As WelroDex.NewGroupCheck
    Friend WithEvents nudLimitHours As WelroDex.NewNumericUpDown
    Friend WithEvents nckMinHours As WelroDex.NewGroupCheck
    Friend WithEvents nudMinHours As WelroDex.NewNumericUpDown
    Friend WithEvents pnlOptions As System.Windows.Forms.Panel
    Friend WithEvents nckContractor As WelroDex.NewCheckBox
    Friend WithEvents nckHideFromNonAdmin As WelroDex.NewCheckBox
    Friend WithEvents nckClockOnWithPassword As WelroDex.NewCheckBox
    Friend WithEvents nckNoRosterPrint As WelroDex.NewCheckBox
    Friend WithEvents nckNoClockIn As WelroDex.NewCheckBox
    Friend WithEvents nckExludeFromBudgets As WelroDex.NewCheckBox
    Friend WithEvents nckHideOnPayrollReports As WelroDex.NewCheckBox
    Friend WithEvents nckNotToPayroll As WelroDex.NewCheckBox
    Friend WithEvents ngcMobileOld As WelroDex.NewGroupCheck
    Friend WithEvents NewLabel7 As WelroDex.NewLabel
    Friend WithEvents NewLabel6 As WelroDex.NewLabel
    Friend WithEvents NewLabel5 As WelroDex.NewLabel
    Friend WithEvents NewLabel4 As WelroDex.NewLabel
    Friend WithEvents nllMobileOld As WelroDex.NewLinkLabel
    Friend WithEvents ntbMobileOldInstructions As WelroDex.NewTextBox
    Friend WithEvents nbtMobileOldSendEmail As WelroDex.NewButton
    Friend WithEvents ntbMobileOldPassword As WelroDex.NewTextBox
    Friend WithEvents ntbMobileOldUsername As WelroDex.NewTextBox
    Friend WithEvents ntbMobileOldClient As WelroDex.NewTextBox
    Friend WithEvents ngcMobileNew As WelroDex.NewGroupCheck
    Friend WithEvents nllMobileNew As WelroDex.NewLinkLabel
    Friend WithEvents NewLabel8 As WelroDex.NewLabel
    Friend WithEvents ntbMobileNewUsernameEmail As WelroDex.NewTextBox
    Friend WithEvents ntbMobileNewPortalRequired As WelroDex.NewTextBox
    Friend WithEvents ntbMobileNewInstructions As WelroDex.NewTextBox
    Friend WithEvents nbtMobileNewSendEmail As WelroDex.NewButton
    Friend WithEvents nlchkShiftPerWeek As WelroDex.NewGroupCheck
End Class
End Namespace
