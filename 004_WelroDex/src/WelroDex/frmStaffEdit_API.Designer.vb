Namespace WelroDex
Partial Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents Label3 As System.Windows.Forms.Label
    Protected WithEvents lblDOB As System.Windows.Forms.Label
    Protected WithEvents cboPayGroup As System.Windows.Forms.ComboBox
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents grpGeneral As System.Windows.Forms.GroupBox
    Protected WithEvents lblFirstName As System.Windows.Forms.Label
    Protected WithEvents txtFirstName As System.Windows.Forms.TextBox
    Protected WithEvents lblSurname As System.Windows.Forms.Label
    Protected WithEvents txtSurname As System.Windows.Forms.TextBox
    Protected WithEvents chkHideOnClockList As System.Windows.Forms.CheckBox
    Protected WithEvents chkHideOnTimesheet As System.Windows.Forms.CheckBox
    Protected WithEvents chkHideOnPrintedRoster As System.Windows.Forms.CheckBox
    Protected WithEvents lblPayLevel As System.Windows.Forms.Label
    Protected WithEvents cboPayLevel As System.Windows.Forms.ComboBox
    Protected WithEvents lblDisplayName As System.Windows.Forms.Label
    Protected WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Protected WithEvents chkAlwaysShowOnEndOfDay As System.Windows.Forms.CheckBox
    Protected WithEvents txtPayrollCode As System.Windows.Forms.TextBox
    Protected WithEvents lblPayrollCode As System.Windows.Forms.Label
    Protected WithEvents chkUsePassword As System.Windows.Forms.CheckBox
    Protected WithEvents lblStore As System.Windows.Forms.Label
    Protected WithEvents cboStore As WelroDex.uctSortedCombo
    Protected WithEvents cboDepartment As System.Windows.Forms.ComboBox
    Protected WithEvents lblDepartment As System.Windows.Forms.Label
    Protected WithEvents updHours As System.Windows.Forms.NumericUpDown
    Protected WithEvents lblHours As System.Windows.Forms.Label
    Protected WithEvents chkContractor As System.Windows.Forms.CheckBox
    Protected WithEvents chkAutoPay As System.Windows.Forms.CheckBox
End Class
End Namespace
