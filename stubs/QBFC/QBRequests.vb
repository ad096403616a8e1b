' Stand-in for the QuickBooks SDK's (QBFC) request set and the requests the program appends to it:
' each Append adds a request to the set and hands it back to be filled. Only the members the
' program calls.
Namespace Interop.QBFC10

    Public Class RequestAttributes
        ''' <summary>What QuickBooks does when a request fails (the program's ENRqOnError).</summary>
        Public Property OnError As Integer
    End Class

    ''' <summary>One request of a set, named by its qbXML element (e.g. EmployeeQueryRq).</summary>
    Public Class QBRequest
        Public ReadOnly Property RequestName As String
        Friend Sub New(ByVal name As String)
            RequestName = name
        End Sub
    End Class

    Public Class IMsgSetRequest
        Public ReadOnly Property Country As String
        Public ReadOnly Property MajorVersion As Short
        Public ReadOnly Property MinorVersion As Short
        Public ReadOnly Property Attributes As New RequestAttributes
        ''' <summary>The requests in the order they were appended.</summary>
        Public ReadOnly Property Requests As New List(Of QBRequest)

        Friend Sub New(ByVal country As String, ByVal majorVersion As Short, ByVal minorVersion As Short)
            Me.Country = country
            Me.MajorVersion = majorVersion
            Me.MinorVersion = minorVersion
        End Sub

        Private Function Append(Of T As QBRequest)(ByVal request As T) As T
            Requests.Add(request)
            Return request
        End Function

        ''' <summary>
        ''' In the SDK this returns an IEmployeeQuery whose filters can be set. In this stub it
        ''' returns a bare QBRequest that records only its element name, and so do the customer,
        ''' class and wage-item query appends below, so none of these queries can carry a filter.
        ''' </summary>
        Public Function AppendEmployeeQueryRq() As QBRequest
            Return Append(New QBRequest("EmployeeQueryRq"))
        End Function

        Public Function AppendCustomerQueryRq() As QBRequest
            Return Append(New QBRequest("CustomerQueryRq"))
        End Function

        Public Function AppendClassQueryRq() As QBRequest
            Return Append(New QBRequest("ClassQueryRq"))
        End Function

        Public Function AppendPayrollItemWageQueryRq() As QBRequest
            Return Append(New QBRequest("PayrollItemWageQueryRq"))
        End Function

        Public Function AppendTimeTrackingQueryRq() As ITimeTrackingQuery
            Return Append(New ITimeTrackingQuery)
        End Function

        Public Function AppendTimeTrackingAddRq() As ITimeTrackingAdd
            Return Append(New ITimeTrackingAdd)
        End Function

        Public Function AppendEmployeeModRq() As IEmployeeMod
            Return Append(New IEmployeeMod)
        End Function
    End Class

    ' Time-tracking query: the transaction-date filter, reached as
    ' ORTimeTrackingTxnQuery.TimeTrackingTxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.
    Public Class TxnDateFilter
        Public ReadOnly Property FromTxnDate As New IQBDateType
        Public ReadOnly Property ToTxnDate As New IQBDateType
    End Class

    Public Class ORTxnDateRangeFilter
        Public ReadOnly Property TxnDateFilter As New TxnDateFilter
    End Class

    Public Class TxnDateRangeFilter
        Public ReadOnly Property ORTxnDateRangeFilter As New ORTxnDateRangeFilter
    End Class

    Public Class ORDateRangeFilter
        Public ReadOnly Property TxnDateRangeFilter As New TxnDateRangeFilter
    End Class

    Public Class TimeTrackingTxnFilter
        Public ReadOnly Property ORDateRangeFilter As New ORDateRangeFilter
    End Class

    Public Class ORTimeTrackingTxnQuery
        Public ReadOnly Property TimeTrackingTxnFilter As New TimeTrackingTxnFilter
    End Class

    Public Class ITimeTrackingQuery
        Inherits QBRequest
        Public ReadOnly Property ORTimeTrackingTxnQuery As New ORTimeTrackingTxnQuery
        Friend Sub New()
            MyBase.New("TimeTrackingQueryRq")
        End Sub
    End Class

    Public Class ITimeTrackingAdd
        Inherits QBRequest
        Public ReadOnly Property TxnDate As New IQBDateType
        Public ReadOnly Property EntityRef As New IQBBaseRef
        Public ReadOnly Property CustomerRef As New IQBBaseRef
        Public ReadOnly Property ClassRef As New IQBBaseRef
        Public ReadOnly Property PayrollItemWageRef As New IQBBaseRef
        Public ReadOnly Property Notes As New IQBStringType
        Public ReadOnly Property Duration As New IQBTimeIntervalType
        Public ReadOnly Property IsBillable As New IQBBoolType
        Friend Sub New()
            MyBase.New("TimeTrackingAddRq")
        End Sub
    End Class

    ''' <summary>A wage line: the wage item and its rate (ortype 0: a flat rate).</summary>
    Public Class ORRate
        Public ReadOnly Property Rate As New IQBPriceType
        Public Property ortype As Integer
    End Class

    Public Class IEarnings
        Public ReadOnly Property PayrollItemWageRef As New IQBBaseRef
        Public ReadOnly Property ORRate As New ORRate
    End Class

    Public Class IEarningsList
        Private ReadOnly _items As New List(Of IEarnings)
        Public Function Append() As IEarnings
            Dim e As New IEarnings
            _items.Add(e)
            Return e
        End Function
        Public Function GetAt(ByVal index As Integer) As IEarnings
            Return _items(index)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property
    End Class

    Public Class OREarnings
        Public ReadOnly Property EarningsList As New IEarningsList
    End Class

    Public Class EmployeePayrollInfoMod
        Public ReadOnly Property IsUsingTimeDataToCreatePaychecks As New IQBBoolType
        Public ReadOnly Property OREarnings As New OREarnings
    End Class

    Public Class IEmployeeMod
        Inherits QBRequest
        Public ReadOnly Property ListID As New IQBIDType
        Public ReadOnly Property EditSequence As New IQBStringType
        Public ReadOnly Property EmployeePayrollInfoMod As New EmployeePayrollInfoMod
        Friend Sub New()
            MyBase.New("EmployeeModRq")
        End Sub
    End Class
End Namespace
