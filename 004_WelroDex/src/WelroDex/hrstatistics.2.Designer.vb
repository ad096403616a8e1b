Namespace WelroDex
Partial Class hrstatistics
    Inherits System.Windows.Forms.Form

    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents butRefresh As System.Windows.Forms.Button
    Friend WithEvents butPrint As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents grdReports As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkRepSel As System.Windows.Forms.CheckBox
    Friend WithEvents butToXL As System.Windows.Forms.Button
    Friend WithEvents tcReports As System.Windows.Forms.TabControl
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents grdsites As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkSelSites As System.Windows.Forms.CheckBox
    Friend WithEvents butSave As System.Windows.Forms.Button
End Class
End Namespace
