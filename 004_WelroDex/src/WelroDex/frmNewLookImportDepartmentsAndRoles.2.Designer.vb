Namespace WelroDex
Partial Class frmNewLookImportDepartmentsAndRoles
    Inherits System.Windows.Forms.Form

End Class
End Namespace
