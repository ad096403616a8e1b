' These helpers read roster, staff, availability and timesheet data to produce values and text for
' timesheets. One finds the latest end date among submitted timesheets, one reports a rostered
' shift that overlaps a period, one builds an availability conflict message, and one warns about
' the gap between shifts. FindRosterMatch and BuildAvailabilityConflictMessage both walk the
' shared RosterEntries collection. Both return early unless _comodFiles.Access.LoadAllSites is
' true and a staff filter code is given. Both may swap that code for each roster's own code
' through external payroll codes. Times are minutes from midnight, so 1440 shifts a time by one
' day.
Imports WelroDex
Imports ObsaTo.Core
Imports StringTable.StringTable

Namespace App
    Partial Module RosterHelpers

        ''' <summary>
        ''' Returns the latest end date among the session user's submitted ORIGINAL timesheets. If
        ''' the list succeeds but none are submitted, it returns today's date; if the List call
        ''' returns False, the result stays an empty Date.
        ''' </summary>
        Public Function FindFirstUnsubmittedDate() As Date
            Dim dteResult As Date
            Dim clsTimesheets As TimesheetList
            Dim curDate As Date
            Dim intTimesheets As Integer
            Dim intTimesheetsToLoop As Integer

            ' Date's default is its minimum value, so the later "curDate = Nothing" test means no
            ' submitted timesheet was seen.
            dteResult = Nothing
            clsTimesheets = Nothing
            curDate = Nothing

            If WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0.List(Nothing, WelroDex.Cloud.Session.modSession.Username, TimesheetType.ORIGINAL, clsTimesheets, True) Then

                intTimesheetsToLoop = CountTimesheets(clsTimesheets) - 1
                For intTimesheets = 0 To intTimesheetsToLoop
                    If Not CType(GetTimesheetAt(clsTimesheets, intTimesheets), TimesheetDetail).IsSubmitted Then
                        ' We do not want un-submitted timesheets
                    Else
                        ' Because curDate starts at the minimum Date, the first submitted
                        ' timesheet always replaces it; comparing .Date ignores the time of day.
                        If curDate < GetTimesheetDetailEndDate(GetTimesheetAt(clsTimesheets, intTimesheets)).Date Then
                            ' This is the greatest so far
                            curDate = GetTimesheetDetailEndDate(GetTimesheetAt(clsTimesheets, intTimesheets)).Date
                        End If
                    End If
                Next

                If curDate = Nothing Then
                    dteResult = GetCurrentTime().Date
                Else
                    dteResult = curDate
                End If
            End If
            Return dteResult
        End Function

        ''' <summary>
        ''' Searches each roster for the filtered staff member's row on day intDay and returns True
        ''' at the first split that overlaps clsPer. On a match strStaffFullName receives the
        ''' formatted start-to-end time text and strStaffCode the roster's Label; on any other path
        ''' neither ByRef argument is changed.
        ''' </summary>
        Public Function FindRosterMatch(ByRef strStaffFullName As String, ByRef strStaffCode As String, _
                                        ByVal clsPer As clPeriod, ByVal intDay As Integer, _
                                        ByVal strStaffCodeForFiltering As String, ByVal StaffCodesForPayPeriod As String) _
                                        As Boolean
            Dim intRosters As Integer
            Dim intLastRosterIndex As Integer
            Dim intStaff As Integer
            Dim intStaffForName As Integer
            Dim strStaffFirstName As String
            Dim intRow As Integer
            Dim intLastRowIndex As Integer
            Dim intIndexSplits As Integer
            Dim dteSplitStartDate As Date
            Dim dteSplitEndDate As Date

            ' Without all sites loaded or a filter code there is nothing to search, so the result
            ' is False.
            If Not _comodFiles.Access.LoadAllSites Then
                FindRosterMatch = False
                Exit Function
            End If

            If strStaffCodeForFiltering = "" Then
                FindRosterMatch = False
                Exit Function
            End If

            ' Find the staff in the Staff list...
            intStaff = IndexOfStaff(CurrentStaff, strStaffCodeForFiltering, True)

            ' A code missing from CurrentStaff (-1) is still searched in the rosters; only a found
            ' non-payroll entry stops the search.
            If intStaff <> -1 Then
                If CurrentStaff(intStaff).IsNonPayrollEntry Then
                    ' Do nothing, we don't want to print shifts for non-payroll staff on timesheets
                    FindRosterMatch = False
                    Exit Function
                End If
            End If

            intLastRosterIndex = RosterEntries.Count - 1

            For intRosters = 0 To intLastRosterIndex
                intRow = -1

                ' The code is replaced only when the roster's staff matched by payroll code has
                ' the same first name as the CurrentStaff entry, or an empty one when the staff
                ' wasn't found. The new value stays in the parameter and is used for the later
                ' rosters too.
                If Not _comodFiles.GarviDex.CentralisedPayrollBureau Then
                    If StaffCodesForPayPeriod <> "" Then
                        strStaffFirstName = ""
                        If intStaff <> -1 Then
                            strStaffFirstName = CurrentStaff(intStaff).FirstName
                        End If

                        ' Find Staff by code
                        intStaffForName = IndexOfStaffByExternalPayrollCode(RosterEntries(intRosters).Staff, "", StaffCodesForPayPeriod, False)
                        If intStaffForName <> -1 Then
                            If RosterEntries(intRosters).Staff(intStaffForName).FirstName = strStaffFirstName Then
                                strStaffCodeForFiltering = RosterEntries(intRosters).Staff(intStaffForName).Code
                            End If
                        End If
                    End If
                End If

                ' Find the row in the timesheet roster
                intRow = RosterEntries(intRosters).Roster.rawDays(intDay).Rows.IndexOf(strStaffCodeForFiltering)

                ' Does staff have a row? - if they don't then skip to the next roster.
                If intRow <> -1 Then

                    ' Reached only when the roster has a row for the code on this day; a roster
                    ' without one is skipped.
                    intLastRowIndex = RosterEntries(intRosters).Roster.rawDays(intDay).Rows(intRow).Splits.Count - 1

                    ' In rows splits...
                    For intIndexSplits = 0 To intLastRowIndex
                        ' Any split with a positive overlap counts as a match, but the reported
                        ' range runs from the start of split 0 to the end of the last split. A
                        ' shift with a break is therefore shown as one span, anchored on
                        ' RosterStartDate plus intDay.
                        If OverlapMinutes(RosterEntries(intRosters).Roster.rawDays(intDay).Rows(intRow).Splits(intIndexSplits).Span, clsPer) > 0 Then

                            ' We have found a split...
                            dteSplitStartDate = RosterEntries(intRosters).Roster.rawDays(intDay).Rows(intRow).Splits(0).Span.StartTime.ToDate(RosterEntries(intRosters).Roster.RosterStartDate.AddDays(intDay), False)
                            dteSplitEndDate = RosterEntries(intRosters).Roster.rawDays(intDay).Rows(intRow).Splits(GetSplitCount(RosterEntries(intRosters).Roster.rawDays(intDay).Rows(intRow).Splits) - 1).Span.EndTime.ToDate(RosterEntries(intRosters).Roster.RosterStartDate.AddDays(intDay), False)

                            ' Start and end use the same looked-up format and are joined by a
                            ' message text.
                            strStaffFullName = Format(dteSplitStartDate, CStr(LookupText(255326))) & GetMessageText(25248) & Format(dteSplitEndDate, GetMessageText(255326))
                            strStaffCode = RosterEntries(intRosters).Label

                            FindRosterMatch = True
                            Exit Function
                        End If
                    Next
                End If
            Next

            FindRosterMatch = False
        End Function

        ''' <summary>
        ''' Returns a message when the staff member's availability on Datee conflicts with clsPer,
        ''' otherwise "". intDayNumber selects the day within the availability cycle.
        ''' </summary>
        Public Function BuildAvailabilityConflictMessage(ByVal Datee As Date, ByVal intDayNumber As Integer, _
                                                         ByVal clsPer As clPeriod, ByVal strStaffCodeForFiltering As String, _
                                                         ByVal strStaffCode As String, ByVal StaffCodeForPayPeriod As String) _
                                                         As String
            Dim strReturnString As String
            Dim intRostersIndx As Integer
            Dim intLastRosterIndex As Integer
            Dim intStaffIndexForName As Integer
            Dim dteDate As Date
            Dim intAvails As Integer
            Dim intLastAvailIndex As Integer
            Dim clsAv As clAvailability.Entry
            Dim clsAvd As clAvailability.clDay
            Dim intCycleDay As Integer

            strReturnString = ""

            If _comodFiles.Access.LoadAllSites Then
                If strStaffCodeForFiltering <> "" Then
                    intLastRosterIndex = RosterEntries.Count - 1

                    For intRostersIndx = 0 To intLastRosterIndex
                        ' Same per-roster code swap as in FindRosterMatch, but without the
                        ' first-name check.
                        If Not _comodFiles.GarviDex.CentralisedPayrollBureau Then
                            If StaffCodeForPayPeriod <> "" Then
                                ' Find Staff by code
                                intStaffIndexForName = IndexOfStaffByExternalPayrollCode(RosterEntries(intRostersIndx).Staff, "", StaffCodeForPayPeriod, False)
                                If intStaffIndexForName <> -1 Then
                                    strStaffCodeForFiltering = RosterEntries(intRostersIndx).Staff(intStaffIndexForName).Code
                                End If
                            End If
                        End If

                        ' Datee is formatted and parsed again with the same looked-up format used
                        ' for the availability bounds, so both sides of the comparison have the
                        ' same precision.
                        dteDate = ParseDate(Format(Datee, CStr(LookupText(22826))))

                        ' Check the availabilities against the selected period...
                        intLastAvailIndex = CountAvailabilityEntries(RosterEntries(intRostersIndx).Availability) - 1
                        For intAvails = 0 To intLastAvailIndex
                            clsAv = RosterEntries(intRostersIndx).Availability(intAvails)
                            ' The availability entry must be for the selected staffCode (enclosed in 'If' statement below)...
                            If clsAv.StaffCode = strStaffCodeForFiltering Then
                                ' Both bounds are inclusive, so an entry starting or ending on the
                                ' date applies.
                                If dteDate >= ParseDate(Format(clsAv.StartDate, GetMessageText(22826))) And dteDate <= ParseDate(Format(clsAv.EndDate, CStr(LookupText(22826)))) Then
                                    ' The cycle day wraps the day number, e.g. day 9 gives 9 in a
                                    ' fortnightly cycle and 2 in a weekly one.
                                    If clsAv.FortnightlyCycle Then
                                        intCycleDay = intDayNumber Mod 14
                                    Else
                                        intCycleDay = intDayNumber Mod 7
                                    End If

                                    ' Availability days now...
                                    clsAvd = CType(GetAvailabilityEntryAt(clsAv, intCycleDay), clAvailability.clDay)

                                    ' Each matching entry overwrites strReturnString, so the last
                                    ' one checked decides. A later entry that finds no conflict
                                    ' leaves an earlier message, but Case Else clears it.
                                    Select Case clsAvd.AvailabilityType
                                        Case modEnums.enmAvailTypes.NOT_AT_ALL
                                            strReturnString = strStaffCode & CStr(LookupText(836102)) & RosterEntries(intRostersIndx).Label & CStr(LookupText(16844))
                                        Case modEnums.enmAvailTypes.BEFORE
                                            ' BEFORE conflicts when the period ends after the
                                            ' window's start time.
                                            If IsTimeAfter(clsPer.EndTime, clsAvd.Span.StartTime) Then
                                                strReturnString = strStaffCode & CStr(LookupText(125558)) & clsAvd.Span.StartTime.ToString(False, False) & GetMessageText(836174) & RosterEntries(intRostersIndx).Label & CStr(LookupText(16844))
                                            End If
                                        Case modEnums.enmAvailTypes.AFTER
                                            ' AFTER conflicts when the period starts before the
                                            ' window's start time.
                                            If IsTimeBefore(clsPer.StartTime, clsAvd.Span.StartTime) Then
                                                strReturnString = strStaffCode & CStr(LookupText(125634)) & clsAvd.Span.StartTime.ToString(False, False) & GetMessageText(836174) & RosterEntries(intRostersIndx).Label & GetMessageText(16844)
                                            End If
                                        Case modEnums.enmAvailTypes.BETWEEN
                                            ' BETWEEN conflicts when part of the period lies
                                            ' outside the window, e.g. a 480-minute period with
                                            ' 300 minutes of overlap.
                                            If OverlapMinutes(clsPer, clsAvd.Span) < clsPer.Minutes Then
                                                strReturnString = strStaffCode & CStr(LookupText(125680)) & clsAvd.Span.StartTime.ToString(False, False) & CStr(LookupText(125730)) & clsAvd.Span.EndTime.ToString(False, False) & GetMessageText(836174) & RosterEntries(intRostersIndx).Label & CStr(LookupText(16844))
                                            End If
                                        Case modEnums.enmAvailTypes.OUTSIDE
                                            ' OUTSIDE conflicts when any minute of the period
                                            ' falls inside the window.
                                            If OverlapMinutes(clsPer, clsAvd.Span) > 0 Then
                                                strReturnString = strStaffCode & CStr(LookupText(125744)) & clsAvd.Span.StartTime.ToString(False, False) & GetMessageText(125730) & clsAvd.Span.EndTime.ToString(False, False) & GetMessageText(836174) & RosterEntries(intRostersIndx).Label & CStr(LookupText(16844))
                                            End If
                                        Case Else
                                            strReturnString = ""
                                    End Select

                                    clsAvd = Nothing
                                End If
                            End If
                            clsAv = Nothing
                        Next
                    Next
                End If
            End If

            If strReturnString <> "" Then
                BuildAvailabilityConflictMessage = strReturnString
            Else
                BuildAvailabilityConflictMessage = ""
            End If
        End Function

        ''' <summary>
        ''' Returns a warning naming the staff member when the rest before or after Refperiod lies
        ''' strictly between the group's two hour thresholds. The ±1440 offsets treat Splity as the
        ''' previous day's splits and SplitX as the next day's. A side with no splits leaves its gap
        ''' at 0.
        ''' </summary>
        Public Function BuildBreakWarning(ByVal SplitX As clRoster.clSplits _
                                    , ByVal Splity As clRoster.clSplits _
                                    , ByVal Refperiod As clPeriod _
                                    , ByVal Staffy As clStaff.Entry _
                                    , ByVal Groupy As clGroups.clGroup _
                                    , ByVal plist As List(Of clPeriod) _
                                    , ByVal Pnum As Integer) As String
            Dim breakbefore As Integer = 0
            Dim breakafter As Integer = 0

            If plist.Count = 1 Then ' day
                If Splity.Count > 0 Then ' there is a break before to check
                    ' The previous day's last end is moved back a day, e.g. end 1320, start 360:
                    ' 360 - (1320 - 1440) = 480 minutes.
                    breakbefore = Refperiod.StartTime - (Splity(Splity.Count - 1).Span.EndTime - 1440)
                End If

                If SplitX.Count > 0 Then ' there is a break after to check
                    ' The next day's first start is moved forward a day, e.g. start 420, end 1080:
                    ' 420 + 1440 - 1080 = 780 minutes.
                    breakafter = SplitX(0).Span.StartTime + 1440 - Refperiod.EndTime
                End If

            Else ' fortnight or split shift 
                ' Pnum is Refperiod's position in plist. The first period looks back to the
                ' previous day, the last looks ahead to the next day, and the gaps between periods
                ' come from their neighbours in plist.
                Select Case Pnum
                    Case 0
                        If Splity.Count > 0 Then ' there is a break before to check
                            breakbefore = Refperiod.StartTime - (Splity(Splity.Count - 1).Span.EndTime - 1440)
                        End If
                        breakafter = plist(Pnum + 1).StartTime - Refperiod.EndTime
                    Case plist.Count - 1
                        breakbefore = Refperiod.StartTime - (plist(Pnum - 1).EndTime)
                        If SplitX.Count > 0 Then ' there is a break after to check
                            breakafter = SplitX(0).Span.StartTime + 1440 - Refperiod.EndTime
                        End If

                    Case Else
                        breakbefore = Refperiod.StartTime - (plist(Pnum - 1).EndTime)
                        breakafter = plist(Pnum + 1).StartTime - Refperiod.EndTime

                End Select
            End If

            ' Both bounds are exclusive, e.g. with thresholds 8 and 10 a 480-minute gap gives no
            ' warning and 540 does.
            If (breakbefore > (Groupy.BreakBetweenShiftsFirstHour * 60) AndAlso breakbefore < (Groupy.BreakBetweenShiftsSecondHour * 60)) _
            OrElse (breakafter > (Groupy.BreakBetweenShiftsFirstHour * 60) AndAlso breakafter < (Groupy.BreakBetweenShiftsSecondHour * 60)) Then
                ' The name order follows ShowSurnameLast, and the message quotes the second
                ' threshold in hours.
                BuildBreakWarning = Staffy.FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False) & GetMessageText(836208) & Groupy.BreakBetweenShiftsSecondHour & GetMessageText(836252)
            Else
                BuildBreakWarning = ""
            End If
        End Function

    End Module
End Namespace
