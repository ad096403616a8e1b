Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    Friend WithEvents ndtPayLevelAutoAdjust As NewuctDate
    Friend WithEvents nckManualHours As NewGroupCheck
    Friend WithEvents nbtManualHours As NewButton
    Friend WithEvents pnlLeave As System.Windows.Forms.Panel
    Friend WithEvents nbtCopyTemplEmp As NewButton
    Friend WithEvents nbtCopyTemplWeek As NewButton
    Friend WithEvents nlbTemplateFrom As NewLabel
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents nlbWorkday As NewLabel
    Friend WithEvents pnlNLLeaveStrips As System.Windows.Forms.Panel
    Friend WithEvents ndtTemplateFrom As NewDateTimePicker
    Friend WithEvents ncoTemplateWeek As NewCombo
    Friend WithEvents nbtDeleteTemplate As NewButton
    Friend WithEvents nbtCreateTemplate As NewButton
    Friend WithEvents nudWorkday As NewNumericUpDown
    Friend WithEvents pnlStores As System.Windows.Forms.Panel
    Friend WithEvents nlvAlsoWorksAt As NewListView
    Friend WithEvents NewLabel9 As NewLabel
    Friend WithEvents ncoMainStore As NewSortedCombo
    Friend WithEvents pnlQualifications As System.Windows.Forms.Panel
    Friend WithEvents nbtAddQual As NewButton
    Friend WithEvents nbtDelQual As NewButton
    Friend WithEvents ngrQualifications As NewFlexGrid
    Friend WithEvents pnlAccruals As System.Windows.Forms.Panel
    Friend WithEvents nlbBalanceAsAt As NewLabel
    Friend WithEvents ndtBalanceAsAt As NewuctDate
    Friend WithEvents nbtPrint As NewButton
    Friend WithEvents nbtAdjust As NewButton
    Friend WithEvents nlvAccruals As NewListView
    Friend WithEvents pnlOther As System.Windows.Forms.Panel
    Friend WithEvents nlbCostCentre As NewLabel
    Friend WithEvents ncoCostCentre As NewCombo
    Friend WithEvents nlbGender As NewLabel
    Friend WithEvents nlbDisplayName As NewLabel
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents ncoGender As NewCombo
    Friend WithEvents ndtStartDate As NewuctDate
    Friend WithEvents ngcTerminate As NewGroupCheck
    Friend WithEvents ndtTerminate As NewDateTimePicker
    Friend WithEvents ntbDisplayName As NewTextBox
    Friend WithEvents pnlOverrides As System.Windows.Forms.Panel
    Friend WithEvents nchkOverrideHideOnClockListSet As NewGroupCheck
    Friend WithEvents nchkOverrideHideOnClockListValue As NewCheckBox
    Friend WithEvents nchkOverrideMinHoursSet As NewGroupCheck
    Friend WithEvents nchkOverrideMinHoursValue As NewGroupCheck
    Friend WithEvents nupdOverrideMinHoursValue As NewNumericUpDown
    Friend WithEvents nchkOverrideLimitHoursSet As NewGroupCheck
    Friend WithEvents nchkOverrideLimitHoursValue As NewGroupCheck
End Class
End Namespace
