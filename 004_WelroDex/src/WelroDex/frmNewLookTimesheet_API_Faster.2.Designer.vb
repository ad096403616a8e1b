Namespace WelroDex
Partial Class frmNewLookTimesheet_API_Faster
    Inherits System.Windows.Forms.Form

    Public WithEvents lblPublished As System.Windows.Forms.Label
End Class
End Namespace
