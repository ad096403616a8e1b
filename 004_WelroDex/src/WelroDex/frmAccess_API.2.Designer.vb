Namespace WelroDex
Partial Class frmAccess_API
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkMFA As CheckBox
    Friend WithEvents btnMFA As Button
End Class
End Namespace
