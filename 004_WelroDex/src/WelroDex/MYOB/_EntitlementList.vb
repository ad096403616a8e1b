' Holds one page of records as a list of Item objects, with a next-page link and a count. Each
' Item pairs a name and type with print and carry-over flags, a calculation-basis object, and
' lists of linked and exempt payroll categories.
Namespace WelroDex.MYOB

    Public Class _EntitlementList
        Public Items As List(Of Item)
        Public NextPageLink
        Public Count

        Public Class Item

            Public UID As Guid
            Public Name
            Public Type
            Public PrintOnPayAdvice As Boolean
            Public CarryEntitlementOverToNextYear As Boolean
            Public CalculationBasis As _EntitlementCalculationBasis
            Public LinkedPayrollCategoryWages As List(Of _Key_Name_Type)
            Public Exemptions As List(Of _Key_Name_Type)
            Private _LastModified
            ''' <summary>
            ''' A stored Date reads back as a yyyy-MM-dd string; other values return unchanged.
            ''' </summary>
            Property LastModified
                Get
                    If TypeOf _LastModified Is Date Then
                        Return Format(_LastModified, "yyyy-MM-dd")
                    Else
                        Return _LastModified
                    End If
                End Get
                Set(ByVal Value)
                    _LastModified = Value
                End Set
            End Property
            Public URI
            Public RowVersion As Long

            Public Sub New()
                ' Every new Item starts with this same fixed UID until another is assigned.
                UID = New Guid("3faae7fb-dc8b-4c0d-9037-6e8e25d1d846")
                PrintOnPayAdvice = False
                CarryEntitlementOverToNextYear = True
                RowVersion = 0
            End Sub

        End Class

    End Class
End Namespace
