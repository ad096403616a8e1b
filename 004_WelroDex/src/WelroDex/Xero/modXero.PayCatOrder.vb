Namespace WelroDex.Xero
    Partial Public Module modXero

        Partial Public Class clsPayCat
            ''' <summary>Orders pay categories by name, as the payroll lists are shown.</summary>
            Public Shared Function ComparePayCats(ByVal x As clsPayCat, ByVal y As clsPayCat) As Integer
                Return String.Compare(x.Name, y.Name)
            End Function
        End Class

    End Module
End Namespace
