Namespace WelroDex
''' <summary>
''' A Label in the new form design: its font is kept in the Montserrat family, as NewLinkLabel's is.
''' </summary>
Public Class NewLabel
    Inherits System.Windows.Forms.Label

    Private resizingFont As Boolean = False

    Public Sub New()
        MyBase.New()
        KeepMontserratFont()
    End Sub

    Private Sub NewLabel_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        KeepMontserratFont()
    End Sub

    Private Sub KeepMontserratFont()
        ' Assigning Me.Font raises FontChanged again; the flag ends that inner call.
        If resizingFont Then Return
        resizingFont = True
        Try
            Dim fontCopy As Font = Me.Font
            AppSettings.ControlHelpers.EnsureMontserratFont(fontCopy)
            Me.Font = fontCopy
        Finally
            resizingFont = False
        End Try
    End Sub

End Class
End Namespace
