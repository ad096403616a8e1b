' Answers lookups over pay group configuration and clips timesheet spans against rule time
' windows. RoleUsesColumn, NameOrAlias and its siblings, GetOTColumns and GroupsThatUseFixedHours
' read a role, column, group or pay group and report which columns or names apply. ActiveAt
' chooses between a pay group's current and future settings for a period. GetApplicableSpans cuts
' a worked span down to the pieces a rule applies to on one day, optionally splitting an overnight
' shift at midnight into two calls. GetApplicableMinutes totals those pieces. The module declares
' no fields, so results depend only on the arguments and the helpers called.
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0._Time

Namespace WelroDex.PayGroupUtilsv2_0
    Partial Public Module modAPIPayGroupv2_0

    ''' <summary>
    ''' Returns True as soon as any rule the role would apply targets ColumnName, either through its
    ''' own Col or through one of its exceptions' Col. Overtime rules are searched only when InOT is
    ''' one of the two rule-based options, and the OT public-holiday and public-holiday lists only
    ''' when their Use flags are on. A column named only in a switched-off list therefore reports
    ''' False.
    ''' </summary>
    Public Function RoleUsesColumn(Role As Core.Role, ColumnName As String) As Boolean

        Dim OT As Integer
        Dim PH As Integer
        Dim k As Integer
        Dim Rule As Integer
        Dim l As Integer
        Dim e As Integer

        With Role
            If .InOT = Core.RoleOTOption.USE_RULES OrElse .InOT = Core.RoleOTOption.USE_RULES_AND_PROCESS_NORMAL_OT_RULES Then
                If .UseOTPHRules Then
                    For OT = 0 To .OTPHRules.Count - 1
                        If .OTPHRules(OT).Col = ColumnName Then
                            Return True
                        Else
                            ' Exceptions are optional per rule; a Nothing list is skipped rather
                            ' than counted as a match.
                            If .OTPHRules(OT).Excep IsNot Nothing Then
                                For e = 0 To .OTPHRules(OT).Excep.Count - 1
                                    If .OTPHRules(OT).Excep(e).Col = ColumnName Then
                                        Return True
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
                For k = 0 To .OTRules.Count - 1
                    If .OTRules(k).Col = ColumnName Then
                        Return True
                    Else
                        If .OTRules(k).Excep IsNot Nothing Then
                            For e = 0 To .OTRules(k).Excep.Count - 1
                                If .OTRules(k).Excep(e).Col = ColumnName Then
                                    Return True
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            If .UsePHRules Then
                For PH = 0 To .PHRules.Count - 1
                    If .PHRules(PH).Col = ColumnName Then
                        Return True
                    Else
                        If .PHRules(PH).Excep IsNot Nothing Then
                            For l = 0 To .PHRules(PH).Excep.Count - 1
                                If .PHRules(PH).Excep(l).Col = ColumnName Then
                                    Return True
                                End If
                            Next
                        End If
                    End If
                Next
            End If
            ' The general rule list is searched whatever the overtime and public-holiday switches
            ' above are set to.
            For Rule = 0 To .Rules.Count - 1
                If .Rules(Rule).Col = ColumnName Then
                    Return True
                Else
                    If .Rules(Rule).Excep IsNot Nothing Then
                        For e = 0 To .Rules(Rule).Excep.Count - 1
                            If .Rules(Rule).Excep(e).Col = ColumnName Then
                                Return True
                            End If
                        Next
                    End If
                End If
            Next
        End With 'ROLE
        ' Reached only when no searched rule or exception names the column, including when every
        ' list is empty.
        Return False
    End Function

    ''' <summary>
    ''' When a future full-period start date is set, periods starting before it use Current and
    ''' periods starting on or after it use Future; only the date parts are compared, so time of day
    ''' is ignored. E.g. with a future start on a Monday, a period starting that Monday gets Future
    ''' and one starting the Sunday before gets Current. With no future date set, Current is
    ''' returned.
    ''' </summary>
    Public Function ActiveAt(PayGroups As PayGroups, AtPeriodStartDate As Date) As PayGroup
        If PayGroups.FutureFullPayPeriodStartDate.Set Then
            If AtPeriodStartDate.Date < PayGroups.FutureFullPayPeriodStartDate.Value.Date Then
                Return PayGroups.Current
            Else
                Return PayGroups.Future
            End If
        Else
            Return PayGroups.Current
        End If
    End Function

    ''' <summary>
    ''' An Alias of Nothing also compares equal to "" in Visual Basic, so an unset alias falls back
    ''' to Name just as an empty one does.
    ''' </summary>
    Public Function NameOrAlias(Column As PayGroup.Column) As String
        If Column.Alias = "" Then
            Return Column.Name
        Else
            Return Column.Alias
        End If
    End Function

    ''' <summary>
    ''' The alternative base rate name replaces Name only when UseAltRate is on and AltBaseRate
    ''' holds text; the flag with a missing or empty rate name falls back to Name. Alias plays no
    ''' part here.
    ''' </summary>
    Public Function NameOrAltBaseRate(Column As PayGroup.Column) As String
        If Column.UseAltRate = False OrElse Column.AltBaseRate Is Nothing OrElse Column.AltBaseRate = "" Then
            Return Column.Name
        Else
            Return Column.AltBaseRate
        End If
    End Function

    ''' <summary>
    ''' Precedence is alternative base rate, then alias, then name. E.g. a column with UseAltRate
    ''' on, a rate name and an alias returns the rate name; with UseAltRate off it returns the
    ''' alias.
    ''' </summary>
    Public Function NameOrAliasOrAltBaseRate(Column As PayGroup.Column) As String
        If Column.UseAltRate = True AndAlso Column.AltBaseRate IsNot Nothing AndAlso Column.AltBaseRate <> "" Then
            Return Column.AltBaseRate
        Else
            If Column.Alias = "" Then
                Return Column.Name
            Else
                Return Column.Alias
            End If
        End If
    End Function

    ''' <summary>
    ''' Collects the distinct column names a group's overtime settings can allocate to, in the order
    ''' first met: standard, Saturday, Sunday, public holiday, then advanced rules and advanced
    ''' public-holiday rules. Returns an empty list when overtime is off for the group.
    ''' </summary>
    Public Function GetOTColumns(Item As Group) As List(Of String)
        Dim k As Integer
        Dim Cols As List(Of String)
        Dim OTRuleCol As AdvancedAlloc
        Dim PHRuleCol As AdvancedAlloc
        Cols = New List(Of String)
        If Item.OT.Use Then
            ' The list is still empty here, so the standard column needs no duplicate check.
            Cols.Add(Item.OT.Alloc.Standard.Col)
            ' Every add after the first checks Contains, so a column shared by several settings
            ' appears once, at the position where it was first met.
            If Item.OT.Alloc.Standard.AftMins <> -1 AndAlso Cols.Contains(Item.OT.Alloc.Standard.ColAftMins) = False Then
                Cols.Add(Item.OT.Alloc.Standard.ColAftMins)
            End If
            If Item.OT.Alloc.Standard.UseCritTime AndAlso Cols.Contains(Item.OT.Alloc.Standard.ColAftCritTime) = False Then
                Cols.Add(Item.OT.Alloc.Standard.ColAftCritTime)
            End If

            If Item.OT.Alloc.Sat.Use Then
                If Cols.Contains(Item.OT.Alloc.Sat.Col) = False Then
                    Cols.Add(Item.OT.Alloc.Sat.Col)
                End If
                If Item.OT.Alloc.Sat.AftMins <> -1 AndAlso Cols.Contains(Item.OT.Alloc.Sat.ColAftMins) = False Then
                    Cols.Add(Item.OT.Alloc.Sat.ColAftMins)
                End If
                If Item.OT.Alloc.Sat.UseCritTime AndAlso Cols.Contains(Item.OT.Alloc.Sat.ColAftCritTime) = False Then
                    Cols.Add(Item.OT.Alloc.Sat.ColAftCritTime)
                End If
            End If
            If Item.OT.Alloc.Sun.Use Then
                If Cols.Contains(Item.OT.Alloc.Sun.Col) = False Then
                    Cols.Add(Item.OT.Alloc.Sun.Col)
                End If
                If Item.OT.Alloc.Sun.AftMins <> -1 AndAlso Cols.Contains(Item.OT.Alloc.Sun.ColAftMins) = False Then
                    Cols.Add(Item.OT.Alloc.Sun.ColAftMins)
                End If
                If Item.OT.Alloc.Sun.UseCritTime AndAlso Cols.Contains(Item.OT.Alloc.Sun.ColAftCritTime) = False Then
                    Cols.Add(Item.OT.Alloc.Sun.ColAftCritTime)
                End If
            End If

            If Item.OT.Alloc.PH.Use Then
                If Cols.Contains(Item.OT.Alloc.PH.Col) = False Then
                    Cols.Add(Item.OT.Alloc.PH.Col)
                End If
                If Item.OT.Alloc.PH.AftMins <> -1 AndAlso Cols.Contains(Item.OT.Alloc.PH.ColAftMins) = False Then
                    Cols.Add(Item.OT.Alloc.PH.ColAftMins)
                End If
                If Item.OT.Alloc.PH.UseCritTime AndAlso Cols.Contains(Item.OT.Alloc.PH.ColAftCritTime) = False Then
                    Cols.Add(Item.OT.Alloc.PH.ColAftCritTime)
                End If
            End If

            If Item.OT.Advanced.Use Then
                OTRuleCol = Item.OT.Advanced
                With OTRuleCol
                    For k = 0 To .Rules.Count - 1
                        If Cols.Contains(.Rules(k).Col) = False Then
                            Cols.Add(.Rules(k).Col)
                        End If
                    Next
                End With
            End If

            ' Advanced public-holiday rules are tested on their own flag, so their columns are
            ' listed even when Advanced.Use is off.
            If Item.OT.Advanced.UsePHRules Then
                PHRuleCol = Item.OT.Advanced
                With PHRuleCol
                    For k = 0 To .PHRules.Count - 1
                        If Cols.Contains(.PHRules(k).Col) = False Then
                            Cols.Add(.PHRules(k).Col)
                        End If
                    Next
                End With
            End If
        End If
        Return Cols
    End Function

    ''' <summary>
    ''' Names come back in the pay group's group order; an empty list means no group passes
    ''' UsesFixedHours.
    ''' </summary>
    Public Function GroupsThatUseFixedHours(PayGroup As PayGroup) As List(Of String)
        Dim i As Integer
        Dim __Groups As List(Of String)
        __Groups = New List(Of String)
        For i = 0 To PayGroup.Groups.Count - 1
            If UsesFixedHours(PayGroup.Groups(i)) Then
                __Groups.Add(PayGroup.Groups(i).Name)
            End If
        Next
        Return __Groups
    End Function

    ''' <summary>
    ''' Cuts the worked span StartTime to EndTime down to the pieces inside the rule's applicable
    ''' time on DayDate, as chosen by Rule.TimeType. With Split24HrWrapOntoNextDay an overnight
    ''' shift takes two calls: one for the part up to the midnight after DayDate, and one with
    ''' ProcessNextDayPortionOnly for the part after it.
    ''' </summary>
    Public Function GetApplicableSpans(DayDate As Date, Rule As Rule, StartTime As Date, EndTime As Date, _
                                       Optional Split24HrWrapOntoNextDay As Boolean = False, Optional ProcessNextDayPortionOnly As Boolean = False) As List(Of Timesheet.Column.Span)
        Dim RuleDayStartTime As Date
        Dim RuleDayEndTime As Date
        Dim ApplicSpans As List(Of Timesheet.Column.Span)
        Dim SubSpan As Timesheet.Column.Span

        ' Both window bounds are built from the rule's span times and DayDate, so every comparison
        ' below is against that one day's window.
        RuleDayStartTime = modAPITime.ConvertToDateTime(Rule.Span.StartTime, DayDate)
        RuleDayEndTime = modAPITime.ConvertToDateTime(Rule.Span.EndTime, DayDate)

        If Split24HrWrapOntoNextDay Then
            ' E.g. DayDate D with a shift from 22:00 D to 06:00 the next day: the start becomes
            ' 00:00 D and the end 06:00 D, so the after-midnight part is tested against the same
            ' window, then moved forward a day at the end. A shift ending before the next midnight
            ' ends up before its new start and yields no spans.
            If ProcessNextDayPortionOnly Then
                'StartTime/EndTime can't be a day further in advance than the day being tested. We need to subtract 1 day to make it comparable
                If StartTime < DayDate.Date.AddDays(1) Then
                    StartTime = DayDate.Date
                Else
                    StartTime = StartTime.AddMinutes(-1440)
                End If
                EndTime = EndTime.AddMinutes(-1440)
            Else
                'If the shift is an overnight work period, only process the part of the shift which falls on this day
                If EndTime > DayDate.Date.AddDays(1) Then
                    ' E.g. 22:00 D to 06:00 the next day is cut to 22:00 D to the following
                    ' midnight; a shift ending by that midnight is untouched.
                    EndTime = DayDate.Date.AddDays(1)
                End If
            End If
        End If

        ApplicSpans = New List(Of Timesheet.Column.Span)
        ' A zero-length or reversed span, including one emptied by the adjustments above, gives an
        ' empty list rather than a negative piece.
        If EndTime <= StartTime Then
            Return ApplicSpans
        End If
        SubSpan = New Timesheet.Column.Span
        SubSpan.StartTime = StartTime
        SubSpan.EndTime = EndTime
        Select Case Rule.TimeType
            Case ApplicTimeType.ALL_DAY
                ApplicSpans.Add(SubSpan)

            ' Only the rule start time matters: with a start of 08:00, a shift from 06:00 to 14:00
            ' gives 06:00 to 08:00, and a shift starting at or after 08:00 gives nothing.
            Case ApplicTimeType.BEFORE
                'Part of the span is before the rule start time
                If StartTime < RuleDayStartTime Then
                    If EndTime > RuleDayStartTime Then
                        SubSpan.EndTime = RuleDayStartTime
                    End If
                    ApplicSpans.Add(SubSpan)
                End If

            ' AFTER also uses the rule start time, not the end: a start of 18:00 with a shift from
            ' 14:00 to 22:00 gives 18:00 to 22:00.
            Case ApplicTimeType.AFTER
                'Part of the span is after the rule start time
                If EndTime > RuleDayStartTime Then
                    If StartTime < RuleDayStartTime Then
                        SubSpan.StartTime = RuleDayStartTime
                    End If
                    ApplicSpans.Add(SubSpan)
                End If

            Case ApplicTimeType.BETWEEN
                ' Both halves of this test are the same overlap check, and a span that only
                ' touches a window edge gives nothing. E.g. a window from 09:00 to 17:00 and a
                ' shift from 07:00 to 12:00 give 09:00 to 12:00.
                If StartTime < RuleDayEndTime AndAlso EndTime > RuleDayStartTime OrElse EndTime > RuleDayStartTime AndAlso StartTime < RuleDayEndTime Then
                    If StartTime < RuleDayStartTime Then
                        SubSpan.StartTime = RuleDayStartTime
                    End If
                    If EndTime > RuleDayEndTime Then
                        SubSpan.EndTime = RuleDayEndTime
                    End If
                    ApplicSpans.Add(SubSpan)
                End If

            Case ApplicTimeType.OUTSIDE
                'Part of the span is before the rule start time
                'Or
                'Part of the span is after the rule end time
                If StartTime < RuleDayStartTime OrElse EndTime > RuleDayEndTime Then
                    'Span is before rule end time
                    If EndTime <= RuleDayEndTime Then
                        'Span ends after rule starts
                        If EndTime > RuleDayStartTime Then
                            SubSpan.EndTime = RuleDayStartTime
                        End If
                        ' E.g. with a window from 08:00 to 17:00, a shift from 06:00 to 10:00
                        ' gives 06:00 to 08:00.
                        ApplicSpans.Add(SubSpan)
                    Else
                        'Span starts at or after the rule start time
                        If StartTime >= RuleDayStartTime Then
                            If StartTime < RuleDayEndTime Then
                                SubSpan.StartTime = RuleDayEndTime
                            End If
                            ' E.g. with the same window, a shift from 15:00 to 19:00 gives 17:00
                            ' to 19:00.
                            ApplicSpans.Add(SubSpan)
                        Else
                            'Rules times fall within the span
                            'Before rule span
                            SubSpan.EndTime = RuleDayStartTime
                            ' E.g. a shift from 06:00 to 20:00 gives 06:00 to 08:00 here and 17:00
                            ' to 20:00 below, 120 plus 180 minutes.
                            ApplicSpans.Add(SubSpan)

                            'After rule span
                            SubSpan = New Timesheet.Column.Span
                            ' SubSpan now refers to a new object, so setting its times leaves the
                            ' first piece already in the list unchanged.
                            SubSpan.StartTime = RuleDayEndTime
                            SubSpan.EndTime = EndTime

                            ApplicSpans.Add(SubSpan)
                        End If
                    End If
                End If
        End Select
        ' Moves the results back onto the day after DayDate, undoing the one-day shift made on
        ' entry, so callers get real clock times.
        If ProcessNextDayPortionOnly Then
            For i As Integer = 0 To ApplicSpans.Count - 1
                ApplicSpans(i).StartTime = ApplicSpans(i).StartTime.AddMinutes(1440)
                ApplicSpans(i).EndTime = ApplicSpans(i).EndTime.AddMinutes(1440)
            Next
        End If
        Return ApplicSpans
    End Function

    ''' <summary>
    ''' Sums the lengths of the spans GetApplicableSpans returns for the same arguments, so the
    ''' result is 0 when none apply. CInt rounds the running total at each step, which only matters
    ''' when times carry seconds. E.g. the OUTSIDE case above gives 120 + 180 = 300.
    ''' </summary>
    Public Function GetApplicableMinutes(DayDate As Date, Rule As Rule, StartTime As Date, EndTime As Date, _
                                         Optional Split24HrWrapOntoNextDay As Boolean = False, Optional ProcessNextDayPortionOnly As Boolean = False) As Integer
        Dim ApplicMins As Integer
        Dim Ret As List(Of Timesheet.Column.Span)
        Dim TotalSpans As Integer
        Dim j As Integer
        Ret = GetApplicableSpans(DayDate, Rule, StartTime, EndTime, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
        ApplicMins = 0
        ' An empty list gives -1 here, so the loop does not run and 0 is returned.
        TotalSpans = Ret.Count - 1
        For j = 0 To TotalSpans
            ApplicMins = CInt(ApplicMins + (Ret(j).EndTime - Ret(j).StartTime).TotalMinutes)
        Next
        Return ApplicMins
    End Function
    End Module
End Namespace
