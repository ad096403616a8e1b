Namespace WelroDex
Partial Friend Class uctWelcome
    Inherits System.Windows.Forms.UserControl

End Class
End Namespace
