' Turns a pay award's rules into column assignments for the splits of timesheet days. A role's
' alternative column mappings can first be applied to a copied list of rules. ProcessDayRules then
' filters the rules for one day by core flag and weekday, and passes each rule whose column is a
' known pay-group column to ApplyRuleToSplit. That method finds the shift covering a split,
' looking in the next day's list if needed. It asks EvaluateExceptions which exception, if any,
' redirects the time, then records the split, whole or divided, through ApplyRuleToSplits. Column
' lookups use the pay groups of the enclosing class's _timesheet.
Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

    Partial Public Class Interpreter


        ''' <summary>
        ''' Returns a new list with a Clone of every rule, in the same order, with column names
        ''' rewritten by the role's AltMappings. Mappings are tried in list order against the
        ''' already-rewritten name, so they chain: with mappings A→B then B→C, a rule on column A
        ''' ends on C. Mappings with an empty NewCol are ignored.
        ''' </summary>
        Private Function ApplyAltMappings(_allRules As List(Of ObsaTo.Core.Rule), _role As ObsaTo.Core.Role) As List(Of ObsaTo.Core.Rule)
            Dim _allRules2 As New List(Of ObsaTo.Core.Rule)
            For i As Integer = 0 To _allRules.Count - 1
                ' Edits go to Clone's result, so the input list keeps its original items.
                Dim _rule = Clone(_allRules(i))
                For j As Integer = 0 To _role.AltMappings.Count - 1
                    If _role.AltMappings(j).NewCol <> "" Then
                        If _role.AltMappings(j).OrigCol = _rule.Col Then
                            _rule.Col = _role.AltMappings(j).NewCol
                        End If
                        ' An upper bound of -1 makes the loop run zero times when the rule has no
                        ' exception list. Those rules only get their main column remapped.
                        For k As Integer = 0 To If(_rule.Excep Is Nothing, -1, _rule.Excep.Count - 1)
                            If _rule.Excep(k).Col = _role.AltMappings(j).OrigCol Then
                                _rule.Excep(k).Col = _role.AltMappings(j).NewCol
                            End If
                        Next
                    End If
                Next
                _allRules2.Add(_rule)
            Next
            Return _allRules2
        End Function


        ''' <summary>
        ''' Applies each eligible rule, in list order, to one split of one day. A rule is eligible
        ''' when its core flag isn't excluded, it has an NADays array whose entry for _dayOfWeek is
        ''' False, and its Col resolves to a pay-group column. A rule with no NADays array is
        ''' skipped entirely. Setting both exclude flags skips every rule.
        ''' </summary>
        Private Sub ProcessDayRules(
            _state As AwardContext,
            _splitNum As Integer,
            _isMine As Boolean,
            _shifts As modAPIAwardDailyShiftv2_0.DailyShiftList,
            _roles As List(Of ObsaTo.Core.Role),
            _awardDayIsRestDay As Boolean,
            ByRef _day As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow,
            _dayCount As Integer,
            _rolWeekRole As String,
            _rules As List(Of ObsaTo.Core.Rule),
            _excludeNonCoreRules As Boolean,
            _excludeCoreRules As Boolean,
            _dayOfWeek As Integer,
            _includeOT As Boolean,
            _applyToRestDays As Boolean,
            _isLastSplit As Boolean,
            _role As String,
            _applyWrapRules As Boolean
        )


            ' A day without a shift has no splits, so nothing is applied.
            If _day.Days(_dayCount).Shift IsNot Nothing Then

                For i As Integer = 0 To _rules.Count - 1
                    Dim _apply = True
                    ' NotCore rules are dropped when non-core rules are excluded, and core rules
                    ' are dropped when core rules are excluded.
                    If (_excludeNonCoreRules = True AndAlso _rules(i).NotCore = True) OrElse (_excludeCoreRules = True AndAlso _rules(i).NotCore = False) Then _apply = False

                    If _apply Then
                        If _rules(i).NADays IsNot Nothing Then
                            ' Only a False entry for this weekday lets the rule through.
                            If _rules(i).NADays(_dayOfWeek) = False Then

                                ' -1 means the rule's column isn't in the timesheet's pay groups,
                                ' and the rule is skipped without notice.
                                Dim _index = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(_timesheet.PayGroups, _rules(i).Col)
                                If _index <> -1 Then

                                    ApplyRuleToSplit(_state, _shifts, _roles, _day, _splitNum, _rules(i), _index, _dayCount, _includeOT, _isMine, _applyToRestDays, _isLastSplit, _role, _applyWrapRules)

                                End If

                            End If
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Records one split of one day against a rule's column, after checking the rule's
        ''' exceptions against the shift the split belongs to. An exception can move all of the
        ''' split, or only its last grabbed minutes, to another column. With AddAlso, the moved part
        ''' is recorded in the original column too.
        ''' </summary>
        Private Sub ApplyRuleToSplit(
            _state As AwardContext,
            _shifts As modAPIAwardDailyShiftv2_0.DailyShiftList,
            _roles As List(Of ObsaTo.Core.Role),
            ByRef _day As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow,
            _splitNum As Integer,
            _rule As ObsaTo.Core.Rule,
            _index As Integer,
            _dayCount As Integer,
            _applyToOT As Boolean,
            _isMine As Boolean,
            _applyToRestDays As Boolean,
            _isLastSplit As Boolean,
            Optional _role As String = "",
            Optional _applyWrapRules As Boolean = False
        )
            Dim _d = _day.Days(_dayCount)
            If _d.Shift IsNot Nothing Then
                ' A split number past this day's splits is ignored.
                If _splitNum < _d.Shift.Splits.Count Then
                    Dim _split = _d.Shift.Splits(_splitNum)

                    ' With wrap rules on, only OT splits are processed; otherwise every split is.
                    If Not _applyWrapRules OrElse _split.IsOT Then

                        ' Zero-length splits are skipped so no empty range is recorded.
                        If (_split.EndTime - _split.StartTime).TotalMinutes <> 0 Then


                            Dim _shifts1 As modAPIAwardDailyShiftv2_0.ShiftList
                            ' Exceptions are checked against either the shift list that leaves out
                            ' excepted roles or the full list, as the flag selects. The same
                            ' choice is repeated for the next day below.
                            If _shifts.UseDaysExcludingExceptedRolesForExceptions Then
                                _shifts1 = _shifts.DaysExcludingExceptedRoles(_dayCount)
                            Else
                                _shifts1 = _shifts.Days(_dayCount)
                            End If

                            ' Kept so that a redirect to a column that doesn't exist falls back to
                            ' the rule's own column.
                            Dim _orig = _index

                            ' Date of the split's own day, taken before _dayCount may be advanced.
                            ' All later time conversions and ApplyRuleToSplits calls use it.
                            Dim _prevDayDate = _timesheet.StartDate.AddDays(_dayCount)
                            ' -1 when no shift in this day's list covers the split's start and
                            ' end.
                            Dim _shiftNum = _shifts1.ShiftSpanning(_split.StartTime, _split.EndTime)
                            Dim _copiedOver = False

                            ' Tries the next day's list instead. _dayCount is ByVal, so the
                            ' increment only affects this call, including the day index passed to
                            ' EvaluateExceptions. Past index 13 the list isn't replaced, and the
                            ' same list is searched again.
                            If _shiftNum = -1 Then
                                _dayCount += 1

                                If _dayCount <= 13 Then
                                    If _shifts.UseDaysExcludingExceptedRolesForExceptions Then
                                        _shifts1 = _shifts.DaysExcludingExceptedRoles(_dayCount)
                                    Else
                                        _shifts1 = _shifts.Days(_dayCount)
                                    End If
                                End If
                                _shiftNum = _shifts1.ShiftSpanning(_split.StartTime, _split.EndTime)
                                _copiedOver = True
                            End If

                            ' When the excluded-roles list is in use, a split with no covering
                            ' shift is still recorded. No exception check is made, so it goes
                            ' whole to the rule's column through the ElseIf branch.
                            If _shiftNum <> -1 OrElse (_shifts.UseDaysExcludingExceptedRolesForExceptions) Then

                                Dim _grabbed = False ' Shift Grabbed
                                Dim _grabbedMins As Integer
                                Dim _addrole2Used = False
                                Dim _role2 = ""

                                If _shiftNum <> -1 Then

                                    Dim _shift = Clone(_shifts1(_shiftNum))

                                    ' A shift found in the next day's list is moved back a day so
                                    ' its times line up with _prevDayDate, which
                                    ' EvaluateExceptions uses to build its comparison times.
                                    If _copiedOver Then
                                        _shift.MoveToPreviousDay()
                                    End If

                                    ' Returns the redirect column name, or an empty string for
                                    ' none, and sets _grabbed, _grabbedMins and _addrole2Used
                                    ' ByRef. _grabbed starts False, so a split with no covering
                                    ' shift leaves it False.
                                    _role2 = EvaluateExceptions(_day, _dayCount, _state, _prevDayDate, _rule, _d, _index, _splitNum, _shift, _shift.TotalMinutes, _roles, _split.StartTime, _split.EndTime, _applyToRestDays, _isLastSplit, _grabbed, _grabbedMins, _role, _addrole2Used, _applyWrapRules)

                                End If

                                ' A minute-based exception matched, so the split is divided and
                                ' its last _grabbedMins minutes are redirected. Example: a
                                ' 09:00–17:00 split (480 minutes) with 60 grabbed minutes gives
                                ' _minE 420. 09:00–16:00 goes to the rule's column and 16:00–17:00
                                ' to the exception's column.
                                If _grabbed = True AndAlso _grabbedMins > 0 Then ' If Shift Has been Grabbed
                                    'If Grabbed Mins > 0

                                    Dim _minE = CInt((_split.EndTime - _split.StartTime).TotalMinutes - _grabbedMins)
                                    ' When the grabbed minutes cover the whole split, _minE is 0
                                    ' and no part stays in the original column.
                                    If _minE > 0 Then
                                        ' Wrap rules only reach here for OT splits, so they always
                                        ' pass True for applying to OT.
                                        ApplyRuleToSplits(_prevDayDate, _index, _d, _split.StartTime, _split.StartTime.AddMinutes(_minE), _splitNum, _rule, If(_applyWrapRules, True, _applyToOT), _isMine, _applyToRestDays, _isLastSplit)
                                    End If

                                    ' _grabbed is True here, so this only tests for a non-empty
                                    ' redirect column. A match with an empty Col records nothing
                                    ' for the tail.
                                    If _grabbed = False OrElse _role2 <> "" Then

                                        If _role2 <> "" Then
                                            ' AddAlso: the tail is recorded in the original column
                                            ' as well as in the redirect column.
                                            If _addrole2Used Then
                                                ApplyRuleToSplits(_prevDayDate, _index, _d, _split.StartTime.AddMinutes(_minE), _split.EndTime, _splitNum, _rule, If(_applyWrapRules, True, _applyToOT), _isMine, _applyToRestDays, _isLastSplit)
                                            End If
                                            ' An unknown redirect column falls back to the
                                            ' original one, so the tail is then recorded there,
                                            ' twice if AddAlso was set.
                                            _index = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(_timesheet.PayGroups, _role2)
                                            If _index = -1 Then
                                                _index = _orig
                                            End If
                                        End If
                                        ApplyRuleToSplits(_prevDayDate, _index, _d, _split.StartTime.AddMinutes(_minE), _split.EndTime, _splitNum, _rule, If(_applyWrapRules, True, _applyToOT), _isMine, _applyToRestDays, _isLastSplit)
                                    End If

                                ElseIf _grabbed = False OrElse _role2 <> "" Then

                                    If _role2 <> "" Then
                                        ' AddAlso also records the whole split in the original
                                        ' column.
                                        If _addrole2Used Then
                                            ApplyRuleToSplits(_prevDayDate, _index, _d, _split.StartTime, _split.EndTime, _splitNum, _rule, If(_applyWrapRules, True, _applyToOT), _isMine, _applyToRestDays, _isLastSplit)
                                        End If
                                        _index = PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(_timesheet.PayGroups, _role2)
                                        If _index = -1 Then
                                            _index = _orig
                                        End If
                                    End If

                                    ApplyRuleToSplits(_prevDayDate, _index, _d, _split.StartTime, _split.EndTime, _splitNum, _rule, If(_applyWrapRules, True, _applyToOT), _isMine, _applyToRestDays, _isLastSplit)

                                End If

                            End If

                            _split = Nothing

                        End If


                    End If

                End If
            End If
        End Sub

        ''' <summary>
        ''' Checks the rule's exceptions in list order and returns the Col of the first one whose
        ''' condition holds, with _grabbed True and _addRole2 set from its AddAlso. A case that
        ''' doesn't match leaves through Exit Select to the next exception. If none matches,
        ''' _grabbed is reset to False and an empty string is returned; with no exception list, no
        ''' ByRef value is touched. Minute-based cases also set _grabbedMins, the minutes at the end
        ''' of the split to redirect; a case that doesn't match can leave a non-positive value
        ''' there.
        ''' </summary>
        Private Function EvaluateExceptions(
                    _day As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow,
                    _dayCount As Integer,
                    _state As AwardContext,
                    _date As DateTime,
                    _rule As ObsaTo.Core.Rule,
                    ByRef _day2 As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow.Day,
                    _colMapIndex As Integer,
                    _splitNum As Integer,
                    _shift As modAPIAwardDailyShiftv2_0.ShiftStruct,
                    _shiftMins As Integer,
                    _roles As List(Of ObsaTo.Core.Role),
                    _start As DateTime,
                    _end As DateTime,
                    _applyToRestDays As Boolean,
                    _isLastSplit As Boolean,
                    ByRef _grabbed As Boolean,
                    ByRef _grabbedMins As Integer,
                    _role As String,
                    ByRef _addRole2 As Boolean,
                    _applyWrapRules As Boolean
                ) As String

            ' Applies Exceptions
            Dim _result As String
            If _rule.Excep Is Nothing Then
                _result = ""
            Else
                ' _t1/_t2 are the rule's span on _date and are used only by the two spanning
                ' tests. _t1b/_t2b below hold each exception's own times.
                Dim _t1 = WelroDex.TimesheetUtilsv2_0._Time.modAPITime.ConvertToDateTime(_rule.Span.StartTime, _date)
                Dim _t2 = WelroDex.TimesheetUtilsv2_0._Time.modAPITime.ConvertToDateTime(_rule.Span.EndTime, _date)
                ' Set before the loop so that any match returns with it True.
                _grabbed = True
                _addRole2 = False
                For i As Integer = 0 To _rule.Excep.Count - 1
                    Dim _c = _rule.Excep(i)
                    Dim _t1b = WelroDex.TimesheetUtilsv2_0._Time.modAPITime.ConvertToDateTime(_c.Time, _date)
                    Dim _t2b = WelroDex.TimesheetUtilsv2_0._Time.modAPITime.ConvertToDateTime(_c.Time2, _date)

                    Select Case _c.Type
                        Case ObsaTo.Core.ExceptType.SPANS_TIME
                            'Span span spans what required by the rule
                            If _shift.EntireShift.StartTime.Date < _date.Date Then
                                ' The shift started on the day before _date, so the comparison
                                ' times move back 1440 minutes (one day). A match needs the shift
                                ' to start strictly before the span and end strictly after it.
                                If _shift.EntireShift.StartTime >= _t1.AddMinutes(-1440) OrElse _shift.EntireShift.EndTime <= _t2.AddMinutes(-1440) Then Exit Select
                            Else
                                If _shift.EntireShift.StartTime >= _t1 OrElse _shift.EntireShift.EndTime <= _t2 Then Exit Select
                            End If
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.DOES_NOT_SPAN_TIME
                            'Span does not span what is required by the rule
                            If _shift.EntireShift.StartTime.Date < _date.Date Then
                                ' The opposite test: it matches unless the shift starts at or
                                ' before the span start and ends at or after the span end.
                                ' Boundary times count as spanning.
                                If _shift.EntireShift.StartTime <= _t1.AddMinutes(-1440) AndAlso _shift.EntireShift.EndTime >= _t2.AddMinutes(-1440) Then Exit Select
                            Else
                                If _shift.EntireShift.StartTime <= _t1 AndAlso _shift.EntireShift.EndTime >= _t2 Then Exit Select
                            End If
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.MAJORITY_BEFORE
                            ' Minutes from the shift start to the exception time. A match needs
                            ' this to be positive and strictly more than the minutes after that
                            ' time. Example: shift 18:00–02:00 with time 21:00 gives 180 before
                            ' and 300 after, so MAJORITY_AFTER matches and this case doesn't. An
                            ' even division matches neither case.
                            Dim intMins = CInt((_t1b - _shift.EntireShift.StartTime).TotalMinutes)
                            If intMins <= 0 OrElse intMins <= (_shift.EntireShift.EndTime - _t1b).TotalMinutes Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.MAJORITY_AFTER
                            Dim intMins = CInt((_shift.EntireShift.EndTime - _t1b).TotalMinutes)
                            If intMins <= 0 OrElse intMins <= (_t1b - _shift.EntireShift.StartTime).TotalMinutes Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.IS_LONGER_THAN
                            'Entire shift is longer than what is required by the rule
                            If _shiftMins <= _c.Hours * 60 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.IS_SHORTER_THAN
                            'Entire shift is shorter than what is required by the rule
                            If _shiftMins >= _c.Hours * 60 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.SPLIT_IS_LONGER_THAN
                            ' The split variants measure only the current split of _day2.
                            If (_day2.Shift.Splits(_splitNum).EndTime - _day2.Shift.Splits(_splitNum).StartTime).TotalMinutes <= _c.Hours * 60 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.SPLIT_IS_SHORTER_THAN
                            If (_day2.Shift.Splits(_splitNum).EndTime - _day2.Shift.Splits(_splitNum).StartTime).TotalMinutes >= _c.Hours * 60 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.STARTS_BEFORE
                            'Entire new starts before the required start time.
                            If _shift.EntireShift.StartTime.Date < _date.Date AndAlso _shift.EntireShift.StartTime >= _t1b.AddMinutes(-1440) Then Exit Select
                            If _shift.EntireShift.StartTime >= _t1b Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.STARTS_AFTER
                            'Entire new starts after the required start time.
                            If _shift.EntireShift.StartTime.Date < _date.Date Then
                                ' For a shift that started the previous day, the exception time is
                                ' moved back a day before comparing.
                                If _shift.EntireShift.StartTime <= _t1b.AddMinutes(-1440) Then Exit Select
                            Else
                                If _shift.EntireShift.StartTime <= _t1b Then Exit Select
                            End If
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.SPLIT_STARTS_BEFORE
                            'Split starts before the required start time.
                            If _day2.Shift.Splits(_splitNum).StartTime.Date < _date.Date AndAlso _day2.Shift.Splits(_splitNum).StartTime >= _t1b.AddMinutes(-1440) Then Exit Select
                            If _day2.Shift.Splits(_splitNum).StartTime >= _t1b Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.SPLIT_STARTS_AFTER
                            'Split starts after the required start time.
                            If _day2.Shift.Splits(_splitNum).StartTime.Date < _date.Date Then
                                If _day2.Shift.Splits(_splitNum).StartTime <= _t1b.AddMinutes(-1440) Then Exit Select
                            Else
                                If _day2.Shift.Splits(_splitNum).StartTime <= _t1b Then Exit Select
                            End If
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.SPLIT_ENDS_BEFORE
                            'Split ends before the required end time.
                            If _day2.Shift.Splits(_splitNum).EndTime.Date < _date.Date AndAlso _day2.Shift.Splits(_splitNum).EndTime >= _t1b.AddMinutes(-1440) Then Exit Select
                            If _day2.Shift.Splits(_splitNum).EndTime >= _t1b Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.SPLIT_ENDS_AFTER
                            'Split ends after the required end time.
                            If _day2.Shift.Splits(_splitNum).EndTime.Date < _date.Date Then
                                If _day2.Shift.Splits(_splitNum).EndTime <= _t1b.AddMinutes(-1440) Then Exit Select
                            Else
                                If _day2.Shift.Splits(_splitNum).EndTime <= _t1b Then Exit Select
                            End If
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.ENDS_BEFORE
                            ' The whole-shift end tests take no day-earlier adjustment, unlike the
                            ' start tests.
                            If _shift.EntireShift.EndTime >= _t1b Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.ENDS_AFTER
                            'Entire shift ends after the required start time.
                            If _shift.EntireShift.EndTime <= _t1b Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.STARTS_BETWEEN
                            'Shift Starts between two times given

                            If _shift.EntireShift.StartTime.Date < _date.Date Then
                                ' Inclusive range, so a start equal to either bound matches. Both
                                ' bounds move back a day for a shift that began the day before.
                                If _t1b.AddMinutes(-1440) > _shift.EntireShift.StartTime OrElse _t2b.AddMinutes(-1440) < _shift.EntireShift.StartTime Then Exit Select
                            Else
                                If _t1b > _shift.EntireShift.StartTime OrElse _t2b < _shift.EntireShift.StartTime Then Exit Select
                            End If
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.ENDS_BETWEEN
                            'Shift Ends between two times given
                            If _t1b > _shift.EntireShift.EndTime OrElse _t2b < _shift.EntireShift.EndTime Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.OVER_HOURS_IN_A_DAY_IN_THIS_ROLE
                            'If over an amount of total worked in this role today
                            Dim _total = 0
                            ' Sums the splits up to and including the current one whose Role
                            ' equals the _role argument. Example: 300 and 240 minutes in the role
                            ' with an 8-hour limit gives 540 − 480 = 60 grabbed minutes, within
                            ' the current split's 240.
                            For num As Integer = 0 To _splitNum
                                If _day2.Shift.Splits(num).Role = _role Then
                                    _total = CInt(_total + (_day2.Shift.Splits(num).EndTime - _day2.Shift.Splits(num).StartTime).TotalMinutes)
                                End If
                            Next
                            _grabbedMins = CInt(_total - (_c.Hours * 60))
                            Dim _min = CInt((_day2.Shift.Splits(_splitNum).EndTime - _day2.Shift.Splits(_splitNum).StartTime).TotalMinutes)
                            ' The cap keeps the redirected tail within the current split; earlier
                            ' splits are not changed from here.
                            If _grabbedMins > _min Then _grabbedMins = _min

                            If _grabbedMins <= 0 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.BREAK_BETWEEN_SHIFT_MORE_THAN_BUT_LESS_THAN
                            ' Needs a previous split. The gap from its end to this split's start
                            ' must be strictly between Hours and Hours2 hours, for example between
                            ' 30 and 60 minutes for 0.5 and 1.
                            If _day2.Shift.Splits.Count <= 1 Then Exit Select
                            If _splitNum = 0 Then Exit Select

                            Dim _diff = CInt((_day2.Shift.Splits(_splitNum).StartTime - _day2.Shift.Splits(_splitNum - 1).EndTime).TotalMinutes)

                            If _diff <= _c.Hours * 60 OrElse _diff >= _c.Hours2 * 60 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.OVER_HOURS_IN_A_DAY_INCL_ROLES_EX_OT
                            'If over an amount of total worked in this role today

                            Dim _total = 0
                            ' Counts every non-OT split up to the current one, whatever its role.
                            For num As Integer = 0 To _splitNum
                                If _day2.Shift.Splits(num).IsOT = False Then
                                    _total = CInt(_total + (_day2.Shift.Splits(num).EndTime - _day2.Shift.Splits(num).StartTime).TotalMinutes)
                                End If
                            Next
                            _grabbedMins = CInt(_total - (_c.Hours * 60))
                            Dim _min = CInt((_day2.Shift.Splits(_splitNum).EndTime - _day2.Shift.Splits(_splitNum).StartTime).TotalMinutes)
                            If _grabbedMins > _min Then _grabbedMins = _min

                            If _grabbedMins <= 0 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col

                        Case ObsaTo.Core.ExceptType.OVER_HOURS_IN_A_DAY_EX_ROLES_EX_OT
                            'If over an amount of total worked in this role today
                            Dim _total = 0
                            ' Only a split with no role can match, and only earlier role-less
                            ' non-OT splits are counted; a split with a role never matches.
                            If _day2.Shift.Splits(_splitNum).Role = "" Then

                                For num As Integer = 0 To _splitNum
                                    If _day2.Shift.Splits(num).IsOT = False AndAlso _day2.Shift.Splits(num).Role = "" Then
                                        _total = CInt(_total + (_day2.Shift.Splits(num).EndTime - _day2.Shift.Splits(num).StartTime).TotalMinutes)
                                    End If
                                Next
                                _grabbedMins = CInt(_total - (_c.Hours * 60))
                                Dim _min = CInt((_day2.Shift.Splits(_splitNum).EndTime - _day2.Shift.Splits(_splitNum).StartTime).TotalMinutes)
                                If _grabbedMins > _min Then _grabbedMins = _min

                                If _grabbedMins <= 0 Then Exit Select
                                If _c.AddAlso = True Then _addRole2 = True
                                Return _c.Col

                            End If

                        Case ObsaTo.Core.ExceptType.OVER_HOURS_IN_A_DAY_IN_TS_COLUMN

                            Dim _applyRestDays = _applyToRestDays
                            ' For wrap rules, rest days are dropped when the pay groups don't
                            ' apply wrap rules to OT.
                            If _applyWrapRules AndAlso _timesheet.PayGroups.ApplyWrapRulesToOT = False Then _applyRestDays = False

                            ' Minutes of the current range that the rule covers. The loop below
                            ' adds the minutes each split up to this one already holds in column
                            ' _colMapIndex; the excess over Hours is grabbed, capped at the split
                            ' length.
                            Dim _applicableMins = PayGroupUtilsv2_0.modAPIPayGroupv2_0.GetApplicableMinutes(_date, _rule, _start, _end, _applyRestDays, _isLastSplit)

                            'add minutes of previous column to the applicable mins applicable splits and OT on previous columns that were split on.
                            For num As Integer = 0 To _splitNum
                                ' Fresh values on each pass, so nothing carries from one split to
                                ' the next.
                                Dim _colPay As Integer = _colMapIndex
                                Dim _spare As Single = 0
                                _applicableMins = CInt(_applicableMins + WelroDex.TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(_day2.Shift.Splits(num), _colPay, _spare))
                            Next

                            _grabbedMins = CInt(_applicableMins - (_c.Hours * 60))

                            If _grabbedMins > ((_day2.Shift.Splits(_splitNum).EndTime - _day2.Shift.Splits(_splitNum).StartTime).TotalMinutes) Then _grabbedMins = CInt((_day2.Shift.Splits(_splitNum).EndTime - _day2.Shift.Splits(_splitNum).StartTime).TotalMinutes)

                            If _grabbedMins <= 0 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.ONCE_HOURS_GO_PAST_TIME
                            'Once new worked tme hhours go past what entered what I enter is time 'can only be one entered

                            Dim _timeToStart = WelroDex.TimesheetUtilsv2_0._Time.modAPITime.ConvertToDateTime(_c.Time, _date)
                            ' The grabbed minutes are what MinutesAfter gives for the split
                            ' against the exception's time; zero or less means no match.
                            _grabbedMins = TimesheetUtilsv2_0.modAPITimesheetv2_0.MinutesAfter(_day2.Shift.Splits(_splitNum).StartTime, _day2.Shift.Splits(_splitNum).EndTime, _timeToStart)

                            If _grabbedMins <= 0 Then Exit Select
                            If _c.AddAlso = True Then _addRole2 = True
                            Return _c.Col


                        Case ObsaTo.Core.ExceptType.OVER_HOURS_IN_A_SPLIT_BEFORE_BREAK
                            Dim _orig As Integer
                            'If over an amount of total worked in this role today

                            _orig = -1
                            ' Finds the split's role in _roles; -1 when it has no role or the name
                            ' isn't listed.
                            If _day2.Shift.Splits(_splitNum).Role <> "" Then
                                For j As Integer = 0 To _roles.Count - 1
                                    If _roles(j).Name = _day2.Shift.Splits(_splitNum).Role Then
                                        _orig = j
                                        Exit For
                                    End If
                                Next
                            End If

                            Dim _totalOfThisSplit = 0
                            _totalOfThisSplit = CInt((_day2.Shift.Splits(_splitNum).EndTime - _day2.Shift.Splits(_splitNum).StartTime).TotalMinutes)

                            Dim _totalOfBreak = _totalOfThisSplit

                            ' A worked or role-less split is joined with earlier splits that touch
                            ' it end to start. The walk stops at a gap or at a split whose listed
                            ' role is not worked. A non-worked split counts alone. Example:
                            ' 08:00–12:00 then 12:00–15:00 with Hours 6 gives 420 − 360 = 60
                            ' grabbed minutes.
                            If _orig = -1 OrElse _roles(_orig).IsWorked = True Then
                                For num As Integer = _splitNum To 1 Step -1
                                    If _day2.Shift.Splits(num - 1).EndTime = _day2.Shift.Splits(num).StartTime Then

                                        Dim _origCheck = _day2.Shift.Splits(num - 1).Role
                                        Dim _origCheckInt = -1

                                        If _origCheck <> "" Then
                                            For k As Integer = 0 To _roles.Count - 1
                                                If _roles(k).Name = _origCheck Then
                                                    _origCheckInt = k
                                                    Exit For
                                                End If
                                            Next
                                        End If

                                        If _origCheckInt <> -1 AndAlso _roles(_origCheckInt).IsWorked = False Then
                                            Exit For
                                        End If

                                        _totalOfBreak = CInt(_totalOfBreak + (_day2.Shift.Splits(num - 1).EndTime - _day2.Shift.Splits(num - 1).StartTime).TotalMinutes)

                                    Else
                                        Exit For
                                    End If
                                Next
                            End If
                            ' The excess over the limit, capped at the current split so that only
                            ' its tail is redirected.
                            Dim _min = CInt(_totalOfBreak - (_c.Hours * 60))

                            If _min > 0 Then
                                _grabbedMins = _min
                                If _grabbedMins > _totalOfThisSplit Then _grabbedMins = _totalOfThisSplit
                                If _grabbedMins > 0 Then
                                    If _c.AddAlso = True Then _addRole2 = True
                                    Return _c.Col
                                End If
                            End If


                        Case ObsaTo.Core.ExceptType.WORKED_THIS_DAY_LAST_4_WEEKS
                            ' Sets no minutes, so a match redirects the whole split.
                            If HasPriorFourWeekShift(_day, _state, _dayCount) Then
                                If _c.AddAlso = True Then _addRole2 = True
                                Return _c.Col
                            End If

                    End Select
                    _c = Nothing
                Next
                ' No exception matched.
                _grabbed = False
                _result = ""
            End If

            Return _result
        End Function


    End Class

End Module
End Namespace
