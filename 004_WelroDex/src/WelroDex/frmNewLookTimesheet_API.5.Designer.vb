Namespace WelroDex
Partial Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form

End Class
End Namespace
