Namespace OnBoardingSupport
Partial Friend Module SportalHelpers

    ''' <summary>
    ''' A value for a quoted literal of the statement: each single quote doubled, as the statement's
    ''' other values are.
    ''' </summary>
    Private Function EscapeSqlValue(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

End Module
End Namespace
