Namespace WelroDex
Partial Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    Friend WithEvents tmrFilter As System.Windows.Forms.Timer
End Class
End Namespace
