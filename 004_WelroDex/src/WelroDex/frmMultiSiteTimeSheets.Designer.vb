Namespace WelroDex
Partial Class frmMultiSiteTimeSheets
    Inherits System.Windows.Forms.Form

    Friend WithEvents butRefresh As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
End Namespace
