Namespace StaffRoster
Partial Class StaffListForm
    Inherits System.Windows.Forms.Form

    Protected WithEvents btnClose As System.Windows.Forms.Button
    Protected WithEvents btnSetSelected As System.Windows.Forms.Button
    Public WithEvents btnEdit As System.Windows.Forms.Button
    Public WithEvents btnCreate As System.Windows.Forms.Button
    Public WithEvents lvwStaff As System.Windows.Forms.ListView
    Protected WithEvents colSurname As System.Windows.Forms.ColumnHeader
    Protected WithEvents colFirstName As System.Windows.Forms.ColumnHeader
    Protected WithEvents colAge As System.Windows.Forms.ColumnHeader
    Protected WithEvents colDepartment As System.Windows.Forms.ColumnHeader
    Protected WithEvents colPayGroup As System.Windows.Forms.ColumnHeader
    Protected WithEvents colBaseRate As System.Windows.Forms.ColumnHeader
    Protected WithEvents colPayLevel As System.Windows.Forms.ColumnHeader
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents lblTotalStaff As System.Windows.Forms.Label
    Protected WithEvents btnPrint As System.Windows.Forms.Button
    Protected WithEvents btnPrintByDept As System.Windows.Forms.Button
    Protected WithEvents chkShowTerm As System.Windows.Forms.CheckBox
    Protected WithEvents lblStore As System.Windows.Forms.Label

    Protected WithEvents cboStore As WelroDex.uctSortedCombo
    Protected WithEvents colCode As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnExport As System.Windows.Forms.Button
    Protected WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Protected WithEvents colInfo As System.Windows.Forms.ColumnHeader
    Protected WithEvents pnlOnboard As System.Windows.Forms.Panel
    Protected WithEvents lblFilterOnboardingStaff As System.Windows.Forms.Label
End Class
End Namespace
