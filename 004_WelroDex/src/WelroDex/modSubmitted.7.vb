' Moves paid minutes into pay columns for one row of a submitted timesheet, across its fourteen
' day slots. SpreadMinutesAcrossDepartment shares a day total among one department's splits.
' ApplyCalcToDay fills a column from another column or from split spans, and ApplyOptAllowances
' writes allowance units into the columns named by a role's rules. BuildDeptMinuteSpread turns an
' hours figure into daily minutes and then divides each day between departments. The methods that
' change the timesheet write into each split's SplitColumnMinutes by column index, so every index
' used must be a position in useSubmit.Columns.
Option Explicit On
Option Strict On

Imports AllowanceHelpers

Namespace WelroDex
Partial Public Module modSubmitted
    ''' <summary>
    ''' Adds DayTotal to column ColIndex of the splits whose Department equals uFrom, in proportion
    ''' to each split's Span.Minutes. It returns False and changes nothing when those splits hold no
    ''' minutes, which also keeps the division below from dividing by zero.
    ''' </summary>
    Private Function SpreadMinutesAcrossDepartment(ByRef Splits As List(Of clSubmitted.clPaidSplit), uFrom As String, ColIndex As Integer, DayTotal As Single) As Boolean
        Dim TotalToMove As Integer
        Dim FromDeptCount As Integer
        Dim multFactor As Single
        Dim movedSoFar As Single
        Dim matchCount As Integer
        Dim moveMins As Single

        TotalToMove = 0
        FromDeptCount = 0
        For cnt As Integer = 0 To Splits.Count - 1
            If Splits(cnt).Department = uFrom Then
                TotalToMove = TotalToMove + Splits(cnt).Span.Minutes
                FromDeptCount = FromDeptCount + 1
            End If
        Next
        If TotalToMove = 0 Then Return False

        '
        ' Allocate DayTotal over the splits of this department in proportion to the
        ' minutes of each split; the last split takes whatever is left over.
        '
        multFactor = DayTotal / TotalToMove
        movedSoFar = 0
        matchCount = 0
        For cnt As Integer = 0 To Splits.Count - 1
            If Splits(cnt).Department = uFrom Then
                matchCount = matchCount + 1
                ' Example: two matching splits of 120 and 60 minutes with DayTotal 90 give
                ' multFactor 0.5. The first split gets 60, and the last gets 90 - 60 = 30, so
                ' rounding in Single never loses or adds minutes.
                If matchCount <> FromDeptCount Then
                    moveMins = Splits(cnt).Span.Minutes * multFactor
                    ' The amount is added to rawMinsNoSpan rather than replacing it, so repeated
                    ' calls for the same column accumulate.
                    Splits(cnt).SplitColumnMinutes(ColIndex).rawMinsNoSpan += moveMins
                    movedSoFar += moveMins
                Else
                    Splits(cnt).SplitColumnMinutes(ColIndex).rawMinsNoSpan += DayTotal - movedSoFar
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Applies one calculation to column ColIndex on every one of the fourteen days of the row.
    ''' </summary>
    Private Sub ApplyCalcToDay(useSubmit As clSubmitted, RowIndex As Integer, grpUse As clGroups.clGroup, ColNames As List(Of String), Department As String, calc As clGroups.clCalc, ColIndex As Integer)
        For dayIdx As Integer = 0 To 13
            With useSubmit.Rows(RowIndex).Days(dayIdx)
                Select Case calc.Type
                    Case modEnums.enmCalcType.Set_to_be_the_same_as_column
                        Dim sourceCol As Integer = -1
                        If calc.Cols IsNot Nothing AndAlso calc.Cols.Count > 0 Then
                            ' The source column is looked up by the name of the first entry in
                            ' calc.Cols. If there is no entry or no match, the day is left
                            ' unchanged.
                            sourceCol = useSubmit.Columns.IndexOf(calc.Cols(0))
                        End If
                        If sourceCol <> -1 Then
                            ' A calculated source column keeps its values as spans on every split,
                            ' so those spans are copied split by split. A manual column keeps its
                            ' value only in rawMinsNoSpan of the first split.
                            If Not useSubmit.Columns(sourceCol).IsManual Then
                                For cnt As Integer = 0 To .PaidSplits.Count - 1
                                    .PaidSplits(cnt).SplitColumnMinutes(ColIndex).rawSpans.AddRange(_comodMain.Clone(.PaidSplits(cnt).SplitColumnMinutes(sourceCol).rawSpans))
                                Next
                            Else
                                If .PaidSplits.Count = 0 Then
                                    ' A day with no splits gets a zero-length split in the given
                                    ' department, so the manual value has a split to sit on.
                                    .PaidSplits.Add(New clSubmitted.clPaidSplit(New clPeriod(0, 0, 0, 0), "", Department, "", False, False, Nothing))
                                    .PaidSplits(0).SplitColumnMinutes(ColIndex).rawMinsNoSpan = 0
                                End If
                                .PaidSplits(0).SplitColumnMinutes(ColIndex).rawMinsNoSpan = .PaidSplits(0).SplitColumnMinutes(sourceCol).rawMinsNoSpan
                            End If
                        End If
                    Case modEnums.enmCalcType.Set_to_be_all_hours_excluding_overtime
                        For cnt As Integer = 0 To .PaidSplits.Count - 1
                            ' This case skips overtime splits; the next case is the same except
                            ' that it keeps them.
                            If Not .PaidSplits(cnt).IsOT Then
                                Dim roleCol As Integer = useSubmit.Columns.IndexOf(.PaidSplits(cnt).RoleType)
                                ' A split counts when its RoleType is not a column at all, or when
                                ' its role column is included in the hours total.
                                If roleCol = -1 OrElse useSubmit.Columns(roleCol).InclInHrsTot Then
                                    .PaidSplits(cnt).SplitColumnMinutes(ColIndex).rawSpans.Add(_comodMain.Clone(.PaidSplits(cnt).Span))
                                End If
                            End If
                        Next
                    Case modEnums.enmCalcType.Set_to_be_all_hours_including_overtime
                        For cnt As Integer = 0 To .PaidSplits.Count - 1
                            Dim roleCol As Integer = useSubmit.Columns.IndexOf(.PaidSplits(cnt).RoleType)
                            If roleCol = -1 OrElse useSubmit.Columns(roleCol).InclInHrsTot Then
                                .PaidSplits(cnt).SplitColumnMinutes(ColIndex).rawSpans.Add(_comodMain.Clone(.PaidSplits(cnt).Span))
                            End If
                        Next
                    Case modEnums.enmCalcType.Use_Units_From_Supplied_Opt_Allowance_For_role
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Returns daily minute series for Hours, split by department. With no row, the result is a
    ''' single untitled series spread evenly over 14 days, or over 7 days when isWeekly.
    ''' </summary>
    Private Function BuildDeptMinuteSpread(row As clPaySpread.clRow, Hours As Single, HoursArePerWeek As Boolean, NotInRoleOnly As Boolean, ExceptRoles As List(Of String), ExtraRoles As List(Of String), isWeekly As Boolean) As List(Of LabelledSeries)
        Dim totalMins As Single = Hours * 60
        Dim dayMins(13) As Single
        If HoursArePerWeek AndAlso Not isWeekly Then
            ' Per-week hours cover two weeks in a fortnightly timesheet, so 37.5 hours become 4500
            ' minutes.
            totalMins *= 2
        End If
        Dim spreadMins As Single = totalMins
        Dim numDays As Integer = CInt(IIf(Not isWeekly, 14, 7))
        Dim useEvenSpread As Boolean = False
        Dim useRoleMins As Boolean = False
        Dim allRoles As New List(Of String)
        If ExceptRoles IsNot Nothing Then
            allRoles.AddRange(ExceptRoles)
        End If
        Dim hasExceptRoles As Boolean = ExceptRoles IsNot Nothing
        If ExceptRoles Is Nothing Then
            ExceptRoles = New List(Of String)
        End If
        allRoles.AddRange(ExtraRoles)
        Dim otherRoles As List(Of String) = _comodMain.Clone(allRoles)
        If ExceptRoles IsNot Nothing Then
            For cnt As Integer = otherRoles.Count - 1 To 0 Step -1
                If ExceptRoles.Contains(otherRoles(cnt)) Then
                    otherRoles.RemoveAt(cnt)
                End If
            Next
        End If
        If row IsNot Nothing Then
            ' With except roles or NotInRoleOnly, days are weighted by minutes outside any role,
            ' falling back to role minutes when there are none. Either way,
            ' RoleMinutesExcept(ExceptRoles) is taken off the target total.
            If hasExceptRoles OrElse NotInRoleOnly Then
                spreadMins = row.MinutesNotInARole()
                numDays = row.DaysWithAtLeastOneSplitNotInARole()
                If spreadMins = 0 Then
                    useRoleMins = True
                    spreadMins = row.MinutesInARole()
                    numDays = row.DaysInARole()
                End If
                totalMins -= row.RoleMinutesExcept(ExceptRoles)
            Else
                spreadMins = row.Minutes()
                numDays = row.DaysWorked()
            End If
            ' If no day qualifies, the total is spread evenly over all days instead.
            If numDays = 0 Then
                useEvenSpread = True
                numDays = CInt(IIf(Not isWeekly, 14, 7))
            End If
        End If

        Dim factor As Single = 0
        If spreadMins = 0 Then
            factor = 1
        Else
            ' factor scales each day's weighting minutes so that the weighted days add up to
            ' totalMins.
            factor = totalMins / spreadMins
        End If
        Dim allocated As Single = 0
        Dim daysDone As Integer = 0
        For dayIdx As Integer = 0 To CInt(IIf(Not isWeekly, 13, 6))
            Dim dayValue As Single = 0
            If row Is Nothing OrElse useEvenSpread Then
                dayValue = totalMins / numDays
            ElseIf useRoleMins Then
                dayValue = row.Days(dayIdx).MinutesInARole() * factor
            Else
                dayValue = row.Days(dayIdx).MinutesNotInARole() * factor
            End If
            If dayValue > 0 Then
                ' Rounds the day to hundredths of an hour. For example, 100 minutes is 1.6667
                ' hours, which rounds to 1.67, and 1.67 × 60 gives 100.2 minutes.
                dayValue = CSng(CInt(Math.Round(dayValue / 60, 2, MidpointRounding.AwayFromZero) * 100) / 100 * 60)
                daysDone = daysDone + 1
                ' The numDays-th day with a positive value takes the remainder. For example, 300
                ' minutes over three days gives 100.2, 100.2 and then 300 - 200.4 = 99.6.
                If daysDone = numDays Then
                    ' the last day takes whatever is left so the total adds up exactly
                    dayMins(dayIdx) = CSng(Math.Round(totalMins - allocated, 2, MidpointRounding.AwayFromZero))
                    Exit For
                End If
                allocated += dayValue
                dayMins(dayIdx) = dayValue
            End If
        Next

        Dim result As New List(Of LabelledSeries)
        If row Is Nothing Then
            Dim series As New LabelledSeries
            series.Title = ""
            result.Add(series)
        End If
        For dayIdx As Integer = 0 To 13
            If row Is Nothing Then
                result(0).Values(dayIdx) = dayMins(dayIdx)
            Else
                Dim dayTotal As Integer = 0
                ' dayTotal is read back after this call. Each department then gets dayMins in
                ' proportion to its share: 180 of 240 minutes with dayMins 480 gives that
                ' department 360.
                Dim deptMins As List(Of clPaySpread.clRow.DeptMins) = row.GetAllDeptMins(dayIdx, dayTotal)
                If dayTotal = 0 Then
                    If result.Count = 0 Then
                        Dim emptySeries As New LabelledSeries
                        emptySeries.Title = ""
                        result.Add(emptySeries)
                    End If
                    ' A day with no department minutes writes its value to the first series in the
                    ' list.
                    result(0).Values(dayIdx) = dayMins(dayIdx)
                Else
                    For cnt As Integer = 0 To deptMins.Count - 1
                        Dim found As Boolean = False
                        For idx As Integer = 0 To result.Count - 1
                            If result(idx).Title = deptMins(cnt).Department Then
                                found = True
                                If dayTotal <= 0 Then
                                    Exit For
                                End If
                                result(idx).Values(dayIdx) = CSng(deptMins(cnt).Minutes / dayTotal) * dayMins(dayIdx)
                                Exit For
                            End If
                        Next
                        If Not found AndAlso dayTotal > 0 Then
                            Dim deptSeries As New LabelledSeries
                            deptSeries.Title = deptMins(cnt).Department
                            ' A department first seen on this day gets a new series titled with
                            ' its name. Its other days keep whatever LabelledSeries holds by
                            ' default.
                            deptSeries.Values(dayIdx) = CSng(deptMins(cnt).Minutes / dayTotal) * dayMins(dayIdx)
                            result.Add(deptSeries)
                        End If
                    Next
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' For each paid split carrying optional allowances, writes the allowance units into every
    ''' column named by the applicable rules of the allowance's role.
    ''' </summary>
    Private Sub ApplyOptAllowances(ByRef useSubmit As clSubmitted, RowIndex As Integer, Roles As List(Of clGroups.clRole))
        Dim allowances As List(Of clOptAllowance) = useSubmit.OptAllow
        For dayIdx As Integer = 0 To 13
            With useSubmit.Rows(RowIndex).Days(dayIdx)
                For cnt As Integer = 0 To .PaidSplits.Count - 1
                    Dim paidSplit As clSubmitted.clPaidSplit = .PaidSplits(cnt)
                    If paidSplit.optAllow IsNot Nothing AndAlso paidSplit.optAllow.Count > 0 Then
                        For allowCnt As Integer = 0 To paidSplit.optAllow.Count - 1
                            Dim optId As Long = paidSplit.optAllow(allowCnt).OptId
                            ' Allowances whose id is not in the timesheet's OptAllow list are
                            ' skipped. So are allowances whose Role matches no entry in Roles; the
                            ' first role with that name is used.
                            Dim allowIdx As Integer = AllowanceUtils.IndexOfApiId(allowances, optId)
                            If allowIdx >= 0 Then
                                Dim allow As clOptAllowance = allowances(allowIdx)
                                Dim role As clGroups.clRole = Nothing
                                For roleCnt As Integer = 0 To Roles.Count - 1
                                    If Roles(roleCnt).Name = allow.Role Then
                                        role = Roles(roleCnt)
                                        Exit For
                                    End If
                                Next
                                If role IsNot Nothing Then
                                    ' NADays is indexed from Monday, so the timesheet day index is
                                    ' converted using the configured starting weekday before the
                                    ' rule is checked.
                                    Dim mondayDayIdx As Integer = _comodMain.ConvertDayIndexToMondayBasedDayIndex(_comodFiles.GarviDex.StartingWeekDayIndex, dayIdx)
                                    Dim rules As List(Of clGroups.clRule) = role.Rules
                                    For ruleCnt As Integer = 0 To rules.Count - 1
                                        ' A rule applies when its NADays entry for that weekday is
                                        ' False. Rules with no NADays are skipped.
                                        If rules(ruleCnt).NADays IsNot Nothing AndAlso Not rules(ruleCnt).NADays(mondayDayIdx) Then
                                            Dim colIdx As Integer = useSubmit.Columns.IndexOf(rules(ruleCnt).Col)
                                            If colIdx <> -1 Then
                                                paidSplit.SplitColumnMinutes(colIdx).rawSpans.Add(_comodMain.Clone(paidSplit.Span))
                                                Dim added As clPeriod = paidSplit.SplitColumnMinutes(colIdx).rawSpans(paidSplit.SplitColumnMinutes(colIdx).rawSpans.Count - 1)
                                                ' The added span has its start and end set to time
                                                ' zero, so it carries no clock time and the units
                                                ' live only in rawMinsNoSpan.
                                                added.StartTime = New clTime(0)
                                                added.EndTime = New clTime(0)
                                                Dim units As Single = CSng(paidSplit.optAllow(allowCnt).Val)
                                                If allow.Ptype = clOptAllowance.AllowancePromptType.Number_Input Then
                                                    ' Number_Input values are multiplied by 60, so an
                                                    ' entered 2 is stored as 120.
                                                    units *= 60
                                                End If
                                                ' This assignment replaces any earlier value, so
                                                ' when two allowances on one split hit the same
                                                ' column, the later one wins.
                                                paidSplit.SplitColumnMinutes(colIdx).rawMinsNoSpan = units
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            End With
        Next
    End Sub

    ''' <summary>
    ''' Holds four timesheets together: the two-week, four-week and eight-week timesheets, plus
    ''' LastFourWeekTS.
    ''' </summary>
    Public Class EightFourTwoWeekBaseTS
        Public TwoWeekTS As clSubmitted
        Public FourWeekTS As clSubmitted
        Public EightWeekTS As clSubmitted
        Public LastFourWeekTS As clSubmitted
    End Class

    ''' <summary>
    ''' Pairs a site name with a public holiday set.
    ''' </summary>
    Private Class HolidayFilter
        Public Name As String
        Public PubHols As clPubHols

        Public Sub New()
        End Sub

        Public Sub New(SiteName As String, Hols As clPubHols)
            Name = SiteName
            ' Stores the result of _comodMain.Clone on Hols, not the Hols reference passed in.
            PubHols = _comodMain.Clone(Hols)
        End Sub
    End Class

End Module
End Namespace
