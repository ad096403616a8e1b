Namespace WelroDex
Partial Class frmNewLookSettingsLeave
    Inherits WelroDex.frmSportalLeaveRequestRestrictions

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nclbLeaveRoles As NewCheckedListBox
    Friend WithEvents nlpDateRestrict As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents nbtReload As NewButton
    Friend WithEvents nbtRemove As NewButton
    Friend WithEvents NewLabel4 As NewLabel
    Friend WithEvents nbtExclude As NewButton
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents ndtTo As NewDateTimePicker
    Friend WithEvents ndtFrom As NewDateTimePicker
    Friend WithEvents nlpStaffRestrict As System.Windows.Forms.Panel
    Friend WithEvents nlpEmails As System.Windows.Forms.Panel
    Friend WithEvents nlpPermissions As System.Windows.Forms.Panel
    Friend WithEvents nudMaxOnLeave As NewNumericUpDown
    Friend WithEvents nckMaxOnLeave As NewGroupCheck
    Friend WithEvents ngrLimitPerDept As NewFlexGrid
    Friend WithEvents ngrNoLimit As NewFlexGrid
    Friend WithEvents NewLabel5 As NewLabel
    Friend WithEvents nckLimitPerDept As NewGroupCheck
    Friend WithEvents nckShowOnCal As NewGroupCheck
    Friend WithEvents ncoShowOnCal As NewCombo
    Friend WithEvents NewLabel6 As NewLabel
    Friend WithEvents ntbEmail As NewTextBox
    Friend WithEvents NewLabel7 As NewLabel
    Friend WithEvents nckEmailPerDept As NewGroupCheck
    Friend WithEvents ngrEmailPerDept As NewFlexGrid
    Friend WithEvents ngrAccrualPermissions As NewFlexGrid
    Friend WithEvents ngrLeavePermissions As NewFlexGrid
    Friend WithEvents NewLabel8 As NewLabel
    Friend WithEvents NewLabel9 As NewLabel
    Friend WithEvents nlpRoster As System.Windows.Forms.Panel
    Friend WithEvents nraCombineRoster As NewRadioButton
    Friend WithEvents nraRemoveRoster As NewRadioButton
    Friend WithEvents NewLabel10 As NewLabel
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents ngrExclusions As NewFlexGrid
    Friend WithEvents nlChkdoNotAllowRequestsIntoFinalisedRoster As NewCheckBox
    Friend WithEvents nlpApprovalActions As System.Windows.Forms.Panel
    Friend WithEvents NewLabel11 As NewLabel
    Friend WithEvents nlgrdApprovalActions As NewFlexGrid
End Class
End Namespace
