Namespace WelroDex
Partial Class frmJobsByRole
    Inherits System.Windows.Forms.Form

    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents grdTimeSheets As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents butRefresh As System.Windows.Forms.Button
    Friend WithEvents butPrint As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grdsites As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkSelSites As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkExpSite As System.Windows.Forms.CheckBox
    Friend WithEvents chkexpstaff As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbStaffList As System.Windows.Forms.ComboBox
    Friend WithEvents butSaveToXL As System.Windows.Forms.Button
    Friend WithEvents chkExpDate As System.Windows.Forms.CheckBox
End Class
End Namespace
