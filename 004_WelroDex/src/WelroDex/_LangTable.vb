Namespace WelroDex
''' <summary>
''' The language table's pieces of the roster warnings (the zVar_* texts and the period names).
''' The table's texts are not in this repository; as with the hidden-string layer, each piece
''' returns no text.
''' </summary>
Public Module _LangTable

    Public ReadOnly Property Fortnight As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Recommendation_Span As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Zvar_The_staff_member_has_been As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property extended_Week_Span As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_Combo_Add As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_Has_been_exceeded As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_Hours As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_Over_the_recommended As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_The_Maximum_Split_length_that As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_The_Required_number_of As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_The_staff_member_has_been_RP As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_Week As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_has_been_exceeded_by As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property zVar_of_hours_rostered_this As String
        Get
            Return String.Empty
        End Get
    End Property

End Module
End Namespace
