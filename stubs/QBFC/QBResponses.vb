' Stand-in for the QuickBooks SDK's (QBFC) response interfaces: the response set, its responses and
' the employee, wage-item and time-tracking records the program reads. Only the members the program
' calls.
Namespace Interop.QBFC10

    Public Interface IMsgSetResponse
        ReadOnly Property ResponseList As IResponseList
    End Interface

    Public Interface IResponseList
        ReadOnly Property Count As Integer
        Function GetAt(ByVal index As Integer) As IResponse
    End Interface

    Public Interface IResponse
        ReadOnly Property StatusCode As Integer
        ReadOnly Property StatusMessage As String
        ReadOnly Property StatusSeverity As String
        ReadOnly Property Type As IQBENResponseTypeType
        ''' <summary>The returned records: a *RetList of the response's type, or Nothing.</summary>
        ReadOnly Property Detail As Object
    End Interface

    Public Interface ITimeTrackingRet
        ReadOnly Property EntityRef As IQBBaseRef
        ReadOnly Property PayrollItemWageRef As IQBBaseRef
        ReadOnly Property Duration As IQBTimeIntervalType
    End Interface

    Public Interface ITimeTrackingRetList
        ReadOnly Property Count As Integer
        Function GetAt(ByVal index As Integer) As ITimeTrackingRet
    End Interface

    Public Interface IHoursInfo
        ReadOnly Property HoursAvailable As IQBTimeIntervalType
    End Interface

    Public Interface IEmployeePayrollInfo
        ReadOnly Property PayPeriod As IQBENType
        ReadOnly Property OREarnings As OREarnings
        ReadOnly Property SickHours As IHoursInfo
        ReadOnly Property VacationHours As IHoursInfo
    End Interface

    Public Interface IEmployeeRet
        ReadOnly Property ListID As IQBIDType
        ReadOnly Property EditSequence As IQBStringType
        ReadOnly Property Name As IQBStringType
        ReadOnly Property FirstName As IQBStringType
        ReadOnly Property LastName As IQBStringType
        ReadOnly Property Email As IQBStringType
        ReadOnly Property Gender As IQBStringType
        ReadOnly Property BirthDate As IQBDateType
        ReadOnly Property HiredDate As IQBDateType
        ReadOnly Property IsActive As IQBBoolType
        ReadOnly Property EmployeePayrollInfo As IEmployeePayrollInfo
    End Interface

    Public Interface IEmployeeRetList
        ReadOnly Property Count As Integer
        Function GetAt(ByVal index As Integer) As IEmployeeRet
    End Interface

    Public Interface IPayrollItemWageRet
        ReadOnly Property Name As IQBStringType
        ReadOnly Property IsActive As IQBBoolType
        ''' <summary>The program's ENWageType, as its number.</summary>
        ReadOnly Property WageType As IQBENType
    End Interface

    Public Interface IPayrollItemWageRetList
        ReadOnly Property Count As Integer
        Function GetAt(ByVal index As Integer) As IPayrollItemWageRet
    End Interface
End Namespace
