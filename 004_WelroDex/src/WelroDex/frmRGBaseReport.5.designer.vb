Namespace WelroDex
Partial Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

End Class
End Namespace
