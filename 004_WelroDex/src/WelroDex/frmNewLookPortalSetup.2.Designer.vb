Namespace WelroDex
Partial Class frmNewLookPortalSetup
    Inherits frmPortalSetup

End Class
End Namespace
