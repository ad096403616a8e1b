' Helpers for a two-week roster whose Days are looked up by date, covering StartDate through
' StartDate plus 13. They remove zero-length splits, sort each day's shifts, and copy a roster
' into the clRoster printing model. They also total rostered minutes by summing per-day results
' from RosterCalculations2, check whether staff or notes are present, and run the remote audit and
' roster-list fetches through _comodLockForm.DoProcess. Every method that walks the fortnight
' expects Days to hold an entry for each of the 14 dates it reads.
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster
Imports Rostering.Calculations

Namespace WelroDex.RosterUtilsv2_0
Partial Public Module modAPIRosterv2_0

    ''' <summary>
    ''' Removes each split whose EndTime is not after its StartTime. For a shift flagged
    ''' AddedForBudget, it also removes the whole shift when no split has positive length, including
    ''' a shift with no splits at all. ShiftRemoved is only ever set to True, never reset, so the
    ''' caller must initialise it. Because RemoveAt shifts the later indexes down, a caller looping
    ''' over shifts must go backwards or adjust iShift.
    ''' </summary>
    Public Sub KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudgetForDay(ByRef RosterDay As Day, ByRef ShiftRemoved As Boolean, ByVal iShift As Integer)
        With RosterDay.Shifts(iShift)
            If .AddedForBudget = True Then
                Dim bNoSplitsWithRealTimes As Boolean = True
                Dim iSp As Integer = .Splits.Count - 1
                ' Walks backwards so RemoveAt does not skip the split after a removed one.
                ' Example: with splits 09:00-09:00 and 10:00-12:00, index 1 clears the flag and
                ' index 0 is removed, so the shift stays with one split.
                While iSp >= 0
                    If .Splits(iSp).EndTime > .Splits(iSp).StartTime Then
                        bNoSplitsWithRealTimes = False
                    Else
                        .Splits.RemoveAt(iSp)
                    End If
                    iSp -= 1
                End While
                If bNoSplitsWithRealTimes = True Then
                    ' Nothing in the With block reads the shift after this point, so removing it
                    ' here is not followed by a stale access.
                    RosterDay.Shifts.RemoveAt(iShift)
                    ShiftRemoved = True
                End If
            Else
                ' Ordinary shifts are kept even when every split is removed, which can leave a
                ' shift with an empty Splits list.
                Dim iSplit As Integer
                For iSplit = .Splits.Count - 1 To 0 Step -1
                    If .Splits(iSplit).EndTime <= .Splits(iSplit).StartTime Then
                        .Splits.RemoveAt(iSplit)
                    End If
                Next
            End If
        End With
    End Sub

#Region "ROSTER SORT"
    'Performs default sort on the roster, specifying the sort method, e.g. StaffCode, Role, etc.
    Sub Sort(ByRef Roster As Roster, ByVal StartDate As Date, ByVal SiteCode As String, ByVal SiteDeps As Departments, ByVal stfUse As SortedList(Of String, StaffListItem), ByVal SortMethod As modEnums.enmRosterSort, ByVal StaffCodeOrder As List(Of String), ByVal IsUsingXero As Boolean, ByVal IsPayroll As Boolean, ByVal ShowSurnameLast As Boolean)
        'Don't sort the days!
        Dim iDay As Integer
        ' Sorts only the shifts inside each of the 14 days; the order of the days is not touched.
        ' A new comparer is built for each day with the same settings.
        For iDay = 0 To 13
            Roster.Days(StartDate.AddDays(iDay)).Shifts.Sort(New RosterShiftComparer(SiteCode, SiteDeps, stfUse, SortMethod, StaffCodeOrder, IsUsingXero, IsPayroll, ShowSurnameLast))
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Copies 14 days starting at StartDate into a new clRoster. RosterStartDate comes from
    ''' Roster.StartDate rather than from the parameter, so the two should match.
    ''' </summary>
    Function ConvertToclRosterForPrinting(ByVal StartDate As Date, ByVal Roster As ObsaTo.Core.Roster) As clRoster
        Dim r As New clRoster
        r.RosterStartDate = Roster.StartDate
        ' Optional allowances are converted from the roster's dictionary into allowance records
        ' before any day is copied.
        r.OptAllow = AllowanceHelpers.AllowanceUtils.ToRecordsFromDictionary(Roster.OptAllow)
        Dim iDay As Integer
        For iDay = 0 To 13
            Dim rDay As ObsaTo.Core.Roster.Day = Roster.Days(StartDate.AddDays(iDay))
            If iDay = 0 Then
                ' The overall maximum budget comes from the first day only; later days' budgets
                ' are ignored.
                r.MaximumBudget = rDay.Budget
            End If
            Dim iDepartmentCount As Integer = rDay.DepartmentInfo.Count - 1
            Dim iDepartment As Integer = 0
            While iDepartment <= iDepartmentCount
                ' Departments are read by position in DepartmentInfo's key collection. Each one
                ' adds one entry per day to the notes, override actual sales, projected sales and
                ' child count lists.
                Dim sDept As String = rDay.DepartmentInfo.Keys(iDepartment)
                r.rawDays(iDay).rawDeptNotes.Add(New clRoster.clDeptNotes(sDept, rDay.DepartmentInfo(sDept).Notes))

                Dim ovr As New clRoster.clSales
                ovr.Department = sDept
                ovr.Sales = rDay.DepartmentInfo(sDept).OverrideActualSales
                r.rawDays(iDay).rawOverrideActSales.Add(ovr)

                Dim proj As New clRoster.clSales
                proj.Department = sDept
                proj.Sales = rDay.DepartmentInfo(sDept).ProjectedSales
                r.rawDays(iDay).rawProjSales.Add(proj)

                Dim cc As New clRoster.clChildCount
                cc.Dept = sDept
                cc.Children = rDay.DepartmentInfo(sDept).ChildCount
                r.rawDays(iDay).rawChildCount.Add(cc)

                ' Per-department maximum budgets are likewise taken from the first day only.
                If iDay = 0 Then
                    Dim max As New clRoster.clMaxBudget
                    max.Department = sDept
                    max.Budget = rDay.DepartmentInfo(sDept).Budget
                    r.MaximumBudgetByDepartment.Add(max)
                End If
                iDepartment += 1
            End While

            For iShift As Integer = 0 To rDay.Shifts.Count - 1
                Dim row As New clRoster.clRow
                row.StaffCode = rDay.Shifts(iShift).StaffCode
                For iSplit As Integer = 0 To rDay.Shifts(iShift).Splits.Count - 1
                    Dim sp As ObsaTo.Core.Roster.Split = rDay.Shifts(iShift).Splits(iSplit)
                    Dim s As New clRoster.clSplit
                    s.Department = sp.Department
                    s.RoleType = sp.Role
                    ' The split end type is cast into modEnums.enmSplitEnds, which relies on the
                    ' two enums sharing the same underlying values.
                    s.EndShiftType = CType(sp.EndShiftType, modEnums.enmSplitEnds)
                    ' The span joins the day's own date with the split's start and end times.
                    s.Span = New clPeriod(StartDate.AddDays(iDay), sp.StartTime, sp.EndTime)
                    s.OptAllow = sp.Opt
                    row.Splits.Add(s)
                Next
                ' Splits are sorted by clSplit's default comparison after conversion, so the order
                ' of the source splits does not carry over.
                row.Splits.Sort()
                row.ShiftQualifications = New List(Of String)
                For iQual As Integer = 0 To rDay.Shifts(iShift).Qualifications.Count - 1
                    ' Qualifications are stored as their ToString text.
                    row.ShiftQualifications.Add(rDay.Shifts(iShift).Qualifications(iQual).ToString)
                Next
                r.rawDays(iDay).Rows.Add(row, False)
            Next

            r.rawDays(iDay).Published = rDay.Published
        Next
        r.StaffCodeOrder = _comodMain.Clone(Roster.StaffCodeOrder)
        Return r
    End Function


#Region "Roster totals"

#Region "Hours"

    ''' <summary>
    ''' Gets minutes rostered for Roles in a Department
    ''' </summary>
    ''' <param name="DepartmentFilter">The departments to filter, an empty listing will include all departments</param>
    ''' <param name="RolesToInclude">Used to filter out Roles. A blank listing will include all in totals</param>
    ''' <returns>Total minutes rostered for the department, when optional filters are applied</returns>
    ''' <remarks></remarks>
    Function MinutesRosteredForDepartment(ByVal Roster As Roster, ByVal StartDate As Date, ByVal DepartmentFilter As List(Of String),
                                          ByVal RolesToInclude As List(Of String), ByVal UseBrk As Boolean, ByVal InsertBrkWhenLongerThan As Integer, ByVal BrkMins As Integer) As Long
        ' Sums 14 daily totals. An empty DepartmentFilter counts every department, with only the
        ' role filter applied. For example, 480 minutes on each day gives 6720.
        Dim iMins As Long = 0
        For iDay As Integer = 0 To 13
            If DepartmentFilter.Count = 0 Then
                iMins += RosterCalculations2.TotalMinutesRostered(Roster.Days(StartDate.AddDays(iDay)), RolesToInclude, UseBrk, InsertBrkWhenLongerThan, BrkMins)
            Else
                iMins += RosterCalculations2.TotalMinutesForRolesAndDepartments(Roster.Days(StartDate.AddDays(iDay)), DepartmentFilter, RolesToInclude, UseBrk, InsertBrkWhenLongerThan, BrkMins)
            End If
        Next
        Return iMins
    End Function

    'Gets minutes rostered for the departments
    Function MinutesRosteredForDepartment(ByVal Roster As Roster, ByVal StartDate As Date, ByVal DepartmentFilter As List(Of String), ByVal UseBrk As Boolean, ByVal InsertBrkWhenLongerThan As Integer, ByVal BrkMins As Integer) As Long
        ' This overload applies no role filter and always passes DepartmentFilter through to the
        ' per-day calculation.
        Dim iMins As Long = 0
        For iDay As Integer = 0 To 13
            iMins += RosterCalculations2.TotalMinutesForDepartments(Roster.Days(StartDate.AddDays(iDay)), DepartmentFilter, UseBrk, InsertBrkWhenLongerThan, BrkMins)
        Next
        Return iMins
    End Function

    ''' <summary>
    ''' Gets minutes rostered for Roles in a Department for the Staff Member
    ''' </summary>
    ''' <param name="StaffCode">The Staff Code to filter</param>
    ''' <param name="DepartmentFilter">The department to filter, blank will filter all departments</param>
    ''' <param name="RolesToInclude">Used to filter out Roles. A blank listing will include all in totals</param>
    ''' <returns>Total minutes rostered for the staff member for the department, when optional filters are applied</returns>
    ''' <remarks></remarks>
    Function MinutesRosteredForStaffMemberInDepartment(ByVal Roster As Roster, ByVal StartDate As Date, ByVal StaffCode As String,
                                                       ByVal DepartmentFilter As String, ByVal RolesToInclude As List(Of String), ByVal UseBrk As Boolean, ByVal InsertBrkWhenLongerThan As Integer, ByVal BrkMins As Integer) As Long
        Dim iMins As Long = 0
        For iDay As Integer = 0 To 13
            ' In VB, comparing a Nothing string with an empty string is also True, so a Nothing
            ' filter counts every department as well.
            If DepartmentFilter = "" Then
                iMins += RosterCalculations2.MinutesRosteredForNamedStaff(Roster.Days(StartDate.AddDays(iDay)), StaffCode, RolesToInclude, UseBrk, InsertBrkWhenLongerThan, BrkMins)
            Else
                iMins += RosterCalculations2.MinutesRosteredForStaffAndRole(Roster.Days(StartDate.AddDays(iDay)), StaffCode, DepartmentFilter, RolesToInclude, UseBrk, InsertBrkWhenLongerThan, BrkMins)
            End If
        Next
        Return iMins
    End Function

    Function MinutesRosteredForStaffMemberInDepartment(ByVal Roster As Roster, ByVal StartDate As Date, ByVal StaffCode As String,
                                                       ByVal DepartmentFilter As List(Of String), ByVal RolesToInclude As List(Of String), ByVal UseBrk As Boolean, ByVal InsertBrkWhenLongerThan As Integer, ByVal BrkMins As Integer) As Long
        Dim iMins As Long = 0
        For iDay As Integer = 0 To 13
            ' An empty list means all departments; otherwise the per-day total is limited to the
            ' listed departments and the roles in RolesToInclude.
            If DepartmentFilter.Count = 0 Then
                iMins += RosterCalculations2.MinutesRosteredForNamedStaff(Roster.Days(StartDate.AddDays(iDay)), StaffCode, RolesToInclude, UseBrk, InsertBrkWhenLongerThan, BrkMins)
            Else
                iMins += RosterCalculations2.MinutesRosteredForStaffByRoles(Roster.Days(StartDate.AddDays(iDay)), StaffCode, DepartmentFilter, RolesToInclude, UseBrk, InsertBrkWhenLongerThan, BrkMins)
            End If
        Next
        Return iMins
    End Function

