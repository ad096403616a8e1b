Namespace WelroDex
Partial Class uctPays
    Inherits System.Windows.Forms.UserControl

End Class
End Namespace
