Namespace WelroDex
Partial Class frmNewLookSettingsTimesheets
    Inherits System.Windows.Forms.Form

End Class
End Namespace
