' Declares plain data-holding types inside the module for payroll data: response wrappers for NZ
' timesheets and pay-run calendars, a pay-run request shape, pay categories, and flattened
' employee and accrual records. They are public fields with little behaviour; the only logic is in
' the constructors.
Imports System.Net
Imports System.Web.Script.Serialization
Imports WelroDex.XeroOAuth2
Imports System.Security.AccessControl
Imports C1.Win.C1FlexGrid

Namespace WelroDex.XeroJSON
    Partial Public Module modXero

        ''' <summary>
        ''' The values are set explicitly, so AU stays 0 and NZ stays 1 even if members are
        ''' reordered.
        ''' </summary>
        Public Enum enumXeroVersion
            AU = 0
            NZ = 1
        End Enum

        ''' <summary>
        ''' Holds both a list of pay-run calendars and a single calendar, so one shape can carry
        ''' either a single-item or a list response.
        ''' </summary>
        Public Class TimesheetsNZ
            Public id As String
            Public providerName As String
            Public dateTimeUTC As DateTime
            Public httpStatusCode As String
            Public pagination As Pagination
            Public problem As Object
            Public payRunCalendars As List(Of PayRunCalendarNZ)
            Public PayRunCalendar As PayRunCalendarNZ
            Public timesheet As TimesheetNZ
        End Class

        ''' <summary>
        ''' Same envelope fields as TimesheetsNZ, but with FullTimeseetNZ in both the single and the
        ''' list form.
        ''' </summary>
        Public Class ReturnedTimesheetsNZ
            Public id As String
            Public providerName As String
            Public dateTimeUTC As DateTime
            Public httpStatusCode As String
            Public pagination As Pagination
            Public problem As Object
            Public timesheet As FullTimeseetNZ
            Public timesheets As List(Of FullTimeseetNZ)
        End Class

        Public Class PayRunsNZ
            Public payrunType As String
            Public payrollCalendarID As String
        End Class

        Public Class clsPayCat
            Public Name As String
            Public Type As String
            Public ID As String
            Public RateType As String
            Public TypeOfUnits As String
            ''' <summary>
            ''' RateType and TypeOfUnits are set to empty strings rather than left as Nothing, so
            ''' string operations on them don't fail.
            ''' </summary>
            Public Sub New(ByVal Name As String, ByVal Type As String, ByVal ID As String)
                Me.Name = Name
                Me.Type = Type
                Me.ID = ID
                Me.RateType = ""
                Me.TypeOfUnits = ""
            End Sub
            Public Sub New(ByVal Name As String, ByVal Type As String, ByVal ID As String, ByVal RateType As String, ByVal TypeOfUnits As String)
                Me.Name = Name
                Me.Type = Type
                Me.ID = ID
                Me.RateType = RateType
                Me.TypeOfUnits = TypeOfUnits
            End Sub

        End Class

        ''' <summary>
        ''' Every field is a String, dates and Rate included, so nothing here parses or checks the
        ''' format.
        ''' </summary>
        Public Class BasicEmployeeData
            Public PayrollCode As String
            Public FirstName As String
            Public LastName As String
            Public DateOfBirth As String
            Public Email As String
            Public Mobile As String
            Public Gender As String
            Public StartDate As String
            Public Rate As String
        End Class

        Public Class BasicAccrualData
            Public PayrollCode As String
            Public FirstName As String
            Public LastName As String
            Public Accruals As List(Of BasicAccrual)
            ''' <summary>
            ''' Creating the empty list here lets callers add accruals right after construction
            ''' without checking for Nothing.
            ''' </summary>
            Public Sub New()
                Accruals = New List(Of BasicAccrual)
            End Sub
        End Class

        Public Class BasicAccrual
            Public AccrualName As String
            Public AccrualHours As Double
        End Class
    End Module
End Namespace
