Namespace WelroDex
Partial Class frmNewLookMain
    Inherits System.Windows.Forms.Form

End Class
End Namespace
