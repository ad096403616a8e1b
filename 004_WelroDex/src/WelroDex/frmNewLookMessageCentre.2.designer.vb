Namespace WelroDex
Partial Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents cboDepartments As WelroDex.NewCombo
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents btnAddAttachment As WelroDex.NewButton
    Protected WithEvents PnlAttachments As System.Windows.Forms.Panel
    Friend WithEvents NewLabel4 As WelroDex.NewLabel
    Friend WithEvents NewLabel7 As WelroDex.NewLabel
    Friend WithEvents NewLabel6 As WelroDex.NewLabel
    Friend WithEvents NewLabel5 As WelroDex.NewLabel
    Friend WithEvents NewLabel11 As WelroDex.NewLabel
    Friend WithEvents NewLabel10 As WelroDex.NewLabel
    Friend WithEvents NewLabel8 As WelroDex.NewLabel
    Friend WithEvents NewLabel14 As WelroDex.NewLabel
    Friend WithEvents NewLabel13 As WelroDex.NewLabel
End Class
End Namespace
