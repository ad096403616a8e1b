Namespace WelroDex
Partial Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    Friend WithEvents pbStores As System.Windows.Forms.ProgressBar
    Friend WithEvents pbEmployees As System.Windows.Forms.ProgressBar
    Friend WithEvents btnSelectRed As System.Windows.Forms.Button
    Friend WithEvents btnSelectOrange As System.Windows.Forms.Button
    Friend WithEvents btnSelectGreen As System.Windows.Forms.Button
    Friend WithEvents btnSelectBlue As System.Windows.Forms.Button
    Friend WithEvents chkBranchToAccrualImport As System.Windows.Forms.CheckBox
    Friend WithEvents btnUntick As System.Windows.Forms.Button
    Friend WithEvents btnTick As System.Windows.Forms.Button
    Friend WithEvents lblInvalid As System.Windows.Forms.Label
    Friend WithEvents lblDelete As System.Windows.Forms.Label
    Friend WithEvents lblUpdate As System.Windows.Forms.Label
    Friend WithEvents lblCreate As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents colAutoPay As System.Windows.Forms.ColumnHeader
    Friend WithEvents colBaseRate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDepartment As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFirstName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSurname As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStores As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAction As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnImportBens As New System.Windows.Forms.Button

End Class
End Namespace
