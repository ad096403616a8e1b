Namespace WelroDex
Partial Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents tmrProgress As System.Windows.Forms.Timer

End Class
End Namespace
