Namespace WelroDex
Partial Public Class frmNewLookImportStaff_API
    Inherits WelroDex.frmImportStaff_API

End Class
End Namespace
