Namespace WelroDex
Partial Class frmNewLookStaffEdit_API
    Inherits frmStaffEdit_API

    Friend WithEvents NewLabel35 As NewLabel
    Friend WithEvents txtAccountNo_1 As NewTextBox
    Friend WithEvents NewLabel37 As NewLabel
    Friend WithEvents NewLabel38 As NewLabel
    Friend WithEvents txtBSB_1 As NewTextBox
    Friend WithEvents txtAccountName_1 As NewTextBox
    Friend WithEvents nbtRefreshParallelMYOB As NewButton
    Friend WithEvents nckEnableServiceItemsPerEmp As NewGroupCheck
    Friend WithEvents nckCreateTSAsSupplier As NewCheckBox
    Friend WithEvents nbtDownloadServiceItems As NewButton
    Friend WithEvents ncbServiceItems As NewCombo
    Friend WithEvents nlpAvgWeeklyHrs As System.Windows.Forms.Panel
    Friend WithEvents NewLabel31 As NewLabel
    Friend WithEvents NewLabel33 As NewLabel
    Friend WithEvents nupdAvgWeeklyHrs As NewNumericUpDown
End Class
End Namespace
