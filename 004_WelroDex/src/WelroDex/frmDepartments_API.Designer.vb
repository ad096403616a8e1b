Namespace WelroDex
Partial Class frmDepartments_API
    Inherits System.Windows.Forms.Form

    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents chkRosterByDept As WelroDex.uctGroupCheck
    Public WithEvents btnMoveDeptDown As System.Windows.Forms.Button
    Public WithEvents btnMoveDeptUp As System.Windows.Forms.Button
    Public WithEvents lvwDepartments As System.Windows.Forms.ListView
    Public WithEvents colDepartment As System.Windows.Forms.ColumnHeader
    Public WithEvents colMYOBJob As System.Windows.Forms.ColumnHeader
    Public WithEvents btnDepartmentDelete As System.Windows.Forms.Button
    Public WithEvents btnDepartmentCreate As System.Windows.Forms.Button
    Public WithEvents btnDepartmentEdit As System.Windows.Forms.Button
    Public WithEvents fgMain As C1.Win.C1FlexGrid.C1FlexGrid
    Public WithEvents btnRemoveImage As System.Windows.Forms.Button
    Public WithEvents btnAddImage As System.Windows.Forms.Button
    Public WithEvents pbDept As System.Windows.Forms.PictureBox
    Public WithEvents pnlImage As System.Windows.Forms.Panel

End Class
End Namespace
