' Builds the plain-text roster email for one staff row in mHours and, through the ByRef
' NewVcalendar, a calendar with one event per printed shift or per empty day. Splits whose role is
' flagged NoRosterPrint are first removed from the row's day collections across the emailed range,
' which is 7 columns when _emailWeekly is set and 14 otherwise. Each day then adds a date label
' and either a no-shift line with a placeholder event, or shift lines whose times may be replaced
' by end-type wording and which may be joined by break entries or a break total. A header naming
' the staff member and site, the day text and an optional footer are joined into the returned
' string.
Namespace WelroDex
Partial Public Class frmEmailRoster
    Inherits Form

    Private Function BuildRosterEmail(ByVal rowNum As Integer, ByVal emailColumn As Integer, ByVal showDepartment As Boolean, ByRef NewVcalendar As vCalendar) As String

        Dim str As String
        Dim daysText As String
        Dim rosterDate As DateTime
        Dim groupRoles As List(Of clGroups.clRole)
        Dim Location As String
        Dim hiddenRoles As List(Of String)
        Dim footerText As String

        Dim iRole As Integer
        Dim filterDay As Integer
        Dim filterSplits As clHoursRoster.clSplits
        Dim iFilter As Integer
        Dim tempSplit As clHoursRoster.clSplit

        Dim CalendarStartDate As Integer
        Dim tempDay As clHoursRoster.clDay

        Dim noShiftEvent As vCalendar.vEvent
        Dim noShiftDate As DateTime
        Dim noShiftStart As Integer
        Dim noShiftEnd As Integer
        Dim noShiftSummary As String

        Dim contentsString As String
        Dim tempSplits As clHoursRoster.clSplits
        Dim splitsWithBreaks As clHoursRoster.clSplits
        Dim breakMinutes As Integer
        Dim breakHours As Double
        Dim iSplit As Integer
        Dim currentSplit As clHoursRoster.clSplit
        Dim previousSplit As clHoursRoster.clSplit
        Dim breakSplit As clHoursRoster.clSplit

        Dim iShift As Integer
        Dim startText As String
        Dim endText As String
        Dim shiftText As String
        Dim departmentText As String
        Dim EnTy As modEnums.enmSplitEnds

        Dim tempEvent As vCalendar.vEvent
        Dim eventDate As DateTime
        Dim startMinutes As Integer
        Dim endMinutes As Integer
        Dim helpStr As String

        daysText = ""

        ' The caller's calendar is always replaced by a new instance, so events from an earlier
        ' call never carry over.
        NewVcalendar = New vCalendar

        ' Fixed once as the date of emailColumn; every later column's date is this plus its offset
        ' from emailColumn.
        rosterDate = GetRosterStartDate()

        groupRoles = _comodFiles.Groups.Current.Roles

        Location = App.RosterHelpers.DefaultSiteName
        ' When the default site name equals this message text, FixSiteName supplies the name
        ' instead; the result is trimmed only after the hidden-role scan.
        If Location = StringTable.StringTable.GetMessageText(766426) Then
            Location = FixSiteName()
        End If

        'Roles that are not printed on the roster.
        hiddenRoles = New List(Of String)

        ' Collects role names, not role objects, because splits carry their role as the string
        ' RoleType that is matched below.
        For iRole = 0 To groupRoles.Count - 1
            If groupRoles(iRole).NoRosterPrint Then
                hiddenRoles.Add(groupRoles(iRole).Name)
            End If
        Next

        Location = Trim(Location)

        If hiddenRoles.Count > 0 Then
            ' Covers emailColumn through emailColumn+6 for weekly and through emailColumn+13
            ' otherwise; for example emailColumn 3 in weekly mode scans columns 3 to 9.
            For filterDay = emailColumn To CInt(emailColumn + IIf(_emailWeekly, 6, 13))
                filterSplits = mHours.Rows(rowNum).Days(filterDay).RosterSplits
                ' Runs backwards so RemoveAt never shifts an index still to be visited. The
                ' removal edits the RosterSplits held in mHours itself, not a copy.
                For iFilter = filterSplits.Count - 1 To 0 Step -1
                    tempSplit = filterSplits(iFilter)
                    If hiddenRoles.Contains(tempSplit.RoleType) Then
                        filterSplits.RemoveAt(iFilter)
                    End If
                Next
            Next
        End If

        'Here we're going to loop around each date that has been sent.

        For CalendarStartDate = emailColumn To CInt(emailColumn + IIf(_emailWeekly, 6, 13))

            ' A day with no splits is dropped from the email and calendar only when the option is
            ' on, the roster is normal, and its date is strictly after today; empty days today or
            ' earlier are still listed as having no shift.
            If _comodFiles.GarviDex.Custom.SuppressNoShiftWhenEmailingRoster AndAlso RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                If mHours.Rows(rowNum).Days(CalendarStartDate).RosterSplits Is Nothing OrElse mHours.Rows(rowNum).Days(CalendarStartDate).RosterSplits.Count = 0 Then
                    If rosterDate.AddDays(CalendarStartDate - emailColumn) > Now.Date Then
                        Continue For
                    End If
                End If
            End If

            If RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                ' The separator goes only before the second and later days; normal rosters and
                ' templates use different date formats.
                daysText &= IIf(daysText = "", "", GetResourceObject(4824)) & Format(GetRosterStartDate().AddDays(CalendarStartDate - emailColumn), GetResourceObject(246650)) & GetResourceObject(44494)
            Else
                daysText &= IIf(daysText = "", "", GetResourceObject(4824)) & Format(GetRosterStartDate().AddDays(CalendarStartDate - emailColumn), GetResourceObject(766448)) & GetResourceObject(44494)
            End If

            tempDay = mHours.Rows(rowNum).Days(CalendarStartDate)

            ' Tested after the hidden-role filter, so a day whose only splits had hidden roles
            ' also counts as having no shift.
            If tempDay.RosterSplits Is Nothing OrElse tempDay.RosterSplits.Count = 0 Then

                'No shifts on this day.
                daysText &= GetResourceObject(72632)

                noShiftEvent = New vCalendar.vEvent("")
                noShiftDate = GetRosterStartDate().AddDays(CalendarStartDate - emailColumn).Date
                ' 540 minutes past midnight is 09:00; start and end are equal, so the placeholder
                ' event has zero length.
                noShiftStart = 540
                noShiftEnd = 540
                noShiftSummary = GetResourceObject(766460)

                noShiftEvent.Location = Location
                noShiftEvent.DTStart = noShiftDate.AddMinutes(noShiftStart)
                noShiftEvent.DTEnd = noShiftDate.AddMinutes(noShiftEnd)
                noShiftEvent.Summary = noShiftSummary
                noShiftEvent.Description = _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, True, mHours.Rows(rowNum).StaffCode, False, False, "", False)
                noShiftEvent.OrganizerName = noShiftEvent.Description
                noShiftEvent.OrganizerEmail = ""

                NewVcalendar.Events.Add(noShiftEvent)

            Else

                contentsString = ""

                ' The printed splits come from the group in force now and the configured break
                ' differential, not from RosterSplits directly.
                tempSplits = tempDay.LongPrintedSplits(GetGroupAt(_comodFiles.Groups, Now), GetSplitBreakDifferential(_comodFiles.GarviDex), -1, Nothing)

                ' A clone, so clearing and rebuilding it for breaks never changes tempSplits while
                ' that list is still being read.
                splitsWithBreaks = _comodMain.Clone(Of clHoursRoster.clSplits)(tempSplits)

                breakMinutes = 0

                If _comodFiles.GlobalSettings.Roster.BreakPrint <> modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS Then

                    ' Emptied so the loop below can rebuild it in order: each split, with a break
                    ' entry before it when break times are printed.
                    splitsWithBreaks.Clear()

                    For iSplit = 0 To tempSplits.Count - 1

                        currentSplit = tempSplits(iSplit)

                        If iSplit > 0 Then

                            ' Gap in minutes between this split's start and the previous split's
                            ' end, e.g. 12:00 end and 13:00 start gives 780 - 720 = 60. It is
                            ' overwritten each pass, so after the loop it holds only the last gap.
                            breakMinutes = tempSplits(iSplit).Span.StartTime.MinutesSinceMidnight - tempSplits(iSplit - 1).Span.EndTime.MinutesSinceMidnight

                            If _comodFiles.GlobalSettings.Roster.BreakPrint = modEnums.enmBreakPrinting.PRINT_BREAK_TIMES Then

                                previousSplit = tempSplits(iSplit - 1)
                                ' The break entry starts as a copy of the current split so it has
                                ' a Span to overwrite; Add then builds a new entry from the
                                ' fields.
                                breakSplit = _comodMain.Clone(Of clHoursRoster.clSplit)(currentSplit)

                                ' Only a positive gap adds a break entry; touching or overlapping
                                ' splits get none.
                                If tempSplits(iSplit).Span.StartTime.MinutesSinceMidnight - tempSplits(iSplit - 1).Span.EndTime.MinutesSinceMidnight > 0 Then
                                    'Insert the break between the two shifts.
                                    breakSplit.Span.StartTime = previousSplit.Span.EndTime
                                    breakSplit.Span.EndTime = currentSplit.Span.StartTime
                                    breakSplit.Department = GetResourceObject(766488)
                                    breakSplit.RoleType = ""
                                    breakSplit.IsLastSplitForDay = False
                                    breakSplit.EndShiftType = modEnums.enmSplitEnds.NORMAL
                                    breakSplit.SendOnSMS = False
                                    splitsWithBreaks.Add(breakSplit.Department, breakSplit.Span, breakSplit.RoleType, breakSplit.IsLastSplitForDay, breakSplit.SendOnSMS, breakSplit.EndShiftType)
                                End If

                            End If

                        End If

                        splitsWithBreaks.Add(currentSplit.Department, currentSplit.Span, currentSplit.RoleType, currentSplit.IsLastSplitForDay, currentSplit.SendOnSMS, currentSplit.EndShiftType)

                    Next

                    ' Only the break-times mode swaps the list. In break-hours mode the rebuilt
                    ' list is never used and only breakMinutes is kept.
                    If _comodFiles.GlobalSettings.Roster.BreakPrint = modEnums.enmBreakPrinting.PRINT_BREAK_TIMES Then
                        tempSplits = splitsWithBreaks
                    End If

                End If

                For iShift = 0 To tempSplits.Count - 1

                    ' Every shift line but the first is preceded by a separator.
                    If contentsString <> "" Then
                        contentsString &= StringTable.StringTable.GetMessageText(16830)
                    End If

                    startText = tempSplits(iShift).Span.StartTime.ToString(False, False)
                    endText = tempSplits(iShift).Span.EndTime.ToString(False, False)
                    shiftText = startText & StringTable.StringTable.GetMessageText(5448) & endText

                    ' The day-level end type is applied first to every shift, and the split's own
                    ' EndShiftType below can then override it.
                    EnTy = tempDay.EndTimeType

                    If EnTy = modEnums.enmSplitEnds.UNTIL_CLOSE Then
                        endText = GetResourceObject(36414)
                        shiftText = startText & GetResourceObject(766498) & endText
                    ElseIf EnTy = modEnums.enmSplitEnds.UNTIL_REQUIRED Then
                        endText = GetResourceObject(72678)
                        shiftText = startText & GetResourceObject(766498) & endText
                    End If

                    ' shiftText only feeds the calendar event summary; the email line below is
                    ' built from startText and endText alone.
                    Select Case tempSplits(iShift).EndShiftType
                        Case modEnums.enmSplitEnds.UNTIL_CLOSE
                            endText = GetResourceObject(36414)
                            shiftText = startText & GetResourceObject(766498) & endText

                        Case modEnums.enmSplitEnds.UNTIL_REQUIRED
                            endText = StringTable.StringTable.GetMessageText(72678)
                            shiftText = startText & GetResourceObject(766498) & endText

                        Case modEnums.enmSplitEnds.FROM_OPEN
                            ' A start-side wording only ever replaces the first shift's start
                            ' time.
                            If iShift = 0 Then
                                startText = GetResourceObject(26142)
                                shiftText = GetResourceObject(766520) & startText & GetResourceObject(5448) & endText
                            End If

                        Case modEnums.enmSplitEnds.FIRST_PATIENT
                            If iShift = 0 Then
                                startText = GetResourceObject(766548)
                                shiftText = StringTable.StringTable.GetMessageText(766520) & startText & GetResourceObject(5448) & endText
                            End If

                        Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                            ' A single split gets both start and end wording; with several splits
                            ' the first gets only the start wording and the last only the end
                            ' wording, and middle splits keep their clock times.
                            If tempSplits.Count = 1 Then
                                startText = StringTable.StringTable.GetMessageText(26142)
                                endText = GetResourceObject(36414)
                                shiftText = StringTable.StringTable.GetMessageText(766520) & startText & StringTable.StringTable.GetMessageText(766498) & endText
                            ElseIf iShift = 0 Then
                                startText = GetResourceObject(766534)
                                shiftText = GetResourceObject(766520) & startText & StringTable.StringTable.GetMessageText(5448) & endText
                            ElseIf iShift = tempSplits.Count - 1 Then
                                endText = GetResourceObject(36414)
                                shiftText = startText & GetResourceObject(766498) & endText
                            End If

                        Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                            If tempSplits.Count = 1 Then
                                startText = GetResourceObject(766548)
                                endText = GetResourceObject(36414)
                                shiftText = StringTable.StringTable.GetMessageText(766520) & startText & StringTable.StringTable.GetMessageText(766498) & endText
                            ElseIf iShift = 0 Then
                                startText = GetResourceObject(766548)
                                shiftText = StringTable.StringTable.GetMessageText(766520) & startText & GetResourceObject(5448) & endText
                            ElseIf iShift = tempSplits.Count - 1 Then
                                endText = GetResourceObject(36414)
                                shiftText = startText & GetResourceObject(766498) & endText
                            End If

                        Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                            If tempSplits.Count = 1 Then
                                startText = GetResourceObject(26142)
                                endText = GetResourceObject(72678)
                                shiftText = GetResourceObject(766520) & startText & GetResourceObject(766498) & endText
                            ElseIf iShift = 0 Then
                                startText = GetResourceObject(26142)
                                shiftText = StringTable.StringTable.GetMessageText(766520) & startText & StringTable.StringTable.GetMessageText(5448) & endText
                            ElseIf iShift = tempSplits.Count - 1 OrElse tempSplits(iShift + 1).Span.StartTime - tempSplits(iShift).Span.EndTime > GetSplitBreakDifferential(_comodFiles.GarviDex) Then
                                endText = GetResourceObject(72678)
                                shiftText = startText & GetResourceObject(766498) & endText
                            End If

                        Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                            If tempSplits.Count = 1 Then
                                startText = StringTable.StringTable.GetMessageText(766548)
                                endText = GetResourceObject(72678)
                                shiftText = GetResourceObject(766520) & startText & GetResourceObject(766498) & endText
                            ElseIf iShift = 0 Then
                                startText = StringTable.StringTable.GetMessageText(766548)
                                shiftText = GetResourceObject(766520) & startText & GetResourceObject(5448) & endText
                            ElseIf iShift = tempSplits.Count - 1 OrElse tempSplits(iShift + 1).Span.StartTime - tempSplits(iShift).Span.EndTime > GetSplitBreakDifferential(_comodFiles.GarviDex) Then
                                endText = GetResourceObject(72678)
                                shiftText = startText & StringTable.StringTable.GetMessageText(766498) & endText
                            End If
                    End Select

                    departmentText = ""

                    ' Department text is added only when the caller asks for it, while the role is
                    ' added whenever it is not empty.
                    If showDepartment Then
                        departmentText = GetResourceObject(44902) & tempSplits(iShift).Department & GetResourceObject(16844)
                    End If

                    contentsString &= startText & GetResourceObject(25248) & endText & IIf(tempSplits(iShift).RoleType <> "", GetResourceObject(44902) & tempSplits(iShift).RoleType & StringTable.StringTable.GetMessageText(16844), "") & departmentText

                    If RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then

                        ' Shift events are made only for normal rosters; templates produce email
                        ' text only.
                        tempEvent = New vCalendar.vEvent("")

                        eventDate = rosterDate.AddDays(CalendarStartDate - emailColumn).Date

                        ' Event times take clock minutes from the split, even when the email text
                        ' shows wording instead; e.g. 510 minutes gives 08:30 on eventDate.
                        startMinutes = tempSplits(iShift).Span.StartTime.MinutesSinceMidnight
                        endMinutes = tempSplits(iShift).Span.EndTime.MinutesSinceMidnight

                        helpStr = ""

                        If tempSplits(iShift).Department <> "" Then
                            helpStr &= tempSplits(iShift).Department
                        End If

                        If tempSplits(iShift).RoleType <> "" Then
                            ' Department and role are joined by a separator only when both are
                            ' present; either may appear alone.
                            helpStr = helpStr & If(helpStr = "", "", GetResourceObject(72724)) & tempSplits(iShift).RoleType
                        End If

                        tempEvent.Location = Location
                        tempEvent.DTStart = eventDate.AddMinutes(startMinutes)
                        tempEvent.DTEnd = eventDate.AddMinutes(endMinutes)
                        tempEvent.Summary = helpStr & If(shiftText <> "", shiftText, "")
                        ' The staff name serves as both description and organizer name, and the
                        ' organizer email is left empty.
                        tempEvent.Description = _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, True, mHours.Rows(rowNum).StaffCode, False, False, "", False)
                        tempEvent.OrganizerName = tempEvent.Description
                        tempEvent.OrganizerEmail = ""

                        NewVcalendar.Events.Add(tempEvent)

                    End If

                Next

                ' Uses only the last gap left by the break loop, and only when it is positive.
                ' Because breakMinutes is reset per day, the value cannot come from an earlier
                ' day.
                If _comodFiles.GlobalSettings.Roster.BreakPrint = modEnums.enmBreakPrinting.PRINT_BREAK_HOURS And breakMinutes > 0 Then
                    breakHours = breakMinutes / 60
                    ' A gap of up to one hour is printed in minutes, e.g. 45 or 60; longer gaps
                    ' print as hours, e.g. 90 minutes becomes 1.5.
                    If breakHours <= 1 Then
                        contentsString = contentsString & GetResourceObject(4832) & breakMinutes.ToString(CStr(GetResourceObject(17134))) & GetResourceObject(766606)
                    Else
                        contentsString = contentsString & GetResourceObject(4832) & breakHours.ToString(CStr(GetResourceObject(17134))) & StringTable.StringTable.GetMessageText(766578)
                    End If
                End If

                daysText &= contentsString

            End If

            ' Cleared each pass so no day reference outlives its column.
            tempDay = Nothing

        Next

        footerText = ""

        ' The site's own email text is included only when enabled, and normal rosters add one more
        ' footer part.
        If _comodFiles.LocOpts.Roster.UseEmailText Then
            footerText = _comodFiles.LocOpts.Roster.EmailText & GetResourceObject(72780)
        End If

        If RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            footerText = footerText & GetResourceObject(766630)
        End If

        ' Header opens with the staff member's name, looked up from the row's StaffCode.
        str = GetResourceObject(766830) & _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, True, mHours.Rows(rowNum).StaffCode, False, False, "", False) & StringTable.StringTable.GetMessageText(766840)

        If RosterType = modEnums.enumRosterType.TEMPLATE Then
            ' Templates name the site and TemplateName; in weekly mode one of two texts is chosen
            ' by the parity of cboRoster.SelectedIndex, so index 0 and 2 give the first and 1 and
            ' 3 the second.
            str = str & GetResourceObject(766850) & Location & GetResourceObject(4832) & TemplateName & StringTable.StringTable.GetMessageText(72780)
            If _emailWeekly Then
                str = str & GetResourceObject(246926) & If(cboRoster.SelectedIndex Mod 2 = 0, GetResourceObject(80294), GetResourceObject(50742))
            End If
        Else
            ' Normal rosters pick their wording by _emailWeekly and include the roster selection
            ' text from cboRoster.
            str = str & StringTable.StringTable.GetMessageText(766918) & Location & GetResourceObject(72780)
            str &= IIf(_emailWeekly, GetResourceObject(247056), StringTable.StringTable.GetMessageText(247068)) & GetResourceObject(237334) & cboRoster.Text & StringTable.StringTable.GetMessageText(24932)
        End If

        ' The day text sits between two line breaks, and the footer plus a closing text ends the
        ' message.
        str = str & GetResourceObject(72780) & daysText & GetResourceObject(72780)

        str = str & footerText & StringTable.StringTable.GetMessageText(72792)

        Return str

    End Function

End Class
End Namespace
