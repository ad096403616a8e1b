Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

End Class
End Namespace
