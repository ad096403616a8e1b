Namespace WelroDex
Partial Class frmNewLookSettingsRoster
    Inherits System.Windows.Forms.Form

End Class
End Namespace
