Namespace WelroDex
Partial Class frmStaffEdit_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents dteDOB As uctDate
    Protected WithEvents CasLoadedLabel As System.Windows.Forms.Label
    Protected WithEvents EmailLabel As System.Windows.Forms.Label
    Protected WithEvents EmailTextBox As System.Windows.Forms.TextBox
    Protected WithEvents DeptsGrid As uctGrid
    Protected WithEvents ManualHoursCheck As uctGroupCheck
    Protected WithEvents ManualHoursButton As System.Windows.Forms.Button
    Protected WithEvents MobileCheck As uctGroupCheck
    Protected WithEvents MobileEmailButton As System.Windows.Forms.Button
    Protected WithEvents MobilePasswordTextBox As System.Windows.Forms.TextBox
    Protected WithEvents MobilePasswordLabel As System.Windows.Forms.Label
    Protected WithEvents MobileUsernameTextBox As System.Windows.Forms.TextBox
    Protected WithEvents MobileUsernameLabel As System.Windows.Forms.Label
    Protected WithEvents MobileClientTextBox As System.Windows.Forms.TextBox
    Protected WithEvents MobileClientLabel As System.Windows.Forms.Label
    Protected WithEvents GeneralLabel1 As System.Windows.Forms.Label
    Protected WithEvents CostCentreCombo As System.Windows.Forms.ComboBox
    Protected WithEvents CostCentreLabel As System.Windows.Forms.Label
    Protected WithEvents HideFromNonAdminCheck As System.Windows.Forms.CheckBox
    Protected WithEvents OverridesTab As System.Windows.Forms.TabPage
    Protected WithEvents Label8 As System.Windows.Forms.Label
    Protected WithEvents OverrideEmailTextBox As System.Windows.Forms.TextBox
    Protected WithEvents OverrideHideOnClockListCheck As System.Windows.Forms.CheckBox
    Protected WithEvents OverrideHideFromNonAdminCheck As System.Windows.Forms.CheckBox
    Protected WithEvents OverrideExcludeFromBudgetsCheck As System.Windows.Forms.CheckBox
    Protected WithEvents chkOverrideExcludeFromBudgetsSet As uctGroupCheck
    Protected WithEvents OverrideEmailSetCheck As uctGroupCheck
    Protected WithEvents OverrideHideOnClockListSetCheck As uctGroupCheck
    Protected WithEvents OverrideHideFromNonAdminSetCheck As uctGroupCheck
    Protected WithEvents OverrideLimitHoursSetCheck As uctGroupCheck
    Protected WithEvents OverrideLimitHoursValueCheck As uctGroupCheck
End Class
End Namespace
