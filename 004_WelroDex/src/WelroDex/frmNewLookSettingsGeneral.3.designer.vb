Namespace WelroDex
Partial Class frmNewLookSettingsGeneral
    Inherits System.Windows.Forms.Form

End Class
End Namespace
