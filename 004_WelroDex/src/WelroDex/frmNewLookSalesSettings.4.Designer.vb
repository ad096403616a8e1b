Namespace WelroDex
Partial Class frmNewLookSalesSettings
    Inherits frmSalesSettings
End Class
End Namespace
