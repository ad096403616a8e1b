Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex._comodFiles
Imports WelroDex.modEnums
Imports ObsaTo

Namespace App
Partial Module RosterHelpers

    Public HeaderTitle As String
    Public HeaderSubtitle As String
    Public CurrentStaff As WelroDex.clStaff
    Public RosterDate As Date
    Public RosterType As enumRosterType      'this value determines if we are editing a template or an actual roster
    Public IsLocked As Boolean
    Public IsReadOnly As Boolean
    Public ItemCount As Integer

    Public ShowInactive As Boolean

    Public AllowEdit As Boolean

    Public RotationWeek2 As Integer

    Public DepartmentFilter As String
    Public UserName As String

    Public IsPrinting As Boolean
    Public HasChanges2 As Boolean
    Public HasChanges As Boolean
    Public IsApproved As Boolean
    Public EmployeeCode As String
    Public EmployeeName As String
    Public Notes As String
    Public Comments As String
    Public SourceFile As String
    Public IsDirty As Boolean
    Public IsVisible As Boolean
    Public CurrentUsername As String
    Public DefaultSiteName As String
    Public MaxRows As Integer
    Public RosterEntries As List(Of RosterEntry)
    Public CurrentSales As clSales
    Public IsSalesMode As Boolean
    Public PeriodEnd As Date
    Public IsFortnightly As Boolean
    Public [SyncLock] As LockHandle

    Private SkipDelete As Boolean
    Public Event RosterChanged As DateSelectedHandler
    Public SessionSource As MessagingLibrary.SplashForm

    ' Fills the list box with the roster file dates for the current roster date.
    Public Sub LoadRosterDatesIntoList(ByVal frm As Form, ByRef lst As ListBox, Optional ByVal ForTimesheet As Boolean = False)

        Dim r As Integer   'loop controls
        Dim vals As List(Of String)

        vals = _comodMain.GetRosterFileDates(frm, RosterDate, False, ForTimesheet, False, True, modSession.enumStatus.[Default], True, False, Nothing)

        ' Items are added without clearing lst, so refilling the same list box would repeat
        ' entries.
        For r = 0 To vals.Count - 1

            lst.Items.Add(vals(r))

        Next r

    End Sub

    ''' <summary>
    ''' Filters all the job titles contained in the argument to those permitted by the current user.
    ''' </summary>
    ''' <param name="JobTitles">A list of all permitted job titles</param>
    Public Function FilterDepartmentsForUser(ByVal JobTitles As List(Of String)) As List(Of String)

        ' Without departments, or with access to all of them, the list comes back unchanged.
        If Not Depts.Use Then Return JobTitles
        If Access.AllDepartmentsAccessible() Then Return JobTitles

        ' When filtering applies, the result is every passed job title that also appears in
        ' the user's accessible list, in the order the titles were passed.
        Return JobTitles.Intersect(Access.Users(Access.LoggedInUserIndex).AccessibleDepartments).ToList()

    End Function

    ''' <summary>
    ''' Returns the available templates
    ''' </summary>
    Public Function GetTemplateNames(ByVal frm As Form, Optional ByVal IncludeDeleted As Boolean = True) As List(Of String)

        Dim x As Core.RosterList
        Dim returnThis As List(Of String)

        x = New Core.RosterList

        ' If listing fails, an empty list is returned rather than Nothing, so callers can loop
        ' over it.
        If Not RosterUtilsv2_0._Template.modAPITemplate.List(frm, modSession.Username, x, IncludeDeleted) Then
            Return New List(Of String)
        End If

        returnThis = New List(Of String)
        For i = 0 To x.Count - 1
            returnThis.Add(x(i).TemplateName)
        Next i

        ' Sorted so the order of names does not depend on the order the API returns them in.
        returnThis.Sort()

        Return returnThis

    End Function

    ''' <summary>
    ''' Check if staff can work in a particular department
    ''' </summary>
    ''' <param name="cr">Staff object</param>
    ''' <param name="strDep">Department Name</param>
    Public Function RowHasDepartment(ByVal cr As clRoster.clRow, ByVal strDep As String) As Boolean

        ' An empty department name matches every row. Otherwise a row with no splits never
        ' matches.
        If strDep = "" Then Return True

        For i = 0 To cr.Splits.Count - 1
            If cr.Splits(i).Department = strDep Then
                Return True
            End If
        Next i

        Return False

    End Function

    ''' <summary>
    ''' Check if staff can work in any of the listed departments. Returns true if the staff is equipped to work any of the listed departments.
    ''' </summary>
    ''' <param name="Staff">Staff object</param>
    ''' <param name="Departments">List of department names</param>
    Public Function RowMatchesDepartments(ByVal Staff As clRoster.clRow, ByVal Departments As List(Of String)) As Boolean

        ' A missing or empty list means no filter, so every row matches.
        If Departments Is Nothing OrElse Departments.Count = 0 Then
            Return True
        End If

        For i As Integer = 0 To Staff.Splits.Count - 1
            ' A split with an empty department counts as a match, so unassigned splits pass any
            ' department filter.
            If Departments.Contains(Staff.Splits(i).Department) OrElse Staff.Splits(i).Department = "" Then
                Return True
            End If
        Next i

        Return False

    End Function

    Public Function GetSubmittedForPrinting(ByVal frm As Form, ByVal d As Date, ByVal EmptyOnFailure As Boolean) As clSubmitted

        Dim date1 As Date
        Dim s As clSubmitted
        Dim timesheet As Core.Timesheet

        ' Steps back one timesheet period: 14 days if timesheets are fortnightly, else 7. For
        ' example, a fortnightly date d reads the period starting at d minus 14 days.
        date1 = d.AddDays(-IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7))

        s = Nothing
        timesheet = Nothing
        _comodSerialise.ReadSubmittedOrTimesheet(frm, modSession.Username, date1, timesheet, s, EmptyOnFailure, True, False, False)

        Return TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(date1, timesheet, False, Nothing)

    End Function

    Public Function GetTimesheetForDate(ByVal frm As Form, ByVal d As Date, ByVal EmptyOnFailure As Boolean) As Core.Timesheet

        Dim date1 As Date
        Dim s As clSubmitted
        Dim timesheet As Core.Timesheet

        ' Uses the same 14 or 7 day offset as GetSubmittedForPrinting, so both read the same
        ' period for a given date.
        date1 = d.AddDays(0 - If(_comodFiles.GarviDex.FortnightlyTimesheet, 14, 7))

        ' Starts as Nothing, so the caller gets Nothing if the read does not set it.
        timesheet = Nothing
        s = Nothing
        _comodSerialise.ReadSubmittedOrTimesheet(frm, modSession.Username, date1, timesheet, s, EmptyOnFailure, True, False, False)

        Return timesheet

    End Function

End Module
End Namespace
