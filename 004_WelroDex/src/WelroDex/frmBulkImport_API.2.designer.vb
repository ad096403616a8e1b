Namespace WelroDex
Partial Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents lblStaff As System.Windows.Forms.Label
    Protected WithEvents lblSites As System.Windows.Forms.Label
    Protected WithEvents lblEmployees As System.Windows.Forms.Label
    Protected WithEvents lblStores As System.Windows.Forms.Label
    Protected WithEvents pbStores As System.Windows.Forms.ProgressBar
    Protected WithEvents pbEmployees As System.Windows.Forms.ProgressBar
    Protected WithEvents btnSelectRed As System.Windows.Forms.Button
    Protected WithEvents btnSelectOrange As System.Windows.Forms.Button
    Protected WithEvents btnSelectGreen As System.Windows.Forms.Button
    Protected WithEvents colAutoPay As System.Windows.Forms.ColumnHeader
    Protected WithEvents colBaseRate As System.Windows.Forms.ColumnHeader
    Protected WithEvents colPayGroup As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnSelectBlue As System.Windows.Forms.Button
    Protected WithEvents btnUntick As System.Windows.Forms.Button
    Protected WithEvents colFirstName As System.Windows.Forms.ColumnHeader
    Protected WithEvents colCode As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnTick As System.Windows.Forms.Button
    Protected WithEvents lblInvalid As System.Windows.Forms.Label
    Protected WithEvents lblDelete As System.Windows.Forms.Label
    Protected WithEvents lblUpdate As System.Windows.Forms.Label
    Protected WithEvents colSurname As System.Windows.Forms.ColumnHeader
    Protected WithEvents lblCreate As System.Windows.Forms.Label
    Protected WithEvents ofdMain As System.Windows.Forms.OpenFileDialog
    Protected WithEvents _Label4 As System.Windows.Forms.Label
    Protected WithEvents colAction As System.Windows.Forms.ColumnHeader
    Protected WithEvents _Label3 As System.Windows.Forms.Label
    Protected WithEvents _Label2 As System.Windows.Forms.Label
    Protected WithEvents _Label1 As System.Windows.Forms.Label
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents colStore As System.Windows.Forms.ColumnHeader
End Class
End Namespace
