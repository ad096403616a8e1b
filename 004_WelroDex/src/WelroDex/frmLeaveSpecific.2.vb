' A window for entering leave for one staffer over a date range. The constructor trims both dates
' to the day, copies the matching global leave dates and then calls InitialiseForm unless a
' capture is in progress. InitialiseForm builds one leave request per day. Given a portal request
' id, it merges that request's rows into LeaveDates and processes them. It then fills the
' department and staff lists and narrows the staff list to the requested staffer. LoadDepts fills
' the department list from the user's access, and AvailableRolesForStaff lists the bookable leave
' types for a staffer's pay group.
Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilt by InitialiseForm with one entry per calendar day of the period.
    ''' </summary>
    Private LeaveRequests As List(Of clLeave.clLeaveReq) = New List(Of clLeave.clLeaveReq)
    Private DayCount As Integer = 9
    Private SelectedRowIndex As Integer = 525
    Private StatusText As String = ""
    Private Accruals As clAccruals = New clAccruals
    Private IsBusy As Boolean = True
    Private RoleNames As List(Of String) = New List(Of String)
    Public mStaffCode As String = ""
    Private DeptCode As String = ""
    Private PayGroupName As String = ""
    Private IsFormLoaded As Boolean = False
    Private AllowEdit As Boolean = False
    Private IsDataLoaded As Boolean = True
    Private CloseRequested As Boolean = False
    ''' <summary>
    ''' Public so other code can read or reset the run-once guard used by InitialiseForm.
    ''' </summary>
    Public Initialiseform_HasRun As Boolean = False
    Private HasUnsavedChanges As Boolean = False

    Public Sub InitialiseForm()
        Dim portalRequestId As String
        Dim leaveDay As Integer
        Dim rowsFound() As DataRow
        Dim staffDepts As List(Of String)
        Dim dept As Object
        Dim staffIndex As Integer
        Dim bookedBy As String
        Dim leaveRequest As clLeave.clLeaveReq

        If Initialiseform_HasRun Then
            Exit Sub
        End If

        ' Set before any work, so a second call returns at once even if this run later throws.
        Initialiseform_HasRun = True

        ' Kept in a local because the property is written again below: restored when non-empty,
        ' cleared otherwise.
        portalRequestId = PortalLeaveRequestId

        'one leave request per day of the period
        DailyHourLimit = CInt((EndDate - StartDate).TotalDays + 1)
        LeaveRequests.Clear()

        ' Example: StartDate the 1st and EndDate the 3rd give TotalDays 2, plus 1 gives 3 requests
        ' dated the 1st, 2nd and 3rd; whole days result because the constructor drops the time of
        ' day.
        For leaveDay = 0 To DailyHourLimit - 1

            leaveRequest = New clLeave.clLeaveReq

            leaveRequest.Date = StartDate.AddDays(leaveDay)

            LeaveRequests.Add(leaveRequest)

        Next

        ' The constructor clears this flag once InitialiseForm returns.
        IsBusy = True

        If portalRequestId <> "" Then
            'we have a portal leave request id
            PortalLeaveRequestId = portalRequestId

            Try
                ' Fetches portal leave requests using three filter values, then keeps only rows
                ' matching the id through a DataTable.Select expression built by appending the id.
                Dim requestTable As DataTable = modSportal.Get_LeaveRequestsFromSportal(New List(Of String) From {
                     StringTable.StringTable.GetMessageText(67422),
                     CStr(GetLookupValue(52328)),
                     CStr(GetLookupValue(23586))},
                                                                                         False, False, False)
                rowsFound = requestTable.Select(StringTable.StringTable.GetMessageText(773416) & portalRequestId)
                ' CopyToDataTable throws on an empty row set, so the length is checked first;
                ' Nothing skips the whole block and leaves only the per-day requests.
                requestTable = If(rowsFound.Length > 0, rowsFound.CopyToDataTable, Nothing)

                If requestTable IsNot Nothing Then
                    modSportal.AddLeaveRequstsToLeaveDates(Me, requestTable, False, LeaveDates)
                    ' Merged rows are put in date order, earliest first, before processing.
                    LeaveDates.Sort(AddressOf LeaveDateComparer.Instance.Compare)

                    ' Booked-by and pay group are read from the first matching row only.
                    bookedBy = CStr(requestTable.Rows(0)(StringTable.StringTable.GetMessageText(67560)))

                    ' Passes the part-day flag and template restriction set in the constructor;
                    ' CLng raises an error if the id is not numeric.
                    App.RosterHelpers.ProcessLeaveRequests(Me, LeaveDates, StaffCode, bookedBy, StartDate, EndDate, Nothing, IsFormLoaded, AllowEdit, CLng(portalRequestId))

                    Me.StaffCode = Me.StaffCode

                    PayGroupName = CStr(requestTable.Rows(0)(GetLookupValue(682478)))
                End If

            Catch ex As Exception
                ' Errors propagate unchanged, so a failure here also fails the constructor that
                ' called InitialiseForm.
                Throw
            End Try

        Else
            PortalLeaveRequestId = ""
            PayGroupName = ""
        End If

        ' Both lists are loaded for every request; the steps after the two exits below apply only
        ' to a portal request with a staff code.
        LoadDepts(False)
        LoadStaff(False, True)

        If PortalLeaveRequestId = "" Then
            Exit Sub
        End If

        If StaffCode = "" Then
            Exit Sub
        End If

        'select the first department of this staffer that the user can see
        staffDepts = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, StaffCode)
        ' Picks the first of the staffer's departments that the user can see and reloads staff for
        ' it; with no match the selection made by LoadDepts stays.
        For Each dept In staffDepts
            If cboDepts.ContainsKey(dept) Then
                cboDepts.SelectByKey(dept, False, False)
                LoadStaff(False, False)
                Exit For
            End If
        Next

        ' Every other staffer is removed so only the requested one can be chosen.
        If cboStaff.ContainsKey(StaffCode) Then
            'only keep the requested staffer in the list
            For staffIndex = 0 To cboStaff.Count - 1
                ' Removing an entry shifts later ones down, so the same index is checked again.
                ' Example: A, S, B with S requested: A is removed, index 0 now holds S and stops;
                ' at index 1 B is removed; the bound of 2 was fixed at the start and the last pass
                ' does nothing.
                Do While staffIndex <= cboStaff.Count - 1
                    If cboStaff.KeyValue(staffIndex) = StaffCode Then Exit Do
                    cboStaff.RemoveByKey(cboStaff.KeyValue(staffIndex))
                Loop
            Next

            cboStaff.SelectByKey(StaffCode, False, False)

        Else
            ' One message when departments are restricted and the staffer exists in CurrentStaff,
            ' another otherwise.
            If _comodFiles.Access.RestrictDepartments AndAlso App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, True) >= 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetLookupValue(773436)), MsgBoxStyle.OkOnly, Nothing)
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetLookupValue(773706)), MsgBoxStyle.OkOnly, Nothing)
            End If

            ' The form is not closed here; only the flag is set.
            CloseRequested = True
        End If

    End Sub

    Public Sub New(ByVal StartDate As Date,
                   ByVal EndDate As Date,
                   Optional ParentForm As Form = Nothing,
                   Optional ByVal RequestId As String = "",
                   Optional ByVal StaffCode As String = "",
                   Optional ByVal PartDayRequest As String = "N",
                   Optional ByVal RestrictTemplateToProvidedLeaveDates As Boolean = False)

        ' This call is required by the designer.
        InitializeComponent()

        ' Sizes the form to the primary screen's working area.
        Me.SetBounds(0, 0, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height)

        'get FromDate
        Me.StartDate = CDate(StartDate.ToShortDateString)
        'get ToDate
        Me.EndDate = CDate(EndDate.ToShortDateString)

        'Create the current Group Object
        PayGroup = GetGroupAtDate(_comodFiles.Groups, Me.StartDate)

        ' Handed on to ProcessLeaveRequests in InitialiseForm.
        AllowEdit = RestrictTemplateToProvidedLeaveDates

        PortalLeaveRequestId = RequestId

        ' WeekendDates and LeaveDates each come from their own filter and Clone call over
        ' StartDate to EndDate.
        WeekendDates = _comodMain.Clone(Of clsLeaveDates)(_comodMain.gLeaveDates.MakeFilteredListByDateRange(Me.StartDate, Me.EndDate))
        LeaveDates = _comodMain.Clone(Of clsLeaveDates)(_comodMain.gLeaveDates.MakeFilteredListByDateRange(Me.StartDate,
                                                                                                           Me.EndDate))
        ' Covers the current date up to the day before StartDate.
        SelectedLeaveDates = _comodMain.Clone(Of clsLeaveDates)(_comodMain.gLeaveDates.MakeFilteredListByDateRange(GetCurrentDateValue(), Me.StartDate.AddDays(-1)))

        LastPayDate2 = Me.StartDate

        ' True only when PartDayRequest equals the looked-up value; the default is "N".
        IsFormLoaded = (PartDayRequest = CStr(GetLookupValue(12138)))

        ' Must be set before InitialiseForm, which reads StaffCode.
        Me.StaffCode = StaffCode

        ' When skipped, Initialiseform_HasRun stays False, so InitialiseForm can still run later.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            InitialiseForm()
        End If

        IsBusy = False
    End Sub

