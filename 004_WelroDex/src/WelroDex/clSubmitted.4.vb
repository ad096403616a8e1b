' Extends the partial clSubmitted class with per-day wage and minute totals over a fortnight of
' roster rows. It also merges paid splits from another submission, tracks per-day department
' confirmations and notes, corrects adjustments, and keeps per-staff wage rate and termination
' lists. The totals walk Rows, look each staff code up in a supplied clStaff list, filter through
' CanViewStaffEntry for the session username, and hand the arithmetic to each row's day object
' with the shared Columns list. Days are indexed 0 to 13 throughout.
Imports WelroDex.Cloud.Session
Imports RosterRules2

Namespace WelroDex
Partial Public Class clSubmitted

    ''' <summary>
    ''' Sums one department's wage for the day; rows whose staff code is absent from stfUse are
    ''' skipped, and the rest are kept only when CanViewStaffEntry returns False for the session
    ''' user.
    ''' </summary>
    Public Function DayWage(stfUse As clStaff, ForDepartment As String, DayIndex As Integer, IncludeRoles As Boolean, siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim TotalWage As Single = 0
        Dim i As Integer, sti As Integer
        ' A DayIndex of 14 or more yields 0; negative values are not caught.
        If DayIndex < 14 Then
            For i = 0 To Rows.Count - 1
                sti = stfUse.IndexOf(Rows(i).StaffCode, True)
                If sti <> -1 AndAlso Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, stfUse(sti), False, False) Then
                    ' Format turns each row's wage into a two-decimal string that converts back on
                    ' addition, so rows are rounded before summing, e.g. 10.456 and 2.004 add as
                    ' 10.46 + 2.00 = 12.46.
                    TotalWage += Format(Rows(i).Days(DayIndex).TotalWage(ForDepartment, Columns, siteCustomisedAward, IncludeRoles), "#0.00")
                End If
            Next
        End If
        Return TotalWage
    End Function
    ''' <summary>
    ''' Same as above, but the day object totals every listed department.
    ''' </summary>
    Public Function DayWage(stfUse As clStaff, ForDepartments As List(Of String), DayIndex As Integer, IncludeRoles As Boolean, siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim TotalWage As Single = 0
        Dim i As Integer, sti As Integer
        If DayIndex < 14 Then
            For i = 0 To Rows.Count - 1
                sti = stfUse.IndexOf(Rows(i).StaffCode, True)
                If sti <> -1 AndAlso Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, stfUse(sti), False, False) Then
                    TotalWage += Format(Rows(i).Days(DayIndex).TotalWage(ForDepartments, Columns, siteCustomisedAward, IncludeRoles), "#0.00")
                End If
            Next
        End If
        Return TotalWage
    End Function
    ''' <summary>
    ''' Mirrors DayWage with leave excluded and no role flag.
    ''' </summary>
    Public Function DayWageExcludingLeave(stfUse As clStaff, ForDepartment As String, DayIndex As Integer, siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim TotalWage As Single = 0
        Dim i As Integer, sti As Integer
        If DayIndex < 14 Then
            For i = 0 To Rows.Count - 1
                sti = stfUse.IndexOf(Rows(i).StaffCode, True)
                If sti <> -1 AndAlso Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, stfUse(sti), False, False) Then
                    TotalWage += Format(Rows(i).Days(DayIndex).TotalWageExcludingLeave(ForDepartment, Columns, siteCustomisedAward), "#0.00")
                End If
            Next
        End If
        Return TotalWage
    End Function
    Public Function DayWageExcludingLeave(stfUse As clStaff, ForDepartments As List(Of String), DayIndex As Integer, siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim TotalWage As Single = 0
        Dim i As Integer, sti As Integer
        If DayIndex < 14 Then
            For i = 0 To Rows.Count - 1
                sti = stfUse.IndexOf(Rows(i).StaffCode, True)
                If sti <> -1 AndAlso Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, stfUse(sti), False, False) Then
                    TotalWage += Format(Rows(i).Days(DayIndex).TotalWageExcludingLeave(ForDepartments, Columns, siteCustomisedAward), "#0.00")
                End If
            Next
        End If
        Return TotalWage
    End Function
    ''' <summary>
    ''' Totals minutes booked against one role column for the department, with the same lookup and
    ''' view check as the wage totals.
    ''' </summary>
    Public Function RoleMinutes(stfUse As clStaff, ForDepartment As String, DayIndex As Integer, RoleName As String) As Single
        Dim TotalMinutes As Single = 0
        Dim RoleIndex, i, sti As Integer
        ' An unknown role name gives 0, since its column position is needed to read split minutes.
        RoleIndex = Columns.IndexOf(RoleName)
        If RoleIndex = -1 Then Return TotalMinutes
        ' There is no DayIndex bound check here, so callers must pass an index valid for Days.
        For i = 0 To Rows.Count - 1
            sti = stfUse.IndexOf(Rows(i).StaffCode, True)
            If sti <> -1 AndAlso Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, stfUse(sti), False, False) Then
                TotalMinutes += Rows(i).Days(DayIndex).GetSplitColumnMinutes(RoleIndex, ForDepartment)
            End If
        Next
        Return TotalMinutes
    End Function
    ''' <summary>
    ''' The day object resolves the role name against Columns; no per-row rounding or DayIndex bound
    ''' applies.
    ''' </summary>
    Public Function RoleWage(stfUse As clStaff, ForDepartment As String, DayIndex As Integer, RoleName As String, siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim TotalWage As Single = 0
        Dim i, sti As Integer
        For i = 0 To Rows.Count - 1
            sti = stfUse.IndexOf(Rows(i).StaffCode, True)
            If sti <> -1 AndAlso Not StaffRosterHelpers.CanViewStaffEntry(modSession.Username, stfUse(sti), False, False) Then
                TotalWage += Rows(i).Days(DayIndex).RoleWage(ForDepartment, RoleName, Columns, siteCustomisedAward)
            End If
        Next
        Return TotalWage
    End Function

    ''' <summary>
    ''' Copies the paid splits of every row in WithTS into the matching row of this submission, for each of the 14 days.
    ''' </summary>
    Public Sub CombinePaidSplitsFor4WeeklyOr8WeeklyOT(WithTS As clSubmitted)
        Dim rwi, ci, Splitsi As Integer
        Dim twPaidSplit As clPaidSplit
        Dim srRow As clRow
        For rwi = 0 To WithTS.Rows.Count - 1
            ' AddIfNew supplies the target row by staff code and payroll flag.
            srRow = Rows.AddIfNew(WithTS.Rows(rwi).StaffCode, WithTS.Rows(rwi).IsNonPayrollEntry)
            For ci = 0 To 13
                For Splitsi = 0 To WithTS.Rows(rwi).Days(ci).PaidSplits.Count - 1
                    twPaidSplit = WithTS.Rows(rwi).Days(ci).PaidSplits(Splitsi)
                    ' Each split is rebuilt as a new clPaidSplit and appended to the splits the
                    ' target day already holds, so merging the same submission twice duplicates
                    ' them.
                    srRow.Days(ci).PaidSplits.Add(New clPaidSplit(twPaidSplit.Span, twPaidSplit.RoleType, twPaidSplit.Department, twPaidSplit.AllowanceName, twPaidSplit.IsOT, twPaidSplit.IsPH, twPaidSplit.optAllow))
                    twPaidSplit = Nothing
                Next
            Next
        Next
    End Sub

    Public Property DayIsConfirmedForDepartment(DayIndex As Integer, Department As String) As Boolean
        Get
            ' Pads the backing list to 14 days, so even a read can grow rawDeptsConfirmed.
            While rawDeptsConfirmed.Count < 14
                rawDeptsConfirmed.Add(New List(Of String))
            End While
            Return rawDeptsConfirmed(DayIndex).Contains(Department)
        End Get
        Set(value As Boolean)
            Dim di As Integer
            While rawDeptsConfirmed.Count < 14
                rawDeptsConfirmed.Add(New List(Of String))
            End While
            If value = True Then
                ' Setting True adds the department once, avoiding duplicates.
                If rawDeptsConfirmed(DayIndex).Contains(Department) = False Then rawDeptsConfirmed(DayIndex).Add(Department)
            Else
                ' Walks backwards so RemoveAt does not shift unvisited entries, removing every
                ' copy of the name.
                For di = rawDeptsConfirmed(DayIndex).Count - 1 To 0 Step -1
                    If rawDeptsConfirmed(DayIndex)(di) = Department Then rawDeptsConfirmed(DayIndex).RemoveAt(di)
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True on the first non-blank note, checking each day's general note before its
    ''' department notes; whitespace-only text counts as empty.
    ''' </summary>
    Public Function ContainsDailyNotes() As Boolean
        Dim ContainsDailyNote As Boolean = False
        Dim i, ni As Integer
        For i = 0 To 13
            If DayNotes(i) IsNot Nothing AndAlso DayNotes(i).Trim <> "" Then
                ContainsDailyNote = True
                Return ContainsDailyNote
            End If
            ' Department notes may cover fewer than 14 days; missing days are skipped.
            If rawDeptNotes IsNot Nothing AndAlso rawDeptNotes.Count > i Then
                For ni = 0 To rawDeptNotes(i).Count - 1
                    If Trim(rawDeptNotes(i)(ni).Notes) <> "" Then
                        ContainsDailyNote = True
                        Return ContainsDailyNote
                    End If
                Next
            End If
        Next
        ContainsDailyNote = False
        Return ContainsDailyNote
    End Function

    ''' <summary>
    ''' Raises any adjustment that would push a column's hours below zero in 0.01 steps, returning
    ''' True if one changed.
    ''' </summary>
    Public Function ValidateAdjustments() As Boolean
        Dim ri, ci As Integer
        Dim ReturnValue As Boolean = False
        For ri = 0 To Rows.Count - 1
            For ci = 0 To Columns.Count - 1
                If Rows(ri).Adjustments(ci) <> 0 Then
                    ' For example 90 minutes gives 1.50 hours; an adjustment of -2 sums to -0.50,
                    ' so the loop raises it about 50 times to reach -1.50.
                    If Math.Round(Rows(ri).GetSplitColumnMinutes(ci) / 60, 2) + Math.Round(Rows(ri).Adjustments(ci), 2) < 0 Then
                        While Math.Round(Rows(ri).GetSplitColumnMinutes(ci) / 60, 2) + Rows(ri).Adjustments(ci) < 0
                            Rows(ri).Adjustments(ci) += 0.01
                        End While
                        ReturnValue = True
                    End If
                End If
            Next
        Next
        Return ReturnValue
    End Function

