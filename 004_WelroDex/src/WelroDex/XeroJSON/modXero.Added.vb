Namespace WelroDex.XeroJSON
Partial Public Module modXero

    ''' <summary>Step reached in the browser sign-in flow; wbXero_DocumentCompleted counts the pages.</summary>
    Dim WB_RunCount As Integer

    ''' <summary>
    ''' What BuildTimestampedName builds: the signature text of a GET or POST request, or the
    ''' text of an error found while posting.
    ''' </summary>
    Private Enum ErrorKind
        GET_
        POST_
        ApiError
        StartDateAfterPeriod
    End Enum

    ''' <summary>Orders tracking options, pay categories and accruals by name.</summary>
    Private NotInheritable Class PayCatComparers
        Public Shared ReadOnly Instance As New PayCatComparers

        Public Function CompareFirstByName(ByVal x As clsPayCat, ByVal y As clsPayCat) As Integer
            Return String.Compare(x.Name, y.Name)
        End Function

        Public Function CompareSecondByName(ByVal x As clsPayCat, ByVal y As clsPayCat) As Integer
            Return String.Compare(x.Name, y.Name)
        End Function

        Public Function CompareNamesDirect(ByVal x As clsPayCat, ByVal y As clsPayCat) As Integer
            Return String.Compare(x.Name, y.Name)
        End Function

        Public Function CompareThirdByName(ByVal x As clsPayCat, ByVal y As clsPayCat) As Integer
            Return String.Compare(x.Name, y.Name)
        End Function

        Public Function CompareFourthByName(ByVal x As clsPayCat, ByVal y As clsPayCat) As Integer
            Return String.Compare(x.Name, y.Name)
        End Function
    End Class

End Module
End Namespace

Namespace WelroDex.XeroJSON
    Partial Public Module modXero
        ''' <summary>Asks for a new Xero token before a retry; False when none was given.</summary>
        Private Function IsFormActive(ByVal form As Form) As Boolean
            Return PromptForXeroToken(form)
        End Function
    End Module
End Namespace
