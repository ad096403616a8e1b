Namespace WelroDex
Partial Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    Friend WithEvents TitleBar As NewTitleBar
    Friend WithEvents tcSSConfig As System.Windows.Forms.TabControl
    Friend WithEvents tpSiteMapping As System.Windows.Forms.TabPage
    Friend WithEvents tpEmployeeMappings As System.Windows.Forms.TabPage
    Friend WithEvents grdExtIntSiteMappings As WelroDex.NewFlexGrid
    Friend WithEvents pnlConfigButtons As System.Windows.Forms.Panel
    Friend WithEvents grdBridaToStaff As WelroDex.NewFlexGrid
    Friend WithEvents pnlSite As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents btnSaveConfig As WelroDex.NewButton
    Friend WithEvents btnValidate As WelroDex.NewButton
    Friend WithEvents txtDomeUsername As WelroDex.NewTextBox
    Friend WithEvents NewLabel4 As WelroDex.NewLabel
    Friend WithEvents chkUseDomeCred As WelroDex.NewGroupCheck
    Friend WithEvents txtDomeId As WelroDex.NewTextBox
    Friend WithEvents NewLabel5 As WelroDex.NewLabel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents cboSiteMappingsiteList As WelroDex.NewCombo
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents cboStaffMappingSiteList As WelroDex.NewCombo
    Friend WithEvents btnLoadStaffGrids As WelroDex.NewButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel6 As WelroDex.NewLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents NewLabel7 As WelroDex.NewLabel
    Friend WithEvents grdExtIntStaff As WelroDex.NewFlexGrid
End Class
End Namespace
