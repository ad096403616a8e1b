Namespace WelroDex
Partial Class frmNewLookEmailSend
    Inherits frmEmailRoster

    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents cboDepartments As WelroDex.NewCombo
    Protected WithEvents nlPnlAttachments As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As NewLabel
    Friend WithEvents NewLabel4 As NewLabel
    Friend WithEvents NewLabel1 As NewLabel
End Class
End Namespace
