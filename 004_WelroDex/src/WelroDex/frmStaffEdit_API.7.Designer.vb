Namespace WelroDex
Partial Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlReckon As System.Windows.Forms.Panel
    Friend WithEvents chkEnableServiceItemsPerEmp As WelroDex.uctGroupCheck
    Friend WithEvents chkCreateTSAsSupplier As System.Windows.Forms.CheckBox

    Friend WithEvents lblCostCentre As System.Windows.Forms.Label
    Friend WithEvents cboCostCentre As System.Windows.Forms.ComboBox
    Friend WithEvents btnMobileEmail As System.Windows.Forms.Button
    Friend WithEvents txtMobileUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkOverrideLimitHoursValue As WelroDex.uctGroupCheck
    Friend WithEvents chkOverrideExcludeFromBudgetsValue As System.Windows.Forms.CheckBox
    Friend WithEvents chkOverrideEmailSet As WelroDex.uctGroupCheck
    Friend WithEvents chkOverrideHideOnClockListSet As WelroDex.uctGroupCheck
    Friend WithEvents chkOverrideHideFromNonAdminSet As WelroDex.uctGroupCheck
End Class
End Namespace
