Namespace WelroDex
Partial Class frmEndOfDay_API_Faster
    Inherits System.Windows.Forms.Form

    Public WithEvents chkFlipTimes As System.Windows.Forms.CheckBox
    Public WithEvents chkCostPerShift As System.Windows.Forms.CheckBox
    Public WithEvents lblDailyCost As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblDailyHours As System.Windows.Forms.Label
    Public WithEvents btnPrintPeriod As System.Windows.Forms.Button
    Public WithEvents btnPrintDay As System.Windows.Forms.Button
    Public WithEvents btnReset As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents pnlBottom As System.Windows.Forms.Panel
    Public WithEvents lblInstruct As System.Windows.Forms.Label
    Public WithEvents pnlhidelabels As System.Windows.Forms.Panel
    Public WithEvents cmbShowDept As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Public WithEvents txtSearch As System.Windows.Forms.TextBox
    Public WithEvents btnNextDay As System.Windows.Forms.Button
    Public WithEvents btnPreviousDay As System.Windows.Forms.Button
    Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Public WithEvents btnSaveAsIncomplete As System.Windows.Forms.Button
End Class
End Namespace
