Namespace WelroDex
Partial Class frmNewLookSettingsLeave
    Inherits WelroDex.frmSportalLeaveRequestRestrictions

End Class
End Namespace
