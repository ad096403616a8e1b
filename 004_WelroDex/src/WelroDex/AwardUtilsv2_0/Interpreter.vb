' Builds award pay-column entries on one staff member's collated timesheet row across 14 days.
' ApplyCalcToRow turns a calculation rule into minutes in one of three ways: a fixed figure per
' day, a weekly, fortnightly or salaried total spread across departments, or the employee's manual
' per-day minutes. It writes them as MinsNoSpanTimes1000 values (minutes times 1000), either on
' the first split or across matching department splits through TryAddMinutesToSplits.
' AddColumnSpans instead copies time spans or manual values already on the splits into the target
' column. Both use GetOrCreateShift or existing shifts, so the collated row and the _timesheet
' field refer to the same shift objects.
Imports ObsaTo.Core
Imports WelroDex.PayGroupUtilsv2_0

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

    Partial Public Class Interpreter
        ''' <summary>
        ''' Timesheet being filled in. GetOrCreateShift adds new shifts to its Days and
        ''' AddColumnSpans reads its PayGroups, so it must be assigned before either method runs.
        ''' </summary>
        Dim _timesheet As Timesheet

        ''' <summary>
        ''' Adds the minutes that one Calc contributes to column ColIndex on each of the 14 days of
        ''' row. Daily kinds add directly per day. Weekly, fortnightly and salaried kinds first
        ''' build per-department, per-day minute scores in l_out and then place them on the day's
        ''' splits. StartDate locates the shift in _timesheet, while created splits take their date
        ''' from _timesheet.StartDate.
        ''' </summary>
        Private Sub ApplyCalcToRow(ByVal StartDate As Date, _
                                   ByVal s As StaffListItem, _
                                   ByRef row As CollatedTimesheetRow, _
                                   ByVal g As Group, _
                                   ByVal DayPaySpread As PaySpread.Row, _
                                   ByVal AutoIncludeRole As List(Of String), _
                                   ByVal ManualRoleIncludes As List(Of String), _
                                   ByVal DefaultDept As String, _
                                   ByVal Calc As Calc, _
                                   ByVal ColIndex As Integer, _
                                   ByVal isfortnightly As Boolean, _
                                   ByVal i_NoSpan As Boolean)
            ' scheduleToHours marks the "less roles" kinds, whose target is reduced by time
            ' already worked in roles, and sethrs marks the salaried kinds. minshrs is the target
            ' in hours: Calc.Figure unless the employee's FixedHours applies.
            Dim scheduleToHours As Boolean = False
            Dim sethrs As Boolean = False
            Dim minshrs As Single = Calc.Figure
            Select Case Calc.Type
                Case CalcType.Fixed_each_day_less_roles_at,
                    CalcType.Fixed_each_fortnight_less_roles_at,
                    CalcType.Fixed_each_week_less_roles_at
                    scheduleToHours = True
                Case CalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles,
                    CalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles
                    minshrs = s.FixedHours
                    scheduleToHours = True
                Case CalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles
                    ' FixedHours is treated as a weekly amount here, so it is doubled for a
                    ' fortnight; for example, 38 becomes 76.
                    minshrs = s.FixedHours * 2
                    scheduleToHours = True
                Case CalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles,
                    CalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles
                    minshrs = s.FixedHours
                Case CalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles
                    minshrs = s.FixedHours * 2
                Case CalcType.Salaried_fortnightly,
                    CalcType.Salaried_weekly
                    sethrs = True
                    ' Scales FixedHours to the period being spread. On a fortnightly sheet that
                    ' spans both weeks without a fortnightly roster, a fortnightly salary is
                    ' halved and a weekly one is kept. Otherwise a weekly salary is doubled when
                    ' spanning, and a fortnightly one is halved when not spanning. Example:
                    ' Salaried_fortnightly with FixedHours 76 and i_NoSpan set gives 38.
                    If isfortnightly AndAlso Not i_NoSpan AndAlso Not GetGarviDexSettings().FortnightlyRoster Then
                        If Calc.Type = CalcType.Salaried_fortnightly Then
                            minshrs = s.FixedHours / 2
                        Else
                            minshrs = s.FixedHours
                        End If
                    ElseIf Calc.Type = CalcType.Salaried_weekly AndAlso Not i_NoSpan Then
                        minshrs = s.FixedHours * 2
                    ElseIf Calc.Type = CalcType.Salaried_fortnightly AndAlso i_NoSpan Then
                        minshrs = s.FixedHours / 2
                    Else
                        minshrs = s.FixedHours
                    End If
            End Select

            ' The weekly flag is True only for the four per-week kinds, and manual role includes
            ' are passed only for salaried kinds. Daily kinds also get an l_out, but the day loop
            ' below reads it only for the weekly, fortnightly and salaried kinds.
            Dim l_out As List(Of DepartmentSpread) = SpreadMinutesByDepartment(DayPaySpread, minshrs, Calc.Type = CalcType.Fixed_each_week_plus_roles_at OrElse
                     Calc.Type = CalcType.Fixed_each_week_less_roles_at OrElse
                     Calc.Type = CalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles OrElse
                     Calc.Type = CalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles,
                     scheduleToHours, If(sethrs, ManualRoleIncludes, Nothing),
                     AutoIncludeRole, i_NoSpan)

            ' An employee with manual minutes bypasses the department spread, and all minutes go
            ' to one DepartmentSpread labelled DefaultDept.
            If s.UseManualMins Then
                l_out = New List(Of DepartmentSpread)
                Dim ff As New DepartmentSpread
                ff.Label = DefaultDept
                l_out.Add(ff)
                If scheduleToHours OrElse sethrs Then
                    Dim diff As Single = 0

                    ' A non-empty ManualRoleIncludes switches the deduction to
                    ' MinutesInARoleExcept, which leaves those roles out.
                    Dim bIncludeOnlyRoles = ManualRoleIncludes IsNot Nothing AndAlso ManualRoleIncludes.Count > 0

                    If DayPaySpread Is Nothing Then
                        ' With no pay spread there is nothing to deduct, so each day's manual
                        ' minutes are used as they stand. The day index is mapped through
                        ' ConvertDayIndexToMondayBasedDayIndex from the configured starting
                        ' weekday, and 7 is added for days of the second week.
                        For i = 0 To If(i_NoSpan, 6, 13)
                            Dim hours As Single = s.ManualMins(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, i) + If(i > 6, 7, 0))
                            l_out(0).Scores(i) = hours
                        Next
                    Else

                        For i = 0 To If(i_NoSpan, 6, 13)
                            Dim hours As Single = s.ManualMins(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, i) + If(i > 6, 7, 0))
                            Dim mins As Integer = 0
                            If bIncludeOnlyRoles Then
                                mins = DayPaySpread.Days(i).MinutesInARoleExcept(ManualRoleIncludes)
                            Else
                                mins = DayPaySpread.Days(i).MinutesInARole()
                            End If
                            ' A day's score cannot drop below zero; role minutes beyond the manual
                            ' amount collect in diff and are taken from other days below. Example:
                            ' manual 480 on days 0 and 1, with role minutes of 600 on day 0 and 0
                            ' on day 1, gives scores 0 and 480 and a diff of 120.
                            If mins > hours Then
                                diff += mins - hours
                                l_out(0).Scores(i) = 0
                            Else
                                l_out(0).Scores(i) = hours - mins
                            End If
                        Next

                    End If
                    If diff > 0 Then

                        ' The excess is removed from the latest days first, walking back until
                        ' diff is used up; in the example, day 1 drops from 480 to 360. Any excess
                        ' larger than all remaining scores is discarded.
                        For i = If(i_NoSpan, 6, 13) To 0 Step -1

                            If l_out(0).Scores(i) > 0 Then
                                If l_out(0).Scores(i) > diff Then
                                    l_out(0).Scores(i) -= diff
                                    diff = 0
                                Else
                                    diff -= l_out(0).Scores(i)
                                    l_out(0).Scores(i) = 0
                                End If
                            End If
                        Next
                    End If

                Else

                    ' Without a schedule or salary target, the manual minutes are copied
                    ' unchanged.
                    For i = 0 To If(i_NoSpan, 6, 13)
                        l_out(0).Scores(i) = s.ManualMins(ConvertDayIndexToMondayBasedDayIndex(GetGarviDexSettings().StartingWeekDayIndex, i) + If(i > 6, 7, 0))
                    Next
                End If

            End If

            ' Walks all 14 days even when i_NoSpan limited the scores above to the first seven.
            For i = 0 To 13
                Dim dt = _timesheet.StartDate.AddDays(i)

                Select Case Calc.Type
                    Case CalcType.Fixed_each_day_plus_roles_at
                        With GetOrCreateShift(row, StartDate, i, s)
                            If .Splits.Count = 0 Then
                                .Splits.Add(CreateSplit(dt, DefaultDept))
                            End If
                            ' Calc.Figure is in hours, and multiplying by 60000 gives minutes
                            ' times 1000; for example, 7.6 hours adds 456000. The value is added
                            ' to the existing one, so repeated calls accumulate.
                            .Splits(0).TSColumns(ColIndex).MinsNoSpanTimes1000 += Calc.Figure * 60000.0F
                        End With
                    Case CalcType.Fixed_each_day_less_roles_at

                        With GetOrCreateShift(row, StartDate, i, s)

                            If .Splits.Count = 0 Then

                                .Splits.Add(CreateSplit(dt, DefaultDept))
                            End If
                            ' Subtracts the length of every split that has a role from the daily
                            ' figure. Example: 8 hours (480 minutes) less a 120-minute role split
                            ' adds 360000. There is no floor at zero, so role time beyond the
                            ' figure adds a negative amount.
                            Dim totalmins = CInt(Calc.Figure * 60)

                            For j = 0 To .Splits.Count - 1
                                If .Splits(j).Role <> "" Then
                                    totalmins -= (.Splits(j).EndTime - .Splits(j).StartTime).TotalMinutes
                                End If
                            Next

                            .Splits(0).TSColumns(ColIndex).MinsNoSpanTimes1000 += totalmins * 1000

                        End With
                    Case CalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles,
                        CalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles
                        With GetOrCreateShift(row, StartDate, i, s)
                            If .Splits.Count = 0 Then
                                .Splits.Add(CreateSplit(dt, DefaultDept))
                            End If
                            ' FixedHours is used here as a daily amount, and the less and plus
                            ' kinds are written the same way.
                            .Splits(0).TSColumns(ColIndex).MinsNoSpanTimes1000 += s.FixedHours * 60000.0F
                        End With
                    Case CalcType.Fixed_each_week_plus_roles_at,
                        CalcType.Fixed_each_fortnight_plus_roles_at,
                        CalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles,
                        CalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles,
                        CalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles,
                        CalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles,
                        CalcType.Fixed_each_week_less_roles_at,
                        CalcType.Fixed_each_fortnight_less_roles_at,
                        CalcType.Salaried_weekly,
                        CalcType.Salaried_fortnightly

                        ' Each department with a non-zero score for the day gets its minutes on
                        ' the shift. A first split is created and assigned the value; otherwise
                        ' the minutes are spread over that department's splits. A new split is
                        ' appended only when none of them has usable length.
                        For k = 0 To l_out.Count - 1
                            If l_out.Item(k).Scores(i) <> 0 Then

                                With GetOrCreateShift(row, StartDate, i, s)
                                    ' A spread with an empty label falls back to DefaultDept.
                                    Dim roleadd As String = If(l_out.Item(k).Label = "", DefaultDept, l_out.Item(k).Label)
                                    If .Splits.Count = 0 Then
                                        .Splits.Add(CreateSplit(dt, roleadd))
                                        .Splits(0).TSColumns(ColIndex).MinsNoSpanTimes1000 = l_out.Item(k).Scores(i) * 1000.0F
                                    Else
                                        If Not TryAddMinutesToSplits(.Splits, roleadd, ColIndex, l_out.Item(k).Scores(i)) Then

                                            .Splits.Add(CreateSplit(dt, roleadd))
                                            .Splits(.Splits.Count - 1).TSColumns(ColIndex).MinsNoSpanTimes1000 += l_out.Item(k).Scores(i) * 1000.0F
                                        End If
                                    End If
                                End With
                            End If
                        Next

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Spreads mins over the splits in Sp whose Department equals role, in proportion to each
        ''' split's length. Returns False when those splits have no usable length, so the caller
        ''' adds its own split. Sp is changed in place, including the removal of empty splits.
        ''' </summary>
        Private Function TryAddMinutesToSplits(ByRef Sp As APIIDList(Of Timesheet.Split), ByVal role As String, ByVal ColIndex As Integer, ByVal mins As Single) As Boolean
            Dim totalmins As Integer = 0
            Dim count As Integer = 0
            Dim rSpanLength As TimeSpan
            Dim blocksize As Single
            Dim added As Single = 0
            Dim seen As Integer = 0
            Dim isEmpty As Boolean

            ' Walks backwards so that RemoveAt does not shift splits still to be visited.
            For startindex = Sp.Count - 1 To 0 Step -1

                If Sp(startindex).Department = role Then

                    rSpanLength = Sp(startindex).EndTime - Sp(startindex).StartTime
                    ' A zero-length split is removed when no other column holds minutes on it.
                    ' Otherwise its ColIndex column is replaced by a new Column, and the split
                    ' counts as one minute in the total.
                    If rSpanLength.TotalMinutes = 0 Then
                        isEmpty = True

                        For startkey = 0 To Sp(startindex).TSColumns.Count - 1
                            Dim key As Integer = Sp(startindex).TSColumns.Keys(startkey)
                            If key <> ColIndex AndAlso Sp(startindex).TSColumns(key).MinsNoSpanTimes1000 <> 0 Then
                                isEmpty = False
                                Exit For
                            End If
                        Next

                        If isEmpty Then
                            Sp.RemoveAt(startindex)
                        Else
                            Sp(startindex).TSColumns(ColIndex) = New Timesheet.Column
                            totalmins += 1
                            count += 1
                        End If
                    Else
                        totalmins += rSpanLength.TotalMinutes
                        count += 1
                    End If

                End If

            Next

            ' Reached when no split matches the role or every match was removed.
            If totalmins = 0 Then Return False

            ' Minutes to give per minute of split length.
            Dim ratio As Single = mins / totalmins

            For startindex = 0 To Sp.Count - 1

                If Sp(startindex).Department = role Then
                    seen += 1
                    ' The last matching split in forward order takes the remainder, so the shares
                    ' sum exactly to mins despite rounding. Example: 90 minutes over splits of 60
                    ' and 120 minutes gives a ratio of 0.5, so the first gets 30 and the last gets
                    ' 90 minus 30, which is 60.
                    If seen = count Then
                        Sp(startindex).TSColumns(ColIndex).MinsNoSpanTimes1000 += (mins - added) * 1000.0F
                    Else
                        rSpanLength = Sp(startindex).EndTime - Sp(startindex).StartTime
                        blocksize = CSng(rSpanLength.TotalMinutes * ratio)
                        Sp(startindex).TSColumns(ColIndex).MinsNoSpanTimes1000 += blocksize * 1000.0F
                        added += blocksize
                    End If
                End If

            Next

            Return True

        End Function

        ''' <summary>
        ''' Returns the row's shift for DayIndex, creating one on first use. A new shift is tagged
        ''' with the staff code and also added to the _timesheet day at StartDate plus DayIndex, so
        ''' writes through either reference reach the same object.
        ''' </summary>
        Private Function GetOrCreateShift(ByRef row As CollatedTimesheetRow, _
                                          ByVal StartDate As Date, _
                                          ByVal DayIndex As Integer, _
                                          ByVal s As StaffListItem) As Timesheet.Shift

            If row.Days(DayIndex).Shift Is Nothing Then
                Dim sh As Timesheet.Shift = New Timesheet.Shift
                sh.StaffCode = s.Code
                row.Days(DayIndex).Shift = sh
                _timesheet.Days(StartDate.AddDays(DayIndex)).Shifts.Add(sh)
                Return row.Days(DayIndex).Shift
            End If
            Return row.Days(DayIndex).Shift
        End Function


        ''' <summary>
        ''' Fills column colindex on each existing shift of row from data already on its splits.
        ''' Days without a shift are skipped, and no shift is created here.
        ''' </summary>
        Private Sub AddColumnSpans(ByRef row As CollatedTimesheetRow, _
                                   ByVal g As Group, _
                                   ByVal rolecheck As List(Of String), _
                                   ByVal defaultDept As String, _
                                   ByVal Calc As Calc, _
                                   colindex As Integer)

            For i = 0 To 13
                If row.Days(i).Shift IsNot Nothing Then

                    With row.Days(i).Shift

                        Select Case Calc.Type
                            Case CalcType.Set_to_be_all_hours_excluding_overtime,
                                    CalcType.Set_to_be_all_hours_including_overtime

                                For j = 0 To .Splits.Count - 1
                                    ' Overtime splits are skipped unless the calc includes
                                    ' overtime.
                                    If Not .Splits(j).IsOT OrElse Calc.Type = CalcType.Set_to_be_all_hours_including_overtime Then
                                        Dim bIncludeColumn As Boolean = False
                                        ' A split counts toward all hours unless three things
                                        ' hold: its role is found in pay group g.Name, the role
                                        ' has rules, and none of those rules points to an unknown
                                        ' column or one flagged InclInHrsTot. Example: a role
                                        ' whose only rule targets a column with InclInHrsTot False
                                        ' is left out.
                                        If .Splits(j).Role = "" Then
                                            bIncludeColumn = True
                                        Else
                                            Dim roleidx As Integer = IndexOfRole(_timesheet.PayGroups, .Splits(j).Role, g.Name)
                                            If roleidx = -1 Then
                                                bIncludeColumn = True
                                            Else
                                                If _timesheet.PayGroups.Roles(roleidx).Rules.Count = 0 Then
                                                    bIncludeColumn = True
                                                Else
                                                    For r = 0 To _timesheet.PayGroups.Roles(roleidx).Rules.Count - 1

                                                        Dim colidx As Integer = IndexOfColumn(_timesheet.PayGroups, _timesheet.PayGroups.Roles(roleidx).Rules(r).Col)

                                                        If colidx = -1 OrElse _timesheet.PayGroups.Columns(colidx).InclInHrsTot Then

                                                            bIncludeColumn = True
                                                            Exit For

                                                        End If
                                                    Next
                                                End If
                                            End If
                                        End If
                                        If bIncludeColumn Then

                                            ' The split's own start and end times become a span in
                                            ' the target column.
                                            Dim c = New Timesheet.Column.Span()

                                            c.StartTime = .Splits(j).StartTime
                                            c.EndTime = .Splits(j).EndTime
                                            .Splits(j).TSColumns(colindex).Spans.Add(c)
                                        End If
                                    End If
                                Next
                            ' The zero value of CalcType copies from the first pay-group column
                            ' listed in Calc.Cols. Nothing happens when Cols is empty or that
                            ' column is not found.
                            Case CType(0, CalcType)
                                Dim PayGroupColumnIndex As Integer = -1
                                If Calc.Cols IsNot Nothing AndAlso Calc.Cols.Count > 0 Then
                                    PayGroupColumnIndex = IndexOfColumn(_timesheet.PayGroups, Calc.Cols(0))
                                End If
                                If PayGroupColumnIndex <> -1 Then

                                    ' For a non-manual column, spans are copied split by split,
                                    ' and the pay-group column index serves as the TSColumns key
                                    ' of the source.
                                    If Not _timesheet.PayGroups.Columns(PayGroupColumnIndex).IsManual Then

                                        For Split As Integer = 0 To .Splits.Count - 1
                                            .Splits(Split).TSColumns(colindex).Spans.AddRange(Clone(.Splits(Split).TSColumns(PayGroupColumnIndex).Spans))
                                        Next
                                    Else

                                        ' A manual column holds only a value on the first split. A
                                        ' split on the day's date in defaultDept is created if
                                        ' needed, and the value is then assigned, replacing
                                        ' anything already in the target column.
                                        If .Splits.Count = 0 Then
                                            Dim newdate As Date = _timesheet.StartDate
                                            newdate = newdate.AddDays(i)
                                            Dim ShiftDate As Date = newdate.Date
                                            Dim sp As Timesheet.Split = CreateSplit(ShiftDate, defaultDept)
                                            .Splits.Add(sp)
                                        End If

                                        .Splits(0).TSColumns(colindex).MinsNoSpanTimes1000 = .Splits(0).TSColumns(PayGroupColumnIndex).MinsNoSpanTimes1000
                                    End If
                                End If
                        End Select

                    End With

                End If
            Next

        End Sub


        ''' <summary>
        ''' This and the next two functions pass their argument unchanged to the matching
        ''' RosterHelpers function in the App namespace.
        ''' </summary>
        Friend Shared Function ConvertPayLevelsForPrinting(ByVal payDetails As Object) As Object
            Return Global.App.RosterHelpers.ConvertPayLevelsForPrinting(payDetails)
        End Function

        Friend Shared Function ConvertPubHolsForPrinting(ByVal pubHols As Object) As Object
            Return Global.App.RosterHelpers.ConvertPubHolsForPrinting(pubHols)
        End Function

        Friend Shared Function ConvertQualificationsForPrinting(ByVal payDetails As Object) As Object
            Return Global.App.RosterHelpers.ConvertQualificationsForPrinting(payDetails)
        End Function

        ''' <summary>
        ''' Passes both arguments to IndexOfAllowance in RosterStripAPIv1_0.
        ''' </summary>
        Friend Shared Function IndexOfAllowance(ByVal a As Object, ByVal b As Object) As Integer
            Return Global.WelroDex.RosterStripAPIv1_0.IndexOfAllowance(a, b)
        End Function

        ''' <summary>
        ''' DirectCast throws InvalidCastException unless target is a Timesheet.
        ''' </summary>
        Friend Shared Function GetEndDate(ByVal target As Object) As Date
            Return DirectCast(target, Timesheet).EndDate
        End Function

        ''' <summary>
        ''' Returns the OldStaffCode, not the Code, of a StaffListItem; any other type throws on the
        ''' cast.
        ''' </summary>
        Friend Shared Function GetStaffCode(ByVal target As Object) As Object
            Return DirectCast(target, StaffListItem).OldStaffCode
        End Function
    End Class

End Module
End Namespace