#Region " Depts and Staff "
    Public Overridable Sub LoadDepts(Optional Initialising As Boolean = False)
        Dim d1 As Integer
        Dim D1Max As Integer

        ' With Initialising set, RefreshStrips is detached while entries change and reattached at
        ' the end; InitialiseForm passes False, so the handler is left as it is.
        If Initialising Then RemoveHandler cboDepts.SelectedIndexChanged, AddressOf RefreshStrips

        'If updating, then clear current entries.
        cboDepts.Clear()

        ' The all-departments entry is offered when access is unrestricted, the user is a system
        ' engineer, the user lists no departments, or all are accessible.
        If Not _comodFiles.Access.RestrictDepartments OrElse
           _comodFiles.Access.IsSystemEngineer OrElse
           _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse
           _comodFiles.Access.AllDepartmentsAccessible() Then

            cboDepts.Add(StringTable.StringTable.GetMessageText(773964), CStr(GetLookupValue(597632)), GetLookupValue(773976), False)
        End If

        ' An empty list gives -1, so the loop does not run.
        D1Max = _comodFiles.Depts.Items.Count - 1

        'Now populate the dropdown
        For d1 = 0 To D1Max

            ' Check if user is allowed to view department
            If _comodMain.CheckUserAccessCanAccessDepartment(_comodFiles.Access,
                                       _comodFiles.Access.LoggedInUserIndex,
                                       _comodFiles.Access.IsSystemEngineer,
                                       _comodFiles.Depts.Items(d1).Name,
                                       App.RosterHelpers.DefaultSiteName) Then

                ' The department name serves as text, key and value.
                cboDepts.Add(_comodFiles.Depts.Items(d1).Name, _comodFiles.Depts.Items(d1).Name, _comodFiles.Depts.Items(d1).Name, False)
            End If

        Next

        ' Selects the first entry, which is the all-departments entry whenever that was added.
        If cboDepts.Count > 0 Then cboDepts(False) = 0

        If Initialising Then AddHandler cboDepts.SelectedIndexChanged, AddressOf RefreshStrips
    End Sub

