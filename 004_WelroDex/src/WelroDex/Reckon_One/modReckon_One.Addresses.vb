Namespace WelroDex.Reckon_One
    Partial Public Module modReckon_One

        ''' <summary>
        ''' The address the book and pay-item lookups are sent to. Its text stands in the
        ''' hidden-string layer, which is not rebuilt, so it reads empty.
        ''' </summary>
        Private ReadOnly Property ApiUrl As String
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The request of each lookup (handed to SendApiRequest as its request text). The texts
        ''' stand in the hidden-string layer, which is not rebuilt, so they read empty.
        ''' </summary>
        Private NotInheritable Class Apimethods
            Friend Shared ReadOnly GetOrgs As String = String.Empty
            Friend Shared ReadOnly GetPayCats As String = String.Empty
        End Class

    End Module
End Namespace
