Namespace WelroDex
Partial Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents grdBridaToStaff As NewFlexGrid
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnMatchSelected As NewButton
    Friend WithEvents chkManualMatch As NewCheckBox
    Friend WithEvents NewLabel17 As NewLabel
    Friend WithEvents txtWlSearch As NewTextBox
    Friend WithEvents NewLabel6 As NewLabel
    Friend WithEvents grdSSStaff As NewFlexGrid
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel15 As NewLabel
    Friend WithEvents txtssSearch As NewTextBox
    Friend WithEvents NewLabel7 As NewLabel
    Friend WithEvents pnlSite As System.Windows.Forms.Panel
    Friend WithEvents btnClearMatches As NewButton
    Friend WithEvents chkMatchPartial As NewCheckBox
    Friend WithEvents btnSaveMatches As NewButton
    Friend WithEvents chkHideMatched As NewCheckBox
    Friend WithEvents btnMatch As NewButton
    Friend WithEvents btnLoadStaffGrids As NewButton
    Friend WithEvents chkEnableToggle As NewCheckBox
    Friend WithEvents tpRoleMappings As System.Windows.Forms.TabPage
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents btnSaveRosterTypesMApping As NewButton
End Class
End Namespace
