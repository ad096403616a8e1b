Namespace WelroDex.MessageBox
    Partial Public Module modMessageBox
        Partial Private Class ControlAccessors

            Partial Public Class ConfirmDialog
                Inherits System.Windows.Forms.Form
            End Class
        End Class


    End Module
End Namespace
