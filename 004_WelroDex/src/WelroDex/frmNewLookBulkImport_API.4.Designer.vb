Namespace WelroDex
Partial Class frmNewLookBulkImport_API
    Inherits WelroDex.frmBulkImport_API

End Class
End Namespace
