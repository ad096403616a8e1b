Namespace WelroDex
Partial Class frmNewLookSalesSettings
    Inherits frmSalesSettings

    Friend WithEvents NewLabel2 As NewLabel
End Class
End Namespace
