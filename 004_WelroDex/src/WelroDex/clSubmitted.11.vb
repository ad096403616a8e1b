' Turns a staff member's paid shifts into pay minutes, for a single timesheet row or for all rows.
' Both public entry points follow the same order: pick a pay group, prepare columns from it, run
' AllocateUsingRules, then meld adjacent splits and clear public-holiday and overtime flags. The
' chosen group is written back into PayGroups, so later calls can reuse it. AddAPaidSplit cuts a
' start-to-end span into paid splits, placing an auto-insert period or a break gap around its
' midpoint.
Imports System.Linq
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clSubmitted


    Public Sub AllocatePaidShiftsToPayMinutesForRow(
           Form As Form,
           ByVal SiteCode As String,
           ByVal stfUse As clStaff,
           ByVal StartDate As Date,
           ByVal FillOutDollarValues As Boolean,
           ByVal LastTimesheet As clSubmitted,
           ByVal RosterToUseForFixedHoursSpread As clRoster,
           ByVal TwoOrFourWeekBaseTS As modSubmitted.EightFourTwoWeekBaseTS,
           ByVal RowIndex As Integer,
           ByVal isWeekly As Boolean,
           ByVal siteCustomisedAward As CustomisedAward,
           Optional ByVal DoNotMeldReallocatedSplits As Boolean = False,
           Optional ByVal ReadLocalPubHolsForRealocation As Boolean = False,
           Optional bolUsePayGroupInTimesheet As Boolean = False)

        Dim UseGrp As clGroups.clPayGroup

        ' When the flag is off or PayGroups holds no groups, the group for StartDate is fetched
        ' from _comodFiles and stored in PayGroups; otherwise the stored group is kept.
        If bolUsePayGroupInTimesheet = False OrElse PayGroups.Groups.Count = 0 Then
            UseGrp = _comodFiles.Groups.Item(StartDate)
            PayGroups = UseGrp
        Else
            UseGrp = PayGroups
        End If
        ' Columns are set up from the chosen group before allocation runs.
        InitialiseColumns(UseGrp)

        ' comingFromRoster is always False here, and RowIndex goes through so only the given row
        ' is allocated.
        Call AllocateUsingRules(Form, SiteCode, stfUse, UseGrp, StartDate, LastTimesheet, RosterToUseForFixedHoursSpread, FillOutDollarValues, TwoOrFourWeekBaseTS, False, isWeekly, siteCustomisedAward, RowIndex, ReadLocalPubHolsForRealocation)
        MeldAdjacentSplitsAndClearPHAndOTFlags(DoNotMeldReallocatedSplits, RowIndex)


    End Sub


    Public Sub AllocateAllPaidShiftsToPayMinutes(Form As Form,
           ByVal SiteCode As String,
           ByVal stfUse As clStaff,
           ByVal StartDate As Date,
           ByVal FillOutDollarValues As Boolean,
           ByVal LastTimesheet As clSubmitted,
           ByVal RosterToUseForFixedHoursSpread As clRoster,
           ByVal TwoOrFourWeekBaseTS As modSubmitted.EightFourTwoWeekBaseTS,
           ByVal comingFromRoster As Boolean, ByVal isWeekly As Boolean, ByVal siteCustomisedAward As CustomisedAward,
           Optional bolUsePayGroupInTimesheet As Boolean = False)

        Dim UseGrp As clGroups.clPayGroup

        If bolUsePayGroupInTimesheet = False OrElse PayGroups.Groups.Count = 0 Then
            UseGrp = _comodFiles.Groups.Item(StartDate)
            PayGroups = UseGrp
        Else
            UseGrp = PayGroups
        End If
        InitialiseColumns(UseGrp)

        ' Passes -1 as the row index where the single-row version passes its RowIndex, and never
        ' reads local public holidays for reallocation.
        Call AllocateUsingRules(Form, SiteCode, stfUse, UseGrp, StartDate, LastTimesheet, RosterToUseForFixedHoursSpread, FillOutDollarValues, TwoOrFourWeekBaseTS, comingFromRoster, isWeekly, siteCustomisedAward, -1, False)
        MeldAdjacentSplitsAndClearPHAndOTFlags(False, -1)

    End Sub


    Private Sub AddAPaidSplit(
                              DayDet As clDay,
                              Department As String,
                              RoleType As String,
                              Pay As clGroups.clGroup,
                              StaffCode As String, ByRef PaidSplits As List(Of clPaidSplit),
                              StartTime As clTime, EndTime As clTime,
                              AllowanceName As String, optAllow As List(Of ObsaTo.Core.OptAllowance.Input))
        Dim AutoIns As New clGroups.clAutoIns

        ' A zero-length or reversed span adds no split.
        If EndTime > StartTime Then
            ' With no Pay group, the default clAutoIns from New is used.
            If Not Pay Is Nothing Then
                AutoIns = Pay.AutoIns
            End If
            If AutoIns.Use AndAlso ((EndTime - StartTime) > AutoIns.OverMins) Then
                ' The insert is centred. For a 480-minute shift with 30 insert minutes, (480-30)/2
                ' = 225, so the splits run 225, 30 and 225 minutes. CInt rounds halves to even, so
                ' 451/2 gives 226.
                Dim HalfWayMinsAutoIns As Integer = CInt(((EndTime - StartTime - AutoIns.Mins) / 2))
                Dim TimeWanted As clTime = AdjustTime(StartTime + HalfWayMinsAutoIns)
                PaidSplits.Add(New clPaidSplit(New clPeriod(StartTime, TimeWanted), RoleType, Department, AllowanceName, False, False, optAllow))
                ' If Type is empty, no insert split is added, and the insert minutes stay an
                ' unpaid gap between the two role splits.
                If AutoIns.Type <> "" Then PaidSplits.Add(New clPaidSplit(New clPeriod(TimeWanted, TimeWanted + AutoIns.Mins), AutoIns.Type, Department, AllowanceName, False, False, optAllow))
                PaidSplits.Add(New clPaidSplit(New clPeriod(TimeWanted + AutoIns.Mins, EndTime), RoleType, Department, AllowanceName, False, False, optAllow))
            ElseIf _comodFiles.SiteSettings.Breaks.Use AndAlso ((EndTime - StartTime) > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan) Then
                Dim HalfWayMinsBreak As Integer = CInt(((EndTime - StartTime - _comodFiles.SiteSettings.Breaks.InsertMinutes) / 2))
                Dim TimeWanted As clTime = AdjustTime(StartTime + HalfWayMinsBreak)

                PaidSplits.Add(New clPaidSplit(New clPeriod(StartTime, TimeWanted), RoleType, Department, AllowanceName, False, False, optAllow))
                ' The break minutes are skipped, so no split covers them.
                PaidSplits.Add(New clPaidSplit(New clPeriod(TimeWanted + _comodFiles.SiteSettings.Breaks.InsertMinutes, EndTime), RoleType, Department, AllowanceName, False, False, optAllow))
            Else
                PaidSplits.Add(New clPaidSplit(New clPeriod(StartTime, EndTime), RoleType, Department, AllowanceName, False, False, optAllow))
            End If
        End If

    End Sub

End Class
End Namespace
