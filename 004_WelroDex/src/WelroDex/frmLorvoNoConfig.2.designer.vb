Namespace WelroDex
Partial Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents TitleBar As NewTitleBar
    Friend WithEvents tcMain As System.Windows.Forms.TabControl
    Friend WithEvents tpDomeCredentials As System.Windows.Forms.TabPage
    Friend WithEvents splitterCredentials As System.Windows.Forms.SplitContainer
    Friend WithEvents txtDomePassword As NewTextBox
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents txtDomeUserId As NewTextBox
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents txtDomeCompanyID As NewTextBox
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents tpSiteMapping As System.Windows.Forms.TabPage
    Friend WithEvents chkIgnoreopsWithBlankNames As NewCheckBox
    Friend WithEvents chkKeepExistingShiftsforNonSimpleSalonOperators As NewCheckBox
    Friend WithEvents chkCreateShiftForUnknownStaffasUnassignedShift As NewCheckBox
    Friend WithEvents NewLabel16 As NewLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grdSiteMappings As NewFlexGrid
    Friend WithEvents NewLabel4 As NewLabel
    Friend WithEvents tpStaffMapping As System.Windows.Forms.TabPage
    Friend WithEvents NewLabel5 As NewLabel
    Friend WithEvents cmbOrgName As NewCombo
    Friend WithEvents pnlCredentialsbutton As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As NewButton
    Friend WithEvents btnDone As NewButton
    Friend WithEvents txtPayrollemail As NewTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkShowMissingCompanyIDS As NewCheckBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
End Class
End Namespace
