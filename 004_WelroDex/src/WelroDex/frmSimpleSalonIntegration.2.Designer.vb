Namespace WelroDex
Partial Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnMatch As WelroDex.NewButton
    Friend WithEvents chkHideMatched As WelroDex.NewCheckBox
    Friend WithEvents btnSaveMatches As WelroDex.NewButton
    Friend WithEvents txtssSearch As WelroDex.NewTextBox
    Friend WithEvents tpRosterPreview As TabPage
    Friend WithEvents Panel3 As Panel
    Friend WithEvents NewLabel9 As NewLabel
    Friend WithEvents cboRosterSiteList As NewCombo
    Friend WithEvents NewLabel8 As NewLabel
    Friend WithEvents chkEnable As NewCheckBox
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents btnLoadRosterList As NewButton
    Friend WithEvents grdExternalRoster As NewFlexGrid
    Friend WithEvents Panel4 As Panel
    Friend WithEvents NewLabel10 As NewLabel
    Friend WithEvents dtRosterstartDate As NewDateTimePicker
    Friend WithEvents tpLiists As TabPage
    Friend WithEvents NewFlexGrid1 As NewFlexGrid
    Friend WithEvents Panel5 As Panel
    Friend WithEvents btnLoadLists As NewButton
    Friend WithEvents cboSSListTypes As NewCombo
    Friend WithEvents NewLabel11 As NewLabel
    Friend WithEvents cboListsSiteList As NewCombo
    Friend WithEvents NewLabel12 As NewLabel
    Friend WithEvents tpRosterTypeToRole As TabPage
    Friend WithEvents Panel6 As Panel
    Friend WithEvents btnLoadRosterTypes As NewButton
    Friend WithEvents cboRosterTypeSitesList As NewCombo
    Friend WithEvents NewLabel14 As NewLabel
    Friend WithEvents NewLabel13 As NewLabel
    Friend WithEvents fpRosterTypes As FlowLayoutPanel
End Class
End Namespace
