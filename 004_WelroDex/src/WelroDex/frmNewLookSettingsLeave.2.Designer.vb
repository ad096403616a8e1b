Namespace WelroDex
Partial Class frmNewLookSettingsLeave
    Inherits frmSportalLeaveRequestRestrictions

End Class
End Namespace
