Namespace RosterForms
Partial Class RosterForm
    Inherits System.Windows.Forms.Form

    Public WithEvents pnlDepartment As System.Windows.Forms.Panel
    Public WithEvents lblDept As System.Windows.Forms.Label
    Public WithEvents btnPrint As System.Windows.Forms.Button
    Public WithEvents pnlMenu As System.Windows.Forms.Panel
    Public WithEvents radRoster As System.Windows.Forms.RadioButton
    Public WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents btnSave As System.Windows.Forms.Button
    Public WithEvents radBudget As System.Windows.Forms.RadioButton
    Public WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Public WithEvents tmrClose As System.Windows.Forms.Timer
    Public WithEvents tmrStatus As System.Windows.Forms.Timer
    Public WithEvents ctlPays As WelroDex.uctPays
    Public WithEvents ctlBudget As WelroDex.uctBudget
    Public WithEvents tmrUpdate As Global.System.Windows.Forms.Timer
    Public WithEvents cboSort As Global.System.Windows.Forms.ComboBox
    Public WithEvents radSales As Global.System.Windows.Forms.RadioButton
    Public WithEvents ctlSales As Global.WelroDex.uctSales
    Public WithEvents btnDelete As Global.System.Windows.Forms.Button
End Class
End Namespace