#Region " Nominated Staff "

    ''' <summary>
    ''' A list of all departments a user has access to view
    ''' </summary>
    ''' <param name="StaffCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AvailableDeptsForStaff(ByVal StaffCode As String) As List(Of String)
        ' The same lookup InitialiseForm uses to choose the staffer's department.
        Return RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, StaffCode)
    End Function

    ''' <summary>
    ''' A list of all leavetypes a user can choose from
    ''' </summary>
    ''' <param name="StaffCode"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AvailableRolesForStaff(ByVal StaffCode As String, Optional ByVal HideAccName As Boolean = False) As List(Of String)
        Dim _Idx As Integer
        Dim _Staffer As Integer
        Dim leaveTypes As New List(Of String)
        Dim _RoleFullName As String

        'get list of all leaves applicable to this staffer's pay group
        For _Idx = 0 To PayGroup.Roles.Count - 1
            'check that we can book this leave, otherwise it's not applicable at all - not just for a particular user
            If PayGroup.Roles(_Idx).AllowBook = True Then
                If PayGroup.Roles(_Idx).IsLeave Then
                    ' The staffer's position in CurrentStaff is looked up again for each bookable
                    ' leave role.
                    _Staffer = App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, True)
                    If PayGroup.Roles(_Idx).ApplicGroups.Contains(App.RosterHelpers.CurrentStaff(_Staffer).PayGroup) Then
                        _RoleFullName = PayGroup.Roles(_Idx).Name
                        If HideAccName = False Then
                            ' Unless HideAccName is set, a separator and the accrual name are
                            ' appended, so a role name with different accruals gives separate
                            ' entries; exact repeats are dropped below.
                            _RoleFullName &= StringTable.StringTable.GetMessageText(33444) & PayGroup.Roles(_Idx).Accrue
                        End If
                        If Not leaveTypes.Contains(_RoleFullName) Then
                            leaveTypes.Add(_RoleFullName)
                        End If
                    End If
                End If
            End If
        Next
        Return leaveTypes
    End Function

#End Region

#End Region

    ''' <summary>
    ''' The order the leave days of a request are kept in: by date, earliest first.
    ''' </summary>
    Private NotInheritable Class LeaveDateComparer
        ''' <summary>
        ''' One shared instance; its Compare is passed to List.Sort through AddressOf.
        ''' </summary>
        Public Shared ReadOnly Instance As New LeaveDateComparer

        ''' <summary>
        ''' Negative when x falls earlier, so sorted lists run earliest first.
        ''' </summary>
        Public Function Compare(ByVal x As clsLeaveDates.clsLeaveDate, ByVal y As clsLeaveDates.clsLeaveDate) As Integer
            Return x.getDateOfLeave.CompareTo(y.getDateOfLeave)
        End Function
    End Class

End Class
End Namespace
