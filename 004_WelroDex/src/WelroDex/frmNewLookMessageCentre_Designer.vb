Namespace WelroDex
Partial Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

End Class
End Namespace