#Region "AltRates"

    ''' <summary>
    ''' Keeps one clWageRate per staff code: an existing entry gets another detail, otherwise a new
    ''' entry is appended.
    ''' </summary>
    Public Sub AddWageRate(StaffCode As String, NewRate As Single, ChangedSinceLastTimesheet As Boolean, AltHourlyRatesByStaffMember As List(Of clStaff.clAltRate), Email As String, EmailChanged As Boolean)
        Dim NewWageRate As clWageRate
        For i = 0 To WageRates.Count - 1
            If WageRates(i).StaffCode = StaffCode Then
                WageRates(i).AddDetail(NewRate, ChangedSinceLastTimesheet, AltHourlyRatesByStaffMember, Email, EmailChanged)
                Exit Sub
            End If
        Next
        NewWageRate = New clWageRate
        NewWageRate.StaffCode = StaffCode
        NewWageRate.AddDetail(NewRate, ChangedSinceLastTimesheet, AltHourlyRatesByStaffMember, Email, EmailChanged)
        WageRates.Add(NewWageRate)
    End Sub
    Public Function GetWageRate(StaffCode As String) As Single
        For i = 0 To WageRates.Count - 1
            If WageRates(i).StaffCode = StaffCode Then Return WageRates(i).BaseHourlyRate
        Next
        ' Return Nothing in a Single function yields 0, so an unknown staff code looks like a zero
        ' base rate.
        Return Nothing
    End Function
    Public Function GetAltWageRate(StaffCode As String, ColumnName As String) As Single
        For i = 0 To WageRates.Count - 1
            ' Uses clWageRate's indexer by column name; no match returns 0.
            If WageRates(i).StaffCode = StaffCode Then Return WageRates(i)(ColumnName)
        Next
        Return Nothing
    End Function

#End Region


#Region "Terminations"

    ''' <summary>
    ''' Keeps one termination per staff code added here; a repeat call overwrites the date.
    ''' </summary>
    Public Sub AddTermination(StaffCode As String, TerminationDate As Date)
        Dim NewTerm As clTerm, i As Integer
        For i = 0 To Terminations.Count - 1
            If Terminations(i).StaffCode = StaffCode Then
                Terminations(i).TermDate = TerminationDate
                Exit Sub
            End If
        Next
        NewTerm = New clTerm
        NewTerm.StaffCode = StaffCode
        NewTerm.TermDate = TerminationDate
        Terminations.Add(NewTerm)
    End Sub

#End Region

End Class
End Namespace
