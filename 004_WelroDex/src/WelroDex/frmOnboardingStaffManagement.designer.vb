Namespace WelroDex
Partial Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As Label
    Friend WithEvents grpGeneral As GroupBox
    Friend WithEvents txtMobile As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents cmbgender As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents lblEmail As Label
    Public WithEvents txtEmail As TextBox
    Friend WithEvents cboStore As uctSortedCombo
    Friend WithEvents lblStore As Label
    Public WithEvents txtPayrollCode As TextBox
    Friend WithEvents lblPayrollCode As Label
    Friend WithEvents lblDisplayName As Label
    Public WithEvents txtDisplayName As TextBox
    Friend WithEvents lblDOB As Label
    Friend WithEvents lblFirstName As Label
    Public WithEvents txtFirstName As TextBox
    Friend WithEvents lblSurname As Label
    Public WithEvents txtSurname As TextBox
    Friend WithEvents chkNonPayrollStaff As CheckBox
    Friend WithEvents gbOptionalPayInfo As GroupBox
    Friend WithEvents pnldept As Panel
    Friend WithEvents lblDepartment As Label
    Public WithEvents cboDepartment As ComboBox
    Friend WithEvents pnlPayGroup As Panel
    Friend WithEvents Label3 As Label
    Public WithEvents cboPayGroup As ComboBox
    Friend WithEvents pnlNormalButtons As Panel
    Friend WithEvents btnSaveandSend As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents Label15 As Label
    Public WithEvents txtPinCode As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
End Class
End Namespace
