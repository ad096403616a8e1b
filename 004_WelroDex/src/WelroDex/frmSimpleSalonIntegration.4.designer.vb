Namespace WelroDex
Partial Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnClose As NewButton
End Class
End Namespace
