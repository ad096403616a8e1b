' Tidies and publishes rosters for a site. WritePublishedCopy trims a roster to one weekly or
' fortnightly period and passes it to PublishRoster through DoProcess. When the result comes back
' neither empty nor flagged, it emails a report containing the serialised settings.
' ConsolidateValidateRoster handles each shift in turn: it sorts splits by start time, clamps them
' to GarviDex business hours, passes the day to
' KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudgetForDay, then clears roles the staff
' member's pay group does not allow. ValidateDepartmentsAndSplitTimes and ValidateRoles run the
' clamp and the role check as separate 14-day passes, and StoreStaffPayGroupsAndInBudgetColumns
' records per-staff pay data and in-budget column positions on a roster.
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.Cloud.Session

Namespace WelroDex.RosterUtilsv2_0
Partial Public Module modAPIRosterv2_0
    ''' <summary>
    ''' Returns True only when DoProcess hands back a flagged request, in which case ChangedRoster
    ''' is replaced by that request's PreviousRoster. A Nothing result and an unflagged result both
    ''' give False, the latter after a report email is sent. ChangedRoster is trimmed in place
    ''' first, so the caller's roster loses out-of-period days whatever is returned.
    ''' </summary>
    Public Function WritePublishedCopy(ByVal Form As Form, _
                                       ByVal SiteName As String, _
                                       ByVal StartDate As Date, _
                                       ByRef ChangedRoster As Roster, _
                                       Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim Request As RosterRequest
        Dim SettingsText, EmailBody As String
        Dim I As Integer
        Dim Days As Date

        CheckForWrite(ChangedRoster, StartDate)
        ' Walks the day keys from last to first so that removing a key does not shift the
        ' positions still to be visited.
        For I = ChangedRoster.Days.Count - 1 To 0 Step -1
            Days = ChangedRoster.Days.Items.Keys(I).Date
            ' Keeps StartDate through StartDate+13 for a fortnightly roster, otherwise StartDate
            ' through StartDate+6. For example, on a weekly roster day six after StartDate is kept
            ' while day seven is removed. Any day before StartDate is removed in both modes.
            If Days < StartDate OrElse Days > StartDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6)) Then
                ChangedRoster.Days.Items.Remove(Days)
            End If
        Next

        ' The trimmed roster travels as PreviousRoster while Roster starts empty; on a flagged
        ' result PreviousRoster is what gets copied back to the caller.
        Request = New RosterRequest
        Request.Title = SiteName
        Request.StartDate = StartDate
        Request.Roster = New Roster
        Request.PreviousRoster = ChangedRoster
        Request.CoreRef = _comodMain.BridaToAPIv2_0

        ' ReEnableControlsOnSuccess is forwarded unchanged. The result is converted with CType, so
        ' any returned object other than Nothing or a RosterRequest would throw
        ' InvalidCastException here.
        Request = CType(DoProcess(Form, AddressOf PublishRoster, Request, "", "", False, ReEnableControlsOnSuccess, False), RosterRequest)

        If Request Is Nothing Then
            WritePublishedCopy = False
        ElseIf Request.IsFlagged Then
            ChangedRoster = Request.PreviousRoster
            WritePublishedCopy = True
        Else
            SettingsText = ""

            ' A failure to serialise GarviDex does not abort the report: the exception's text
            ' takes the place of the JSON in the email body.
            Try
                SettingsText = CStr(SerialiseToJson(GarviDex, New String() {}))
            Catch ex As Exception
                SettingsText = ExceptionToString(ex)
            End Try

            ' The body joins three message-table texts in order: a lead text, a text followed by
            ' Request.Label, and a text followed by the settings. No separators are added beyond
            ' what the texts themselves contain.
            EmailBody = StringTable.StringTable.GetMessageText(12846)
            EmailBody = EmailBody & StringTable.StringTable.GetMessageText(12504) & Request.Label
            EmailBody = EmailBody & StringTable.StringTable.GetMessageText(12516) & SettingsText

            ' Four message-table texts are used, with the current Username spliced into the third
            ' argument; the last argument is Nothing.
            SendEmailViaCloud(StringTable.StringTable.GetMessageText(6004), _
                              StringTable.StringTable.GetMessageText(12578), _
                              StringTable.StringTable.GetMessageText(12622) & Username & StringTable.StringTable.GetMessageText(4832), _
                              EmailBody, Nothing)

            ' This is the same value as a Nothing result, so callers cannot tell the two cases
            ' apart from the return value alone.
            WritePublishedCopy = False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds StoreInto.StaffDetail from scratch and refills InBudgetColInd from Groups, so staff
    ''' detail previously held on the roster is discarded on every call.
    ''' </summary>
    Public Sub StoreStaffPayGroupsAndInBudgetColumns(ByRef StoreInto As Roster, ByVal StaffList As StaffList, ByVal Groups As clGroups.clPayGroup)
        Dim I, J, K As Integer
        Dim StaffListItem As StaffListItem
        StoreInto.StaffDetail = New APIDictionaryList(Of String, StaffDetailItem)
        J = StaffList.Items.Count - 1
        For I = 0 To J
            StaffListItem = StaffList.Items.Item(I)
            ' Staff for whom WasTerminatedBefore is true at the roster's StartDate get no
            ' StaffDetail entry.
            If WasTerminatedBefore(StaffListItem, StoreInto.StartDate) Then Continue For
            ' Each remaining staff member's PayGroup and CostCentre are written onto the entry
            ' that StaffDetail.Item returns for their code.
            With StoreInto.StaffDetail.Item(StaffListItem.Code)
                .PayGroup = StaffListItem.PayGroup
                .CostCentre = StaffListItem.CostCentre

            End With
        Next
        ' Stores column positions, not columns. If Groups has four columns and only the second and
        ' fourth are InBudget, InBudgetColInd becomes {1, 3}. With no in-budget columns it is an
        ' empty list rather than Nothing.
        StoreInto.InBudgetColInd = New List(Of Integer)
        K = Groups.Columns.Count - 1
        For J = 0 To K
            If Groups.Columns.Item(J).InBudget Then StoreInto.InBudgetColInd.Add(J)
        Next
    End Sub

    ''' <summary>
    ''' For each of the 14 days from Roster.StartDate, sorts every shift's splits by start time and
    ''' clamps them to GarviDex business hours. Roster.Days is read for all 14 of those dates.
    ''' </summary>
    Public Sub ValidateDepartmentsAndSplitTimes(ByRef Roster As Roster, _
                                                 ByVal SiteCode As String, _
                                                 ByVal StaffAPI As StaffList, _
                                                 ByVal ValidDepartments As List(Of String))
        Dim I, J As Integer
        Dim TheDate As Date
        Dim ThisStaffShift As Roster.Shift

        For I = 0 To 13
            TheDate = Roster.StartDate.AddDays(I)
            For J = Roster.Days.Item(Roster.StartDate.AddDays(I)).Shifts.Count - 1 To 0 Step -1
                ThisStaffShift = Roster.Days.Item(TheDate).Shifts.Item(J)
                ' Sorting happens before the clamp, so removals below work on splits ordered by
                ' start time.
                ThisStaffShift.Splits.Sort(AddressOf CompareSplitStartTimes)
                ' With ValidDepartments empty the department lookup is skipped and only the Else
                ' branch runs; both branches clamp splits in the same way.
                If ValidDepartments.Count > 0 Then

                    ' A staff code not found in StaffAPI, giving index -1, skips the department
                    ' lookup entirely.
                    Dim StaffIndex As Integer = modAPIStaffv2_0.IndexOf(StaffAPI, ThisStaffShift.StaffCode, True)
                    ' The department name falls back in this order: the staff member's departments
                    ' for SiteCode, then the first GarviDex department when the department option
                    ' is not NO_DEPARTMENTS, then this first entry of ValidDepartments.
                    Dim tmpDeptName As String = ValidDepartments(0)
                    Dim StaffDepartmentNames As New List(Of String)

                    If StaffIndex <> -1 Then

                        Dim IOfStaffDept As Integer

                        If StaffAPI Is Nothing Then
                            StaffDepartmentNames = New List(Of String)
                        Else

                            ' SiteInfo.Item(SiteCode) is read from the staff record, so this
                            ' relies on the record holding an entry for the site.
                            For IOfStaffDept = 0 To StaffAPI.Items(StaffIndex).SiteInfo.Item(SiteCode).Departments.Count - 1

                                StaffDepartmentNames.Add(StaffAPI.Items(StaffIndex).SiteInfo.Item(SiteCode).Departments.Item(IOfStaffDept))

                            Next

                            If StaffDepartmentNames.Count = 0 Then

                                If GarviDex.DepartmentOption <> DeptOptions.NO_DEPARTMENTS Then

                                    If GarviDex.Departments.Count > 0 Then

                                        StaffDepartmentNames.Add(GarviDex.Departments.Item(0).Name)

                                    End If

                                End If

                            End If
                        End If

                        If StaffDepartmentNames.Count > 0 Then
                            tmpDeptName = StaffDepartmentNames.Item(0)
                        End If

                        StaffDepartmentNames.Add(tmpDeptName)

                    End If

                    ' Worked example with business hours 09:00 to 17:00: a 07:00–09:00 split is
                    ' removed because it ends at opening, and a 17:00–19:00 split is removed
                    ' because it starts at closing. A 08:00–18:00 split is cut to 09:00–17:00.
                    ' Walking backwards lets RemoveAt run without disturbing positions not yet
                    ' visited.
                    For IOfStaffDept As Integer = ThisStaffShift.Splits.Count - 1 To 0 Step -1
                        If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).EndTime) <= GarviDex.BusinessHours.Span.StartTime OrElse _
                            New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).StartTime) >= GarviDex.BusinessHours.Span.EndTime Then
                            ThisStaffShift.Splits.RemoveAt(IOfStaffDept)
                        Else
                            If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).StartTime) < GarviDex.BusinessHours.Span.StartTime Then
                                ' ToDate(TheDate) puts the opening time on the shift's own day, so
                                ' the new start keeps the split's date.
                                ThisStaffShift.Splits.Item(IOfStaffDept).StartTime = GarviDex.BusinessHours.Span.StartTime.ToDate(TheDate)
                            End If
                            If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).EndTime) > GarviDex.BusinessHours.Span.EndTime Then
                                ThisStaffShift.Splits.Item(IOfStaffDept).EndTime = GarviDex.BusinessHours.Span.EndTime.ToDate(TheDate)
                            End If
                        End If
                    Next

                Else
                    ' Same removal and clamping as the branch above, used when there are no
                    ' departments to check.
                    For IOfStaffDept As Integer = ThisStaffShift.Splits.Count - 1 To 0 Step -1
                        If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).EndTime) <= GarviDex.BusinessHours.Span.StartTime OrElse _
                            New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).StartTime) >= GarviDex.BusinessHours.Span.EndTime Then
                            ThisStaffShift.Splits.RemoveAt(IOfStaffDept)
                        Else
                            If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).StartTime) < GarviDex.BusinessHours.Span.StartTime Then
                                ThisStaffShift.Splits.Item(IOfStaffDept).StartTime = GarviDex.BusinessHours.Span.StartTime.ToDate(TheDate)
                            End If
                            If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).EndTime) > GarviDex.BusinessHours.Span.EndTime Then
                                ThisStaffShift.Splits.Item(IOfStaffDept).EndTime = GarviDex.BusinessHours.Span.EndTime.ToDate(TheDate)
                            End If
                        End If
                    Next
                End If

            Next

        Next
    End Sub

    ''' <summary>
    ''' Walks the 14 days from the StartDate argument rather than outRoster.StartDate, clearing a
    ''' split's Role when the staff member's pay group does not permit it. Shifts with an empty
    ''' StaffCode and splits with an empty Role are left untouched.
    ''' </summary>
    Public Sub ValidateRoles(ByRef outRoster As Roster, _
                              ByVal stfUse As StaffList, _
                              ByVal StartDate As Date, _
                              ByVal IsTemplateorRotating As Boolean)

        Dim clgrp As clGroups.clPayGroup
        Dim I, J, K As Integer
        Dim TheDate As Date
        Dim ThisStaffShift As Roster.Shift
        Dim grpCur As clGroups.clGroup
        Dim idxRole As Integer

        ' The pay-group set in force at StartDate is used for all 14 days, not looked up per day.
        clgrp = Groups.GetPayGroupAt(StartDate)
        For I = 0 To 13
            TheDate = StartDate.AddDays(I)

            For J = outRoster.Days.Item(TheDate).Shifts.Count - 1 To 0 Step -1
                ThisStaffShift = outRoster.Days.Item(TheDate).Shifts.Item(J)

                'List the valid roel for the employee
                With ThisStaffShift

                    If .StaffCode <> "" Then

                        'Walk through the splits now and check for valid roles
                        For K = .Splits.Count - 1 To 0 Step -1

                            If .Splits.Item(K).Role <> "" Then

                                ' A staff member with no group under clgrp has every non-empty
                                ' role cleared, whatever it is.
                                grpCur = StaffUtilsv2_0.modAPIStaffv2_0.GetPayGroup(stfUse, .StaffCode, clgrp)

                                If grpCur Is Nothing Then
                                    .Splits.Item(K).Role = ""
                                Else
                                    'Check to see if the role from shift exists in the employees role
                                    idxRole = clgrp.IndexOfRole(.Splits.Item(K).Role, grpCur.Name)

                                    ' A role unknown to the staff member's group survives only if
                                    ' SiteSettings.Allowances lists it.
                                    If idxRole = -1 Then
                                        ' Check to see if all allowances are Valid, if not change shift to free time.
                                        If SiteSettings.Allowances.IndexOf(.Splits.Item(K).Role) = -1 Then
                                            .Splits.Item(K).Role = ""
                                        End If
                                    ElseIf Not IsTemplateorRotating AndAlso Not IsRoleDayApplicable( _
                                        StartDate, I, clgrp, idxRole, .Splits.Item(K)) Then

                                        .Splits.Item(K).Role = ""
                                    End If
                                End If
                            End If
                        Next
                    End If
                End With
            Next

        Next

    End Sub

    Public Sub ConsolidateValidateRoster(ByRef Roster As Roster, _
                                         ByVal SiteCode As String, _
                                         ByVal StaffAPI As StaffList, _
                                         ByVal ValidDepartments As List(Of String), _
                                         ByVal StartDate As Date, _
                                         ByVal IsTemplateorRotating As Boolean)
        Dim I, J As Integer
        Dim TheDate As Date

        For I = 0 To 13
            TheDate = Roster.StartDate.AddDays(I)
            ' Descending order means that if the kill step removes shift J, the lower positions
            ' still to be visited keep pointing at the same shifts.
            For J = Roster.Days.Item(Roster.StartDate.AddDays(I)).Shifts.Count - 1 To 0 Step -1
                Roster.Days.Item(TheDate).Shifts.Item(J).Splits.Sort(AddressOf CompareSplitStartTimes)
                ClampSplitsToBusinessHours(Roster, TheDate, J, SiteCode, StaffAPI, GarviDex.GetAllDepartmentNames())
                ' Reset to False for every shift. It is passed to the kill step together with J,
                ' and role validation runs only if it is still False afterwards.
                Dim SkipValidation As Boolean = False
                KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudgetForDay(Roster.Days.Item(TheDate), SkipValidation, J)
                If Not SkipValidation Then
                    ' Shift J is read afresh after the kill step rather than reused from before
                    ' it.
                    ValidateRolesForShift(Roster.Days.Item(TheDate).Shifts.Item(J), I, StaffAPI, StartDate, IsTemplateorRotating)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Clamps the splits of the shift at ShiftIndex on TheDate to business hours. When the shift
    ''' has a staff code and ValidDepartments is non-empty, it first picks a department name using
    ''' the same fallback order as ValidateDepartmentsAndSplitTimes.
    ''' </summary>
    Private Sub ClampSplitsToBusinessHours(ByRef Roster As Roster, _
                                           ByVal TheDate As Date, _
                                           ByVal ShiftIndex As Integer, _
                                           ByVal SiteCode As String, _
                                           ByVal StaffAPI As StaffList, _
                                           ByVal ValidDepartments As List(Of String))
        Dim ThisStaffShift As Roster.Shift = Roster.Days(TheDate).Shifts(ShiftIndex)
        With ThisStaffShift

            'Check the shifts department against the valid departments in the site file.
            If .StaffCode <> "" AndAlso ValidDepartments.Count > 0 Then

                ' Unlike the 14-day pass, the lookup here only starts for a non-empty StaffCode.
                Dim StaffIndex As Integer = modAPIStaffv2_0.IndexOf(StaffAPI, .StaffCode, True)
                Dim tmpDeptName As String = ValidDepartments.Item(0)
                Dim StaffDepartmentNames As New List(Of String)

                If StaffIndex <> -1 Then

                    Dim IOfStaffDept As Integer

                    If StaffAPI Is Nothing Then
                        StaffDepartmentNames = New List(Of String)
                    Else

                        For IOfStaffDept = 0 To StaffAPI.Items(StaffIndex).SiteInfo.Item(SiteCode).Departments.Count - 1

                            StaffDepartmentNames.Add(StaffAPI.Items(StaffIndex).SiteInfo.Item(SiteCode).Departments.Item(IOfStaffDept))

                        Next

                        If StaffDepartmentNames.Count = 0 Then

                            If GarviDex.DepartmentOption <> DeptOptions.NO_DEPARTMENTS Then

                                If GarviDex.Departments.Count > 0 Then

                                    StaffDepartmentNames.Add(GarviDex.Departments.Item(0).Name)

                                End If

                            End If

                        End If
                    End If

                    If StaffDepartmentNames.Count > 0 Then
                        tmpDeptName = StaffDepartmentNames.Item(0)
                    End If

                    StaffDepartmentNames.Add(tmpDeptName)

                End If
            End If

            'Kill any splits entirely outside business hours
            For IOfStaffDept As Integer = ThisStaffShift.Splits.Count - 1 To 0 Step -1
                ' A split ending exactly at opening or starting exactly at closing counts as
                ' outside and is removed, not clamped to zero length.
                If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).EndTime) <= GarviDex.BusinessHours.Span.StartTime OrElse _
                    New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).StartTime) >= GarviDex.BusinessHours.Span.EndTime Then
                    ThisStaffShift.Splits.RemoveAt(IOfStaffDept)
                Else
                    'Set split start stop times to opening and closing times if they over reach
                    If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).StartTime) < GarviDex.BusinessHours.Span.StartTime Then
                        ThisStaffShift.Splits.Item(IOfStaffDept).StartTime = GarviDex.BusinessHours.Span.StartTime.ToDate(TheDate)
                    End If

                    If New clTime(TheDate, ThisStaffShift.Splits.Item(IOfStaffDept).EndTime) > GarviDex.BusinessHours.Span.EndTime Then
                        ThisStaffShift.Splits.Item(IOfStaffDept).EndTime = GarviDex.BusinessHours.Span.EndTime.ToDate(TheDate)

                    End If

                End If

            Next
        End With
    End Sub

    ''' <summary>
    ''' Single-shift form of the check in ValidateRoles. iDay is the offset from StartDate given to
    ''' IsRoleDayApplicable, and the pay-group set is looked up at StartDate on each call.
    ''' </summary>
    Public Sub ValidateRolesForShift(ByRef RosterShift As Roster.Shift,
                                     ByVal iDay As Integer,
                                     ByVal stfUse As StaffList,
                                     ByVal StartDate As Date,
                                     ByVal IsTemplateorRotating As Boolean)
        Dim clgrp As clGroups.clPayGroup
        Dim K As Integer
        Dim ThisStaffShift As Roster.Shift
        Dim grpCur As clGroups.clGroup
        Dim idxRole As Integer

        clgrp = Groups.GetPayGroupAt(StartDate)
        ThisStaffShift = RosterShift
        'List the valid roel for the employee
        With ThisStaffShift

            If .StaffCode <> "" Then

                'Walk through the splits now and check for valid roles
                For K = .Splits.Count - 1 To 0 Step -1

                    If .Splits.Item(K).Role <> "" Then

                        grpCur = StaffUtilsv2_0.modAPIStaffv2_0.GetPayGroup(stfUse, .StaffCode, clgrp)

                        If grpCur Is Nothing Then
                            .Splits.Item(K).Role = ""
                        Else
                            'Check to see if the role from shift exists in the employees role
                            idxRole = clgrp.IndexOfRole(.Splits.Item(K).Role, grpCur.Name)

                            ' An unmatched role is cleared unless it is a site allowance, so
                            ' allowance codes pass without belonging to the pay group.
                            If idxRole = -1 Then
                                ' Check to see if all allowances are Valid, if not change shift to free time.
                                If SiteSettings.Allowances.IndexOf(.Splits.Item(K).Role) = -1 Then
                                    .Splits.Item(K).Role = ""
                                End If
                            ElseIf Not IsTemplateorRotating AndAlso Not IsRoleDayApplicable( _
                                StartDate, iDay, clgrp, idxRole, _
                                .Splits.Item(K)) Then

                                ' Template and rotating rosters never reach this clear, because
                                ' the day check runs only when IsTemplateorRotating is False.
                                .Splits.Item(K).Role = ""
                            End If
                        End If
                    End If

                Next
            End If
        End With

    End Sub

End Module
End Namespace
