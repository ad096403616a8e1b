' Holds one page of records as a list of Item objects, with a next-page link and a count. Each
' Item carries identity, name, address, custom-field, balance and versioning data. Fields declared
' without a type are Object, so they accept any value assigned.
Namespace WelroDex.MYOB

    Public Class _EmployeeList
        ''' <summary>
        ''' Items stays Nothing until a caller assigns a list, so it must be created before adding.
        ''' </summary>
        Public Items As List(Of Item)
        Public NextPageLink
        Public Count

        Public Class Item

            Public UID As Guid
            Public CompanyName
            Public LastName
            Public FirstName
            Public IsIndividual As Boolean
            Public DisplayID
            Public IsActive As Boolean
            Public Addresses As List(Of _Address)
            Public Notes
            Public Identifiers As List(Of _Custom)
            Public CustomList1 As _Custom
            Public CustomList2 As _Custom
            Public CustomList3 As _Custom
            Public CustomField1 As _Custom
            Public CustomField2 As _Custom
            Public CustomField3 As _Custom
            Public CurrentBalance As Single
            Public EmployeePayrollDetails As _Key
            Private _LastModified
            ''' <summary>
            ''' A stored Date reads back as a yyyy-MM-dd string, with any time part dropped. Any
            ''' other stored value, including Nothing or text, comes back unchanged.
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
            Public PhotoURI
            Public URI
            Public RowVersion As Long

            Public Sub New()
                ' Every new Item starts with this same fixed UID until a caller assigns another.
                UID = New Guid("3faae7fb-dc8b-4c0d-9037-6e8e25d1d846")
                IsIndividual = False
                IsActive = True
                CurrentBalance = 0
                RowVersion = 0
            End Sub

        End Class

    End Class
End Namespace
