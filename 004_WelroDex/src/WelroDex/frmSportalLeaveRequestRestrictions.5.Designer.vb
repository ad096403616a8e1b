Namespace WelroDex
Partial Class frmSportalLeaveRequestRestrictions
    Inherits System.Windows.Forms.Form

End Class
End Namespace
