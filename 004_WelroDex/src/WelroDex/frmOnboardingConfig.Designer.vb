Namespace WelroDex
Partial Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents c1TabControl As C1.Win.C1Command.C1DockingTab
    Public WithEvents tpContactDetails As C1.Win.C1Command.C1DockingTabPage
    Public WithEvents txtEmpContact2Email As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents txtEmpContact2Mobile As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents txtEmpContact2PhNumber As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents txtEmpContact2Name As System.Windows.Forms.TextBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents txtEmpContact1Email As System.Windows.Forms.TextBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents txtEmpContact1Mobile As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents txtEmpContact1PhNumber As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents txtEmpContact1Name As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents tpFieldRequirements As C1.Win.C1Command.C1DockingTabPage
    Public WithEvents gbStaffDetails As System.Windows.Forms.GroupBox
    Public WithEvents _chkStaffEmail As System.Windows.Forms.CheckBox
    Public WithEvents chkNokContactHomePh As System.Windows.Forms.CheckBox
    Public WithEvents chkNokContactMobile As System.Windows.Forms.CheckBox
    Public WithEvents chkNokContactAddress As System.Windows.Forms.CheckBox
    Public WithEvents chkNOkContactName As System.Windows.Forms.CheckBox
    Public WithEvents _chk_StaffHomeNumber As System.Windows.Forms.CheckBox
    Public WithEvents _chk_StaffMobile As System.Windows.Forms.CheckBox
    Public WithEvents _chkStaff_Address As System.Windows.Forms.CheckBox
    Public WithEvents _chk_StaffDOB As System.Windows.Forms.CheckBox
    Public WithEvents _chk_StaffName As System.Windows.Forms.CheckBox
    Public WithEvents GBFinancials As System.Windows.Forms.GroupBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents txtSuggestedSuperFundURL As System.Windows.Forms.TextBox
    Public WithEvents rdATOSupereCopy As System.Windows.Forms.RadioButton
    Public WithEvents rdATOSuperManual As System.Windows.Forms.RadioButton
    Public WithEvents rdATOTFNeCopy As System.Windows.Forms.RadioButton
    Public WithEvents rdATOTFNManual As System.Windows.Forms.RadioButton
    Public WithEvents chkBankDetails As System.Windows.Forms.CheckBox
    Public WithEvents btnClose As System.Windows.Forms.Button
End Class
End Namespace
