' Plain data classes with public fields describe records and the references between them. Two list
' classes each hold a list of nested Item records, a next-page link and a count. Those records
' refer to other records through small key classes, each carrying a UID and a URI and sometimes a
' name, number, code or display ID. No method holds logic: the only code is constructors, which at
' most copy a UID. Most fields are typed Object, so callers must cast or inspect their values at
' run time.
Namespace WelroDex.MYOB

    ''' <summary>
    ''' No constructor is declared, so the compiler's default one lets code create it directly;
    ''' Items stays Nothing until assigned or filled by a deserializer.
    ''' </summary>
    Public Class _WageCategoryList

        Public Items As List(Of Item)
        Public NextPageLink As Object
        Public Count As Object

        ''' <summary>
        ''' Because it is nested, code outside names it _WageCategoryList.Item. It is a different
        ''' type from _EmployeePaymentDetailsList.Item even though both are called Item.
        ''' </summary>
        Public Class Item
            Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
            Public Name As Object
            Public Type As Object
            Public WageType As Object
            Public StpCategory As Object
            ''' <summary>
            ''' Unlike most fields here this one is strongly typed, so its members are reachable
            ''' without a cast.
            ''' </summary>
            Public HourlyDetails As _HourlyDetails
            Public URI As Object
            Public RowVersion As Int64 = 0
        End Class

        Public Class _HourlyDetails
            Public PayRate As Object
            Public RegularRateMultiplier As Object
            Public FixedHourlyRate As Object
            Public AutomaticallyAdjustBaseAmounts As Object
        End Class

    End Class

    Public Class _EmployeePaymentDetailsList

        Public Items As List(Of Item)
        Public NextPageLink As Object
        Public Count As Object

        Public Class Item
            Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
            ''' <summary>
            ''' Built from a UID when made in code, since _Key_Name_DisplayID offers no
            ''' parameterless constructor.
            ''' </summary>
            Public Employee As _Key_Name_DisplayID
            Public PaymentMethod As Object
            Public BankStatementText As Object
            Public BankAccounts As List(Of _BankAccount)
            Public URI As Object
            Public RowVersion As Int64 = 0
        End Class

    End Class

    Public Class _BankAccount
        Public BSBNumber As Object
        Public BankAccountNumber As Object
        Public BankAccountName As Object
        Public Value As Double = 0
        Public Unit As Object
    End Class

    Public Class _Key_Name_DisplayID
        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Name As Object
        Public DisplayID As Object
        Public URI As Object

        ''' <summary>
        ''' This is the only constructor, so every instance made in code must be given a UID.
        ''' </summary>
        Public Sub New(ByVal UID As Guid)
            Me.UID = UID
        End Sub
    End Class

    ''' <summary>
    ''' Like _Key_Name_DisplayID, this class offers only the UID constructor.
    ''' </summary>
    Public Class _Key_Name_Type
        Public Type As Object
        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Name As Object
        Public URI As Object

        Public Sub New(ByVal UID As Guid)
            Me.UID = UID
        End Sub
    End Class

    Public Class _Key_Name_Number

        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Number As Object
        Public Name As Object
        Public URI As Object

        ''' <summary>
        ''' With the error flag set to True, any call written in code fails to compile, while
        ''' reflection can still invoke this constructor.
        ''' </summary>
        <Obsolete("Do not use parameterless constructor - it's only for serialisation", True)> _
        Public Sub New()
            ' Used for deserialisation only - do not use
        End Sub

        Public Sub New(ByVal UID As Guid)
            Me.UID = UID
        End Sub
    End Class

    ''' <summary>
    ''' This class declares only the blocked parameterless constructor, so code cannot create it
    ''' with New at all. Instances can come only from reflection-based creation such as a
    ''' deserializer.
    ''' </summary>
    Public Class _Key_Code

        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Code As Object
        Public URI As Object

        <Obsolete("Do not use parameterless constructor - it's only for serialisation", True)> _
        Public Sub New()
            ' Used for deserialisation only - do not use
        End Sub

    End Class

    Public Class _Key_Name

        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Name As Object
        Public URI As Object

        <Obsolete("Do not use parameterless constructor - it's only for serialisation", True)> _
        Public Sub New()
            ' Used for deserialisation only - do not use
        End Sub

        ''' <summary>
        ''' Both constructors exist here: the blocked one for deserializers, and this one for code
        ''' that has a UID.
        ''' </summary>
        Public Sub New(ByVal UID As Guid)
            Me.UID = UID
        End Sub

    End Class

    ''' <summary>
    ''' As with _Key_Code, the parameterless constructor is blocked for code; a key is made from its UID.
    ''' </summary>
    Public Class _Key_Number

        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Number As Object
        Public URI As Object

        <Obsolete("Do not use parameterless constructor - it's only for serialisation", True)> _
        Public Sub New()
            ' Used for deserialisation only - do not use
        End Sub

        Public Sub New(ByVal UID As Guid)
            Me.UID = UID
        End Sub
    End Class

    Public Class _Key_Number_Name

        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public Number As Object
        Public Name As Object
        Public URI As Object

        <Obsolete("Do not use parameterless constructor - it's only for serialisation", True)> _
        Public Sub New()
            ' Used for deserialisation only - do not use
        End Sub

        Public Sub New(ByVal UID As Guid)
            Me.UID = UID
        End Sub
    End Class

    ''' <summary>
    ''' This class has the same shape as _Key_Code without Code. Only the blocked parameterless
    ''' constructor exists, so writing New _Key() in code is a compile error.
    ''' </summary>
    Public Class _Key

        Public UID As Guid = New Guid("00000000-0000-0000-0000-000000000000")
        Public URI As Object

        <Obsolete("Do not use parameterless constructor - it's only for serialisation", True)> _
        Public Sub New()
            ' Used for deserialisation only - do not use
        End Sub
    End Class

End Namespace
