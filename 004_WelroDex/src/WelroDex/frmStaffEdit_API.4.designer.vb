Namespace WelroDex
Partial Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents updOverrideLimitHoursValue As System.Windows.Forms.NumericUpDown
    Protected WithEvents lblMobileURL As System.Windows.Forms.Label
    Protected WithEvents btnPrintAccruals As System.Windows.Forms.Button
    Protected WithEvents pnldropdowns As System.Windows.Forms.Panel
    Protected WithEvents pnldeptstore As System.Windows.Forms.Panel
    Protected WithEvents Panel3 As System.Windows.Forms.Panel
    Protected WithEvents Panel2 As System.Windows.Forms.Panel
    Protected WithEvents Panel1 As System.Windows.Forms.Panel
    Protected WithEvents pnlpg As System.Windows.Forms.Panel
    Protected WithEvents Panel4 As System.Windows.Forms.Panel
    Protected WithEvents Panel7 As System.Windows.Forms.Panel
    Protected WithEvents Panel6 As System.Windows.Forms.Panel
    Protected WithEvents Panel9 As System.Windows.Forms.Panel
    Protected WithEvents Panel8 As System.Windows.Forms.Panel
    Protected WithEvents cmbgender As System.Windows.Forms.ComboBox
    Protected WithEvents Label9 As System.Windows.Forms.Label
    Protected WithEvents pnlwheretoshow As System.Windows.Forms.Panel
    Protected WithEvents chkOverrideMinHoursSet As WelroDex.uctGroupCheck
    Protected WithEvents chkOverrideMinHoursValue As WelroDex.uctGroupCheck
    Protected WithEvents updOverrideMinHoursValue As System.Windows.Forms.NumericUpDown
    Protected WithEvents lblWDLHours As System.Windows.Forms.Label
    Protected WithEvents updWDL As System.Windows.Forms.NumericUpDown
    Protected WithEvents lblWDL As System.Windows.Forms.Label
    Protected WithEvents pnlPayLevelAutoAdjust As System.Windows.Forms.Panel
    Protected WithEvents lblQualification As System.Windows.Forms.Label
    Protected WithEvents cboPayLevelAutoAdjust As System.Windows.Forms.ComboBox
    Protected WithEvents pnlPayLevelAutoAdjustDate As System.Windows.Forms.Panel
    Protected WithEvents dtePayLevelAutoAdjustDate As WelroDex.uctDate
    Protected WithEvents lblQualificationDate As System.Windows.Forms.Label
    Protected WithEvents lblMinRosteredHrs As System.Windows.Forms.Label
    Protected WithEvents chkLimitHours As WelroDex.uctGroupCheck
    Protected WithEvents lblLimitHours As System.Windows.Forms.Label
    Protected WithEvents chkMinRosteredHrs As WelroDex.uctGroupCheck
    Protected WithEvents updLimitHours As System.Windows.Forms.NumericUpDown
    Protected WithEvents updMinHrs As System.Windows.Forms.NumericUpDown
    Protected WithEvents lblOverrideMinHoursValue As System.Windows.Forms.Label
    Protected WithEvents lblOverrideLimitHoursValue As System.Windows.Forms.Label
    Protected WithEvents txtMobile As System.Windows.Forms.TextBox
    Protected WithEvents Label10 As System.Windows.Forms.Label
End Class
End Namespace
