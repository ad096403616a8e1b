Namespace WelroDex
Partial Class frmEndOfDay_API
    Inherits System.Windows.Forms.Form


End Class
End Namespace
