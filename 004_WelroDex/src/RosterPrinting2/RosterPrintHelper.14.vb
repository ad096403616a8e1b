' Compares two values as strings, for callers that pass untyped objects.
Namespace RosterPrinting2
Partial Friend Module RosterPrintHelper

    Partial Friend NotInheritable Class AccrualSortCache

        Friend Shared Function Compare(a As Object, b As Object) As Integer
            ' Uses culture-sensitive ordering; non-string arguments throw InvalidCastException,
            ' and a null first argument throws NullReferenceException.
            Return DirectCast(a, String).CompareTo(DirectCast(b, String))
        End Function

    End Class

End Module
End Namespace
