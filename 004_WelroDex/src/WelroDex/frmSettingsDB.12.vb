Namespace WelroDex
Partial Public Class frmSettingsDB
    Inherits System.Windows.Forms.Form

End Class
End Namespace
