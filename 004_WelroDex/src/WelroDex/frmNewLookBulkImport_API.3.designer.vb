Namespace WelroDex
Partial Public Class frmNewLookBulkImport_API
    Inherits frmBulkImport_API

End Class
End Namespace
