' Holds one page of records as a list of Item objects, with a next-page link and a count. Each
' Item groups three dates, employment settings, wage, superannuation, tax and time-billing
' objects, and lists of entitlements, deductions and employer expenses. The three date properties
' share one rule: a stored Date reads back as a yyyy-MM-dd string, and anything else as stored.
Namespace WelroDex.MYOB

    Public Class _EmployeePayrollDetailsList
        Public Items As List(Of Item)
        Public NextPageLink
        Public Count

        Public Class Item

            Public UID As Guid
            Public Employee As _Key_Name
            Private _DateOfBirth
            ''' <summary>
            ''' Only values whose runtime type is Date are formatted. A value set as text, such as
            ''' one already formatted, passes through unchanged.
            ''' </summary>
            Property DateOfBirth
                Get
                    If TypeOf _DateOfBirth Is Date Then
                        Return Format(_DateOfBirth, "yyyy-MM-dd")
                    Else
                        Return _DateOfBirth
                    End If
                End Get
                Set(ByVal Value)
                    _DateOfBirth = Value
                End Set
            End Property
            Public Gender
            Private _StartDate
            Property StartDate
                Get
                    If TypeOf _StartDate Is Date Then
                        Return Format(_StartDate, "yyyy-MM-dd")
                    Else
                        Return _StartDate
                    End If
                End Get
                Set(ByVal Value)
                    _StartDate = Value
                End Set
            End Property
            Private _TerminationDate
            ''' <summary>
            ''' If Nothing is stored here, the getter returns Nothing rather than a formatted
            ''' string, so callers can tell that no termination date was set.
            ''' </summary>
            Property TerminationDate
                Get
                    If TypeOf _TerminationDate Is Date Then
                        Return Format(_TerminationDate, "yyyy-MM-dd")
                    Else
                        Return _TerminationDate
                    End If
                End Get
                Set(ByVal Value)
                    _TerminationDate = Value
                End Set
            End Property
            Public EmploymentBasis
            Public EmploymentCategory
            Public EmploymentStatus
            Public EmploymentClassification As _Key_Name
            Public PaySlipDelivery
            Public PaySlipEmail
            Public Wage As _Wages
            Public Superannuation As _Superannuation
            Public Entitlements As List(Of _Entitlement)
            Public Deductions As List(Of _Key_Name_Type)
            Public EmployerExpenses As List(Of _Key_Name_Type)
            Public Tax As _Tax
            Public TimeBilling As _TimeBilling
            Public URI
            Public RowVersion As Long

            Public Sub New()
                ' As with the other item types, each new Item begins with this same fixed UID, and
                ' RowVersion starts at zero.
                UID = New Guid("3faae7fb-dc8b-4c0d-9037-6e8e25d1d846")
                RowVersion = 0
            End Sub

        End Class

    End Class
End Namespace
