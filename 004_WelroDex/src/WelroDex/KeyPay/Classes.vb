' Plain data holders for employees, timesheets, breaks, shift conditions, attachments, leave
' accruals and leave requests, with no logic beyond field setup. A timesheet batch holds a list of
' nested timesheet entries, each of which may carry breaks, shift conditions and an attachment,
' and the response wrapper reuses that same nested entry type. Dates, IDs and most amounts are
' kept as strings, so nothing here parses or checks them.
Namespace WelroDex.KeyPay
Public Class clsKeyPayEmployees
    Public ID As String
    Public Status As String
    Public FirstName As String
    Public Surname As String
    Public DOB As String
    Public externalID As String
    Public EmailAddress As String
    Public StartDate As String
    Public BaseHourly As String
    Public Gender As String
End Class

''' <summary>
''' The constructor creates an empty timesheets list, so entries can be added at once without a null
''' check.
''' </summary>
Public Class clsKeyPayTimesheets
    Public approved As String
    Public employeeIdType As String
    Public fromDate As String
    Public locationIdType As String
    Public replaceExisting As String
    Public timesheets As List(Of clTimesheets)
    Public toDate As String
    Public workTypeIdType As String

    Public Sub New()
        Me.timesheets = New List(Of clTimesheets)()
    End Sub

    ''' <summary>
    ''' Only the breaks list is created in the constructor; shiftConditionIds and shiftConditions
    ''' stay Nothing until a caller assigns them.
    ''' </summary>
    Public Class clTimesheets
        Public attachment As Attachment
        Public breaks As List(Of Breaks)
        Public classification As String
        Public classificationId As String
        Public comments As String
        Public employeeId As String
        Public endTime As String
        Public externalId As String
        Public fullyQualifiedLocationName As String
        Public hiddenComments As String
        Public id As String
        Public leaveCategoryId As String
        Public locationId As String
        Public payCategoryId As String
        ''' <summary>
        ''' rate and units are Double here, while EmployeeTimesheet holds the same fields as String,
        ''' so moving values between the two types needs conversion.
        ''' </summary>
        Public rate As Double
        Public shiftConditionIds As List(Of String)
        Public shiftConditions As List(Of ShiftConditions)
        Public source As String
        Public startTime As String
        Public status As String
        Public submittedByUser As String
        Public units As Double
        Public workTypeId As String
        Public workType As String

        Public Sub New()
            Me.breaks = New List(Of Breaks)()
        End Sub
    End Class
End Class

''' <summary>
''' Repeats the nested timesheet entry's fields and adds attachmentId, but has no constructor, so
''' every list field, breaks included, starts as Nothing.
''' </summary>
Public Class EmployeeTimesheet
    Public classificationId As String
    Public classification As String
    Public id As String
    Public employeeId As String
    Public startTime As String
    Public endTime As String
    Public units As String
    Public workTypeId As String
    Public locationId As String
    Public comments As String
    Public breaks As List(Of Breaks)
    Public status As String
    Public rate As String
    Public leaveCategoryId As String
    Public payCategoryId As String
    Public externalId As String
    Public source As String
    Public attachmentId As String
    Public shiftConditionIds As List(Of String)
    Public workType As String
    Public fullyQualifiedLocationName As String
    Public shiftConditions As List(Of ShiftConditions)
    Public hiddenComments As String
    Public attachment As Attachment
    Public submittedByUser As String
End Class

Public Class Attachment
    Public data As String
    Public dateCreated As String
    Public dateScanned As String
    Public friendlyName As String
    Public id As String
    Public isDeleted As String
    Public isInfected As String
    Public url As String
    Public attachmentId As String
End Class

Public Class ShiftConditions
    Public id As String
    Public name As String
End Class

Public Class Breaks
    Public StartTime As String
    Public EndTime As String
    ''' <summary>
    ''' Nullable, so a break can hold no paid or unpaid value at all, which is not the same as
    ''' False.
    ''' </summary>
    Public isPaidBreak As Boolean?
End Class


Public Class clsAccruals
    Public EmployeeID As String
    Public ID As String
    Public Name As String
    Public Units As Single

    ''' <summary>
    ''' The empty constructor lets instances be created first and have their fields set afterwards.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(EmployeeID As String, ID As String, Name As String, Units As Single)
        Me.EmployeeID = EmployeeID
        Me.ID = ID
        Me.Name = Name
        Me.Units = Units
    End Sub
End Class

Public Class clsLeaveRequest
    Public EmployeeID As String
    Public FromDate As String
    Public ToDate As String
    Public Hours As Single
    Public LeaveCategoryID As String
    Public Notes As String
    Public AutomaticallyApprove As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Parameter order differs from field order: Notes comes second and ToDate sixth, so a
    ''' positional call like New(id, "note", from, 7.6, cat, to, "true") must follow this order.
    ''' </summary>
    Public Sub New(EmployeeID As String, Notes As String, FromDate As String, Hours As Single, LeaveCategoryID As String, ToDate As String, AutomaticallyApprove As String)
        Me.EmployeeID = EmployeeID
        Me.Notes = Notes
        Me.FromDate = FromDate
        Me.Hours = Hours
        Me.LeaveCategoryID = LeaveCategoryID
        Me.ToDate = ToDate
        Me.AutomaticallyApprove = AutomaticallyApprove
    End Sub
End Class

''' <summary>
''' The constructor starts with an empty list, so an instance is never Nothing-valued before entries
''' are added.
''' </summary>
Public Class clsKeyPayResponse
    Public response As List(Of clsKeyPayTimesheets.clTimesheets)

    Public Sub New()
        response = New List(Of clsKeyPayTimesheets.clTimesheets)()
    End Sub
End Class

End Namespace
