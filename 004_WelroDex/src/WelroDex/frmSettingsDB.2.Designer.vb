Namespace WelroDex
Partial Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    Public WithEvents txtMYOBIP As System.Windows.Forms.TextBox
    Public WithEvents txtMyMYOBPassword As System.Windows.Forms.TextBox
    Public WithEvents lblMyMYOBPassword As System.Windows.Forms.Label
    Public WithEvents txtMyMYOBEmail As System.Windows.Forms.TextBox
    Public WithEvents chkPrompt As System.Windows.Forms.CheckBox
    Public WithEvents lblMyMYOBEmail As System.Windows.Forms.Label
    Public WithEvents chkXeroIndividually As System.Windows.Forms.CheckBox
    Public WithEvents lblUserId As System.Windows.Forms.Label
    Public WithEvents cboDriver As System.Windows.Forms.ComboBox
    Public WithEvents cboConnect As System.Windows.Forms.ComboBox
    Public WithEvents butPickSite As System.Windows.Forms.Button
    Public WithEvents lblDriver As System.Windows.Forms.Label
    Public WithEvents lblConnect As System.Windows.Forms.Label
    Public WithEvents txtUserID As System.Windows.Forms.TextBox
    Public WithEvents lblPassword As System.Windows.Forms.Label
    Public WithEvents txtPassword As System.Windows.Forms.TextBox
    Public WithEvents chkMYOB As System.Windows.Forms.RadioButton
    Public WithEvents chkMaxTimeoutMYOB As uctGroupCheck
    Public WithEvents lblSecondsBeforeTimeout As System.Windows.Forms.Label
    Public WithEvents updMaxTimeoutMYOB As System.Windows.Forms.NumericUpDown
    Public WithEvents chkJobCosting As uctGroupCheck
    Public WithEvents radByRole As System.Windows.Forms.RadioButton
    Public WithEvents radByDepartment As System.Windows.Forms.RadioButton
    Public WithEvents cbTimesheetStatus As System.Windows.Forms.ComboBox
    Public WithEvents lblTimesheetStatus As System.Windows.Forms.Label
    Public WithEvents btnTimesheetColOrder As System.Windows.Forms.Button
    Public WithEvents chkXeroFullManual As System.Windows.Forms.CheckBox
    Friend WithEvents chkXeroManual As uctGroupCheck
End Class
End Namespace
