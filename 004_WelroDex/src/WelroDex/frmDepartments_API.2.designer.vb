Namespace WelroDex
Partial Class frmDepartments_API
    Inherits System.Windows.Forms.Form

End Class
End Namespace
