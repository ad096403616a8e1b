Namespace WelroDex
Partial Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

    Friend WithEvents NewLabel13 As NewLabel
    Friend WithEvents btnReset As NewButton
End Class
End Namespace
