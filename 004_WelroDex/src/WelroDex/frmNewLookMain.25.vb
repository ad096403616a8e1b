Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    Private Class OptionItem
        ''' <summary>
        ''' List controls call ToString, so DisplayName is what users see.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

        Public Code As String
        Public DisplayName As String
        Public Key As String


    End Class

End Class
End Namespace
