Namespace WelroDex
Partial Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form

End Class
End Namespace
