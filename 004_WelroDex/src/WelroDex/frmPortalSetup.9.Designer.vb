Namespace WelroDex
Partial Class frmPortalSetup
    Inherits System.Windows.Forms.Form

End Class
End Namespace