#End Region

#End Region

    ''' <summary>
    ''' DayCnt is inclusive, so passing 13 checks 14 days counted from the roster's own StartDate.
    ''' Only the shift found by IndexOfShiftByStaff is examined on each day, and the method returns
    ''' True at the first split whose department is in the list.
    ''' </summary>
    Function StaffCodeRosteredInDepartment(SiteRoster As Roster, DayCnt As Integer, ByVal StaffCode As String, Departments As List(Of String)) As Boolean

        For iDay As Integer = 0 To DayCnt
            Dim dayDate As Date = SiteRoster.StartDate.AddDays(iDay)
            Dim iShift As Integer = RosterCalculations2.IndexOfShiftByStaff(SiteRoster.Days(dayDate), StaffCode)
            ' A result of -1 means the staff member has no shift that day.
            If Not iShift = -1 Then
                For iSplit As Integer = 0 To SiteRoster.Days(dayDate).Shifts(iShift).Splits.Count - 1
                    If Departments.Contains(SiteRoster.Days(dayDate).Shifts(iShift).Splits(iSplit).Department) Then
                        Return True
                    End If
                Next
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Returns True at the first day of the fortnight with notes that are not blank after trimming.
    ''' </summary>
    Function ContainsDailyNotes(UseRoster As Roster, Departments As List(Of String), SeparateNotesByDepartment As Boolean) As Boolean
        Dim newDay As Date = UseRoster.StartDate
        For iDay As Integer = 0 To 13
            Dim newDayNextDay As Date = newDay.AddDays(iDay)
            If SeparateNotesByDepartment = True Then
                For i As Integer = 0 To Departments.Count - 1
                    ' Looks each listed department up directly, with no Nothing check, so every
                    ' department must have a DepartmentInfo entry on each day.
                    If Not UseRoster.Days(newDayNextDay).DepartmentInfo(Departments(i)).Notes.Trim = "" Then Return True
                Next
            Else
                ' The shared entry looked up with an empty key may be missing, so it is checked
                ' for Nothing before its notes are read.
                If Not UseRoster.Days(newDayNextDay).DepartmentInfo("") Is Nothing Then
                    If Not UseRoster.Days(newDayNextDay).DepartmentInfo("").Notes.Trim = "" Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds a RosterRequest for the site and start date and runs FetchRosterAudit through
    ''' DoProcess on the given form. A Nothing result returns False with no message. A result with
    ''' IsEnabled False shows its Text in a message box titled with the assembly name, then returns
    ''' False. outAuditList is only assigned on success.
    ''' </summary>
    Function GetAudit(ByVal Form As Form, ByVal SiteName As String, ByVal StartDate As Date, ByRef outAuditList As ObsaTo.Core.AuditList,
                      Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim cr As New RosterRequest
        cr.Title = SiteName
        cr.StartDate = StartDate
        cr.CoreRef = _comodMain.BridaToAPIv2_0
        Dim crResult As ProcessResult = CType(_comodLockForm.DoProcess(Form, AddressOf FetchRosterAudit, cr, "", "", False, ReEnableControlsOnSuccess, False), ProcessResult)
        If crResult Is Nothing Then
            Return False
        ElseIf crResult.IsEnabled = False Then
            MessageBox.Show(Form, crResult.Text, My.Application.Info.AssemblyName)
            Return False
        End If

        outAuditList = crResult.Audits
        Return True
    End Function

    ''' <summary>
    ''' Works like GetAudit but sends no start date, runs FetchRosters, and assigns outRosterList
    ''' only on success.
    ''' </summary>
    Function List(ByVal Form As Form, ByVal SiteName As String, ByRef outRosterList As ObsaTo.Core.RosterList,
                  Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim cr As New RosterRequest
        cr.Title = SiteName
        cr.CoreRef = _comodMain.BridaToAPIv2_0
        Dim crResult As ProcessResult = CType(_comodLockForm.DoProcess(Form, AddressOf FetchRosters, cr, "", "", False, ReEnableControlsOnSuccess, False), ProcessResult)
        If crResult Is Nothing Then
            Return False
        ElseIf crResult.IsEnabled = False Then
            MessageBox.Show(Form, crResult.Text, My.Application.Info.AssemblyName)
            Return False
        End If

        outRosterList = crResult.Rosters
        Return True
    End Function

End Module


End Namespace
