Namespace WelroDex
Partial Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    Private WithEvents SportalTimerCheck As Timer

End Class
End Namespace
