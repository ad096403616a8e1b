Namespace WelroDex
Partial Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

End Class
End Namespace
