Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits WelroDex.frmStaffEdit_API

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents pnlStaffDetail As System.Windows.Forms.Panel
    Friend WithEvents nlbDOB As WelroDex.NewLabel
    Friend WithEvents nlbMobile As WelroDex.NewLabel
    Friend WithEvents nlbEmail As WelroDex.NewLabel
    Friend WithEvents nlbSurname As WelroDex.NewLabel
    Friend WithEvents nlbFirstName As WelroDex.NewLabel
    Friend WithEvents nlbPayrollCode As WelroDex.NewLabel
    Friend WithEvents ntbSurname As WelroDex.NewTextBox
    Friend WithEvents ndtDOB As WelroDex.NewuctDate
    Friend WithEvents ntbMobile As WelroDex.NewTextBox
    Friend WithEvents ntbFirstName As WelroDex.NewTextBox
    Friend WithEvents ntbEmail As WelroDex.NewTextBox
    Friend WithEvents ntbPayrollCode As WelroDex.NewTextBox
    Friend WithEvents scrMain As ClientControls.ButtonListPanel
    Friend WithEvents pnlRates2 As Panel
    Friend WithEvents nbtRefreshMYOB As NewButton
    Friend WithEvents nlbCasLoad As NewLabel
    Friend WithEvents pnlRateGrid As Panel
    Friend WithEvents NewLabel13 As NewLabel
    Friend WithEvents ngrRates As NewuctGrid
    Friend WithEvents pnlEntGrid As Panel
    Friend WithEvents nlbEntitlements As NewLabel
    Friend WithEvents nlvEntitlements As NewListView
    Friend WithEvents pnlAloGrid As Panel
    Friend WithEvents nlbAllow As NewLabel
    Friend WithEvents ngrAllowDeduct As NewDataGridView
    Friend WithEvents pnlPayroll As Panel
    Friend WithEvents npaTABSLoc As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents ntbTABSLoc As NewTextBox
    Friend WithEvents nudHours As NewNumericUpDown
    Friend WithEvents nlbHours As NewLabel
    Friend WithEvents nckOverrideHours As NewGroupCheck
    Friend WithEvents nudOverrideHours As NewNumericUpDown
    Friend WithEvents nlbPayLevelAutoAdjustDate As NewLabel
    Friend WithEvents nlbPayLevelAutoAdjust As NewLabel
    Friend WithEvents nlbPayLevel As NewLabel
    Friend WithEvents nlbPayGroup As NewLabel
    Friend WithEvents ncoPayLevelAutoAdjust As NewCombo
    Friend WithEvents ncoPayLevel As NewCombo
    Friend WithEvents ncoPayGroup As NewCombo
End Class
End Namespace
