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
    ' Repeats Label4 of frmBulkImport_API.Designer.vb (line 392) under its backing-field name; the designer copy is built.
#If False Then
    Protected WithEvents _Label4 As System.Windows.Forms.Label
#End If
    Protected WithEvents colAction As System.Windows.Forms.ColumnHeader
    ' Repeats Label3, Label2 and Label1 of frmBulkImport_API.Designer.vb (lines 393-395) under their backing-field names; the designer copies are built.
#If False Then
    Protected WithEvents _Label3 As System.Windows.Forms.Label
    Protected WithEvents _Label2 As System.Windows.Forms.Label
    Protected WithEvents _Label1 As System.Windows.Forms.Label
#End If
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents colStore As System.Windows.Forms.ColumnHeader
End Class
End Namespace
