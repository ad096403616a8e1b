' Holds a set of plain data classes nested in a partial Windows Forms class, plus two small shared
' helpers. The classes model a staff record pair, contact details, payroll details and employment
' details. Several of them reference small type, id and title classes, which leaves a deeper
' object graph to build or read. COLUMNS supplies the header text strings. The shown code has no
' methods that move data between these types.
Namespace WelroDex
Partial Public Class frmBulkImport_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' DirectCast needs item to really be a ListViewItem, otherwise it throws InvalidCastException.
    ''' If item is Nothing, the cast gives Nothing and setting Checked throws
    ''' NullReferenceException.
    ''' </summary>
    Friend Shared Sub SetListItemChecked(item As Object, value As Boolean)
        DirectCast(item, ListViewItem).Checked = value
    End Sub

    Friend Shared Function GetGreenColor() As Color
        Return Color.Green
    End Function

    'Added for Flare EPI
    <Serializable()>
    Public Class FullStaffDetails
        ''' <summary>
        ''' Both fields stay Nothing when the parameterless constructor is used, so callers must
        ''' check them before use.
        ''' </summary>
        Public Staff As clStaff.Entry
        Public StaffExt As clStaffExt.Entry

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Stores the two given entries as they are, with no null checks, so either field can still
        ''' be Nothing.
        ''' </summary>
        Public Sub New(Staff As clStaff.Entry, StaffExt As clStaffExt.Entry)
            Me.Staff = Staff
            Me.StaffExt = StaffExt
        End Sub
    End Class

    <Serializable()>
    Public Class FlareEmployeeContactDetails
        Public title As String
        Public firstName As String
        Public middleName As String
        Public lastName As String
        Public preferredName As String
        Public dateOfBirth As Date
        Public gender As String
        Public email As String
        Public mobilePhone As String
        Public addressLine1 As String
        Public addressLine2 As String
        Public city As String
        Public state As String
        Public postalCode As String

        ''' <summary>
        ''' Every String field starts as an empty string rather than Nothing, so callers can read
        ''' them without null checks. dateOfBirth is not set here and keeps the Date default of 1
        ''' January of year 1.
        ''' </summary>
        Public Sub New()
            title = ""
            firstName = ""
            middleName = ""
            lastName = ""
            preferredName = ""
            gender = ""
            email = ""
            mobilePhone = ""
            addressLine1 = ""
            addressLine2 = ""
            city = ""
            state = ""
            postalCode = ""
        End Sub
    End Class

    ''' <summary>
    ''' PayGroup, PayAward and PayState share one shape but are separate types. With no constructor,
    ''' type and title start as Nothing and id starts at 0.
    ''' </summary>
    <Serializable()>
    Public Class PayGroup
        Public type As String
        Public id As Integer
        Public title As String
    End Class
    <Serializable()>
    Public Class PayAward
        Public type As String
        Public id As Integer
        Public title As String
    End Class
    <Serializable()>
    Public Class PayState
        Public type As String
        Public id As Integer
        Public title As String
    End Class

    <Serializable()>
    Public Class PayrollDetails
        ''' <summary>
        ''' The nested payGroup, payAward and payState references stay Nothing until assigned. The
        ''' Double fields start at 0 and isWageByHour starts False.
        ''' </summary>
        Public type As String
        Public employeeId As String
        Public employmentBasis As String
        Public payGroup As PayGroup
        Public payAward As PayAward
        Public payAwardLevel As String
        Public payState As PayState
        Public salary As Double
        Public salaryIncludingSuper As Double
        Public averageHourlyRate As Double
        Public paymentPeriod As String
        Public isWageByHour As Boolean
    End Class

    ''' <summary>
    ''' Unlike the pay classes above, this class and the other employment classes below carry no
    ''' Serializable attribute.
    ''' </summary>
    Public Class LegalEntity
        Public type As String
        Public id As Integer
        Public title As String
    End Class

    Public Class Division
        Public type As String
        Public id As Integer
        Public title As String
    End Class

    Public Class Department
        Public type As String
        Public id As Integer
        Public title As String
    End Class

    Public Class Job
        Public type As String
        Public id As Integer
        Public title As String
    End Class

    Public Class EmpLocation
        Public type As String
        Public id As Integer
        Public title As String
    End Class

    Public Class Position
        Public type As String
        Public id As Integer
        Public title As String
        ''' <summary>
        ''' Here employeeId is an Integer, while EmploymentDetails.employeeId and
        ''' PayrollDetails.employeeId are Strings, so moving values between them needs a conversion.
        ''' </summary>
        Public employeeId As Integer
        Public divisionId As Integer
        Public departmentId As Integer
        Public jobId As Integer
    End Class

    Public Class HolidayCalendar
        Public type As String
        Public id As Integer
        Public title As String
    End Class

    Public Class EmploymentDetails
        Public type As String
        Public employeeId As String
        Public legalEntity As LegalEntity
        ''' <summary>
        ''' Any Date field left unset keeps the Date default of 1 January of year 1, so that value
        ''' also marks a date that was never filled.
        ''' </summary>
        Public createdAt As Date
        Public updatedAt As Date
        Public employeeNumber As String
        Public status As String
        Public dateStarted As Date
        Public probationMonthsCount As Integer
        Public brand As String
        Public division As Division
        Public department As Department
        Public job As Job
        Public location As EmpLocation
        Public position As Position
        Public seniorityLevel As String
        Public team As String
        Public workGroup As String
        Public holidayCalendar As HolidayCalendar
    End Class

    ''' <summary>
    ''' Being Protected, this class can be reached only from the form and classes derived from it.
    ''' Each constant is exact header text, including spaces, so SITE_CODE is "SiteCode" with no
    ''' space while PAYROLL_CODE is "Payroll Code".
    ''' </summary>
    Protected Class COLUMNS
        Public Const SITE_NAME As String = "Site"
        Public Const SITE_CODE As String = "SiteCode"
        Public Const PAYROLL_CODE As String = "Payroll Code"
        Public Const FIRST_NAME As String = "First Name"
        Public Const SURNAME As String = "Surname"
        Public Const BASE_RATE As String = "Base Hourly Rate"
        Public Const EMAIL As String = "Email"
        Public Const MOBILE As String = "Mobile"
        Public Const DOB As String = "Date of Birth"
        Public Const START_DATE As String = "Start Date"
        Public Const PAYGROUP As String = "Pay Group"
        Public Const TERM_DATE As String = "Termination Date"
        Public Const GENDER As String = "Gender"
        Public Const PAY_LEVEL As String = "Pay Level"
        Public Const COMMENT As String = "Comment"
    End Class

End Class
End Namespace
