' Turns a staff member's rotating weekly roster into leave hours for a date range, filling,
' trimming or clearing entries in a shared leave collection. The roster weeks come from either a
' site-wide leave template or the staff member's own shift templates; the same setting also picks
' the roster start date and the day-of-week mapping. Each date is paired with a roster week index
' in a sorted map. Each pair is then resolved against existing leave records: a rostered day
' refills, trims or creates a record, and an unrostered day clears one. A summary dialog is shown
' only when the caller supplied no message list.
Imports WelroDex
Imports WelroDex.Cloud.Session

Namespace App
Partial Module RosterHelpers
    ''' <summary>
    ''' Returns True when at least one leave record was created, refilled or cleared. In counting
    ''' mode, trimming existing splits around breaks leaves the result unchanged. Leaves is changed
    ''' in place, and new records are appended to it.
    ''' </summary>
    Public Function ProcessLeaveRequests(ByVal pFrm As Form, ByRef Leaves As clsLeaveDates, ByVal pStaff As String, ByVal pType As String, ByVal pStartOfWeek As Date, ByVal pEndOfWeek As Date, Optional ByRef pMsgs As List(Of String) = Nothing, Optional ByVal pCounting As Boolean = False, Optional ByVal pViewing As Boolean = False, Optional ByVal pLeaveID As Int64 = 0) As Boolean
        'fills leave data for the requested dates from the staff member's roster
        Dim rResult As Boolean
        Dim lRoster As List(Of clStaffExt.clShiftTemplate)
        Dim sStaffCode As String
        Dim bNewMsgs As Boolean
        Dim bCleared As Boolean
        Dim bHadSplits As Boolean
        Dim dIndex As SortedList(Of Date, Integer)
        Dim iTotalSplits As Integer
        Dim iX As Integer
        Dim iY As Integer
        Dim sPayType As String
        Dim lDepartments As List(Of String)
        Dim sDepartment As String
        Dim dStaffStartDate As Date
        Dim lLeaves As List(Of clsLeaveDates.clsLeaveDate)
        Dim iTotalDays As Int64
        Dim iDay As Int64
        Dim dDay As Date
        Dim iWeek As Integer
        Dim dCurrentDate As Date
        Dim pd As TimeSpan
        Dim iLeaveIndex As Integer
        Dim dLeave As Date
        Dim iIndex As Integer
        Dim iIdx As Integer
        Dim dDate As Date
        Dim iWeekIndex As Integer
        Dim iDayIndex As Integer
        Dim bFound As Boolean
        Dim iLeave As Integer
        Dim dcurrentleave As clsLeaveDates.clsLeaveDate
        Dim oDay As clStaffExt.clDay
        Dim iSplit As Integer
        Dim TotalMins As Integer
        Dim iSplits As Integer
        Dim oShift As clSubmitted.clPaidSplit
        Dim sTempDepartment As String
        Dim oDailySplits As List(Of clPeriod)
        Dim iC As Integer
        Dim oNewSplit As clPeriod
        Dim iGap As Integer
        Dim oGap As clPeriod
        Dim iListSplit As Integer
        Dim oLeaveSplit As clRoster.clSplit
        Dim oSpan As clPeriod
        Dim tEndTime As clTime
        Dim oLeaveShift As clSubmitted.clPaidSplit
        Dim tleaveShiftStruct As modSubmitted.clShiftStruct
        Dim oNewLeave As clsLeaveDates.clsLeaveDate
        Dim tds As clStaffExt.clDay
        Dim iD As Integer
        Dim oNewShift As clSubmitted.clPaidSplit
        Dim sMsg As String
        Dim iL As Integer
        Dim dLeaveFrom As Date
        Dim sPrompt As String
        Dim iB As Integer
        Dim dCurrentLeaveStart As Date
        Dim sMessage As String
        Dim sSummary As String

        rResult = False
        sStaffCode = pStaff
        ' Remembers whether the message list was created here. If the caller passed its own list,
        ' the caller is left to display it and the final dialogs are skipped.
        bNewMsgs = pMsgs Is Nothing
        If pMsgs Is Nothing Then
            pMsgs = New List(Of String)
        End If
        bCleared = False
        bHadSplits = False
        dIndex = New SortedList(Of Date, Integer)

        ' The same LeaveTemplate.Use flag must also drive the start date and day-index choices
        ' below, so that week and day positions refer to the same roster.
        If _comodFiles.SiteSettings.LeaveTemplate.Use Then
            lRoster = BuildShiftTemplates(sStaffCode)
        Else
            lRoster = RosterRules2.StaffRosterHelpers.GetStaffShiftTemplates(sStaffCode)
        End If

        ' Adds up the splits over all seven days of every roster week. A roster with no shifts at
        ' all skips every step and returns False.
        iTotalSplits = 0
        For iX = 0 To lRoster.Count - 1
            For iY = 0 To 6
                iTotalSplits = iTotalSplits + lRoster(iX).Days(iY).Splits.Count
            Next
        Next

        If lRoster.Count > 0 Then
            If iTotalSplits > 0 Then
                sPayType = pType
                ' Only the first department is used. It is the fallback for roster splits that
                ' carry no department of their own.
                lDepartments = RosterRules2.StaffRosterHelpers.GetStaffDepartments(modSession.Username, sStaffCode)
                sDepartment = ""
                If lDepartments.Count > 0 Then
                    sDepartment = lDepartments(0)
                End If

                'get the min start date for this roster
                If _comodFiles.SiteSettings.LeaveTemplate.Use Then
                    dStaffStartDate = _comodFiles.SiteSettings.LeaveTemplate.StartDate
                Else
                    dStaffStartDate = ParseDateWithFormat(modSession.Username, sStaffCode)
                End If

                ' Only this staff member's leave records are searched when filling. The later
                ' clearing loops scan the full Leaves collection and filter by staff code
                ' themselves.
                lLeaves = Leaves.getLeaveFromStaffCode(sStaffCode)

                ' In viewing mode only dates that already have leave inside the range are indexed.
                ' Otherwise every date from start to end inclusive is indexed, so Monday to Sunday
                ' gives a DateDiff of 6 and seven entries.
                If pViewing Then
                    For iLeaveIndex = 0 To lLeaves.Count - 1
                        If lLeaves(iLeaveIndex).getStaffCode = sStaffCode Then
                            dCurrentDate = lLeaves(iLeaveIndex).getDateOfLeave
                            dLeave = dCurrentDate.Date
                            If dLeave >= pStartOfWeek.Date AndAlso dLeave <= pEndOfWeek.Date Then
                                iIndex = -1
                                pd = dLeave - dStaffStartDate
                                If pd.Days >= 0 Then
                                    pd = dLeave - dStaffStartDate
                                    ' Converts days since the roster start into a zero-based week
                                    ' number. Days 0 to 6 give Ceiling(1/7 to 7/7) - 1 = 0, and
                                    ' day 14 gives Ceiling(15/7) - 1 = 2. Taking Mod the number of
                                    ' roster weeks turns that into 0 for a two-week rotation.
                                    iIndex = CInt(Math.Ceiling((pd.Days + 1) / 7) - 1)
                                    iIndex = iIndex Mod lRoster.Count
                                End If
                                ' Two leave records for this staff on the same date give the
                                ' same key, so the date is entered only once.
                                dIndex(dLeave) = iIndex
                            End If
                        End If
                    Next
                Else
                    ' Every date is distinct here, so Add cannot meet a duplicate key. Dates
                    ' before the roster start keep a week index of -1.
                    iTotalDays = DateDiff(DateInterval.Day, pStartOfWeek, pEndOfWeek)
                    For iDay = 0 To iTotalDays
                        dCurrentDate = pStartOfWeek.AddDays(iDay)
                        dDay = dCurrentDate.Date
                        iWeek = -1
                        pd = dDay - dStaffStartDate
                        If pd.Days >= 0 Then
                            pd = dDay - dStaffStartDate
                            ' Uses the same week arithmetic as the viewing branch, so both modes
                            ' map a given date to the same roster week.
                            iWeek = CInt(Math.Ceiling((pd.Days + 1) / 7) - 1)
                            iWeek = iWeek Mod lRoster.Count
                        End If
                        dIndex.Add(dDay, iWeek)
                    Next
                End If

                ' SortedList keys come back in date order, so the dates are processed
                ' chronologically.
                For iIdx = 0 To dIndex.Count - 1
                    dDate = dIndex.Keys(iIdx)
                    iWeekIndex = dIndex(dDate)
                    ' Dates before the roster start date are skipped entirely: nothing is filled,
                    ' trimmed or cleared for them.
                    If dDate >= dStaffStartDate.Date Then
                        If _comodFiles.SiteSettings.LeaveTemplate.Use Then
                            iDayIndex = GetRosterDayIndex(dDate)
                        Else
                            ' With Monday as the first day, Monday gives 1 and becomes index 0,
                            ' and Sunday becomes index 6, matching the Days(0 to 6) array.
                            iDayIndex = Weekday(dDate, FirstDayOfWeek.Monday) - 1
                        End If

                        ' The branch runs only for a valid week whose matching roster day has
                        ' shifts. Every other date falls through to the clearing branch at the
                        ' bottom.
                        If iWeekIndex >= 0 AndAlso iWeekIndex <= lRoster.Count AndAlso lRoster(iWeekIndex).Days(iDayIndex).Splits.Count > 0 Then
                            bFound = False
                            For iLeave = 0 To lLeaves.Count - 1
                                dcurrentleave = lLeaves(iLeave)
                                If dcurrentleave.getDateOfLeave = dDate And Not dcurrentleave.DeleteThisDate Then
                                    dcurrentleave.DeleteThisDate = False
                                    oDay = lRoster(iWeekIndex).Days(iDayIndex)
                                    ' TotalMins is the total rostered minutes for the day, summed
                                    ' over its splits.
                                    TotalMins = 0
                                    For iSplit = 0 To oDay.Splits.Count - 1
                                        TotalMins = TotalMins + GetPeriodMinutes(oDay.Splits(iSplit).Span)
                                    Next

                                    ' Counting mode keeps the record's existing splits and only
                                    ' trims them around the breaks between rostered shifts. The
                                    ' other mode replaces them with the roster day's shifts.
                                    If pCounting Then
                                        If oDay.Splits.Count > 1 Then
                                            sTempDepartment = sDepartment
                                            'collect the breaks between the day's split shifts
                                            oDailySplits = New List(Of clPeriod)
                                            ' Each break runs from the end of one split to the
                                            ' start of the next, so a day with n splits gives n -
                                            ' 1 breaks. The department comes from the last
                                            ' non-empty one among every split except the final
                                            ' one.
                                            For iC = 0 To oDay.Splits.Count - 1
                                                If iC + 1 < oDay.Splits.Count Then
                                                    oNewSplit = New clPeriod
                                                    oNewSplit.StartTime = oDay.Splits(iC).Span.EndTime
                                                    oNewSplit.EndTime = oDay.Splits(iC + 1).Span.StartTime
                                                    oDailySplits.Add(oNewSplit)
                                                    If oDay.Splits(iC).Department <> "" Then
                                                        sTempDepartment = oDay.Splits(iC).Department
                                                    End If
                                                End If
                                            Next

                                            'cut the breaks out of the leave splits
                                            For iGap = 0 To oDailySplits.Count - 1
                                                oGap = oDailySplits(iGap)
                                                ' Every leave split is relabelled with the day's
                                                ' department and the requested pay type, whether or
                                                ' not it overlaps a break.
                                                For iListSplit = 0 To dcurrentleave.getLeaveShiftStruct.ContainedSplits.Count - 1
                                                    oLeaveSplit = dcurrentleave.getLeaveShiftStruct.ContainedSplits(iListSplit)
                                                    oLeaveSplit.Department = sTempDepartment
                                                    oLeaveSplit.RoleType = sPayType
                                                    oSpan = oLeaveSplit.Span
                                                    ' Only pairs for which ComparePeriods returns a
                                                    ' positive value are cut. The three cases are: the
                                                    ' split ends inside the break, the split starts
                                                    ' inside it, or the split spans the whole break.
                                                    If ComparePeriods(oSpan, oGap) > 0 Then
                                                        If oSpan.EndTime >= oGap.StartTime AndAlso oSpan.EndTime <= oGap.EndTime Then
                                                            oLeaveSplit.Span.EndTime = oGap.StartTime
                                                        ElseIf oSpan.StartTime >= oGap.StartTime AndAlso oSpan.StartTime <= oGap.EndTime Then
                                                            oLeaveSplit.Span.StartTime = oGap.EndTime
                                                        ElseIf oSpan.StartTime < oGap.StartTime AndAlso oSpan.EndTime > oGap.EndTime Then
                                                            ' For shifts 09:00-12:00 and 13:00-17:00, a leave
                                                            ' split of 09:00-17:00 is shortened to 09:00-12:00.
                                                            ' A new split from 13:00 to 17:00 is then added, so
                                                            ' the break hour is no longer counted as leave.
                                                            tEndTime = oLeaveSplit.Span.EndTime
                                                            oLeaveSplit.Span.EndTime = oGap.StartTime
                                                            oLeaveShift = New clSubmitted.clPaidSplit
                                                            oLeaveShift.Span = New clPeriod(oGap.EndTime, tEndTime)
                                                            oLeaveShift.Department = sDepartment
                                                            oLeaveShift.RoleType = sPayType
                                                            dcurrentleave.getLeaveShiftStruct.AddMinutes(oLeaveShift, False)
                                                        End If
                                                    End If
                                                Next
                                            Next
                                        End If
                                        ' The first matching record ends the search, so any other
                                        ' record on the same date is left untouched.
                                        bFound = True
                                    Else
                                        ' bHadSplits notes whether splits already present were
                                        ' discarded, which adds an extra line to the closing
                                        ' summary.
                                        bHadSplits = bHadSplits Or (dcurrentleave.getLeaveShiftStruct.ContainedSplits.Count > 0)
                                        dcurrentleave.getLeaveShiftStruct.ContainedSplits.Clear()
                                        ' A record's request ID is overwritten only if it has
                                        ' none, or if a non-zero pLeaveID is given. A zero
                                        ' pLeaveID therefore never wipes an existing ID.
                                        If dcurrentleave.ReqId = 0 OrElse Val(pLeaveID) <> 0 Then
                                            dcurrentleave.ReqId = CLng(Val(pLeaveID))
                                        End If
                                        For iSplits = 0 To oDay.Splits.Count - 1
                                            oShift = New clSubmitted.clPaidSplit
                                            ' A split with a blank department takes the staff
                                            ' member's first department instead.
                                            oShift.Department = If(oDay.Splits(iSplits).Department = "", sDepartment, oDay.Splits(iSplits).Department)
                                            oShift.RoleType = sPayType
                                            oShift.Span = oDay.Splits(iSplits).Span
                                            dcurrentleave.getLeaveShiftStruct.AddMinutes(oShift, False)
                                            bFound = True
                                            rResult = True
                                        Next
                                    End If
                                    oDay = Nothing
                                End If
                                If bFound Then Exit For
                            Next

                            If Not bFound Then
                                If lRoster(iWeekIndex).Days(iDayIndex).Splits.Count > 0 Then
                                    'no leave record for this date yet, so add one from the roster
                                    tleaveShiftStruct = Nothing
                                    tds = lRoster(iWeekIndex).Days(iDayIndex)
                                    For iD = 0 To tds.Splits.Count - 1
                                        oNewShift = New clSubmitted.clPaidSplit
                                        oNewShift.Department = If(tds.Splits(iD).Department = "", sDepartment, tds.Splits(iD).Department)
                                        oNewShift.RoleType = sPayType
                                        oNewShift.Span = tds.Splits(iD).Span
                                        If tleaveShiftStruct Is Nothing Then
                                            tleaveShiftStruct = New modSubmitted.clShiftStruct(oNewShift)
                                        Else
                                            tleaveShiftStruct.AddMinutes(oNewShift, False)
                                        End If
                                        bFound = True
                                        rResult = True
                                    Next
                                    tds = Nothing
                                    ' The new record is dated with the roster date and starts out
                                    ' not marked for deletion, so later passes treat it as live
                                    ' leave.
                                    oNewLeave = New clsLeaveDates.clsLeaveDate(sStaffCode, dDate, tleaveShiftStruct)
                                    oNewLeave.DeleteThisDate = False
                                    If oNewLeave.ReqId = 0 OrElse Val(pLeaveID) <> 0 Then
                                        oNewLeave.ReqId = CLng(Val(pLeaveID))
                                    End If
                                    Leaves.Add(oNewLeave)
                                ElseIf lRoster(iWeekIndex).Days(iDayIndex).Splits.Count = 0 Then
                                    sMsg = ""
                                    For iL = 0 To Leaves.Count - 1
                                        dLeaveFrom = Leaves(iL).getDateOfLeave
                                        If Leaves(iL).getStaffCode = sStaffCode AndAlso dLeaveFrom = dDate And Not Leaves(iL).DeleteThisDate Then
                                            Leaves(iL).DeleteThisDate = True
                                            sMsg = StringTable.StringTable.GetMessageText(836310) & dDate.ToString(StringTable.StringTable.GetMessageText(67538))
                                            sMsg = sMsg & StringTable.StringTable.GetMessageText(836336)
                                            pMsgs.Add(sMsg)
                                            Leaves(iL).getLeaveShiftStruct.ContainedSplits.Clear()
                                            rResult = True
                                            If Leaves(iL).ReqId = 0 OrElse Val(pLeaveID) <> 0 Then
                                                Leaves(iL).ReqId = CLng(Val(pLeaveID))
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            ' This branch handles a date whose week index is invalid or whose
                            ' roster day has no shifts. Only the first live leave record for this
                            ' staff member on that date is handled, because of the Exit For below.
                            sPrompt = ""
                            For iB = 0 To Leaves.Count - 1
                                dCurrentLeaveStart = Leaves(iB).getDateOfLeave
                                If Leaves(iB).getStaffCode = sStaffCode AndAlso dCurrentLeaveStart = dDate AndAlso Not Leaves(iB).DeleteThisDate Then
                                    If pCounting Then
                                        sPrompt = StringTable.StringTable.GetMessageText(836436) & dDate.ToString(StringTable.StringTable.GetMessageText(836490)) & StringTable.StringTable.GetMessageText(12150)
                                        sPrompt = sPrompt & StringTable.StringTable.GetMessageText(836528)
                                        sPrompt = sPrompt & StringTable.StringTable.GetMessageText(836618)
                                        ' DefaultButton2 makes No the default answer, so pressing
                                        ' Enter keeps the splits. The request ID is updated
                                        ' whichever answer is chosen.
                                        If MessageDialogs.MessageBoxCompat.ShowMessage(pFrm, sPrompt, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, StringTable.StringTable.GetMessageText(666260)) = DialogResult.Yes Then
                                            Leaves(iB).getLeaveShiftStruct.ContainedSplits.Clear()
                                            rResult = True
                                        End If
                                        If Leaves(iB).ReqId = 0 OrElse Val(pLeaveID) <> 0 Then
                                            Leaves(iB).ReqId = CLng(Val(pLeaveID))
                                        End If
                                    Else
                                        ' Outside counting mode the record is cleared without
                                        ' asking. bCleared notes whether any split was actually
                                        ' removed, for the summary.
                                        bCleared = bCleared Or (Leaves(iB).getLeaveShiftStruct.ContainedSplits.Count > 0)
                                        Leaves(iB).getLeaveShiftStruct.ContainedSplits.Clear()
                                        If Leaves(iB).ReqId = 0 OrElse Val(pLeaveID) <> 0 Then
                                            Leaves(iB).ReqId = CLng(Val(pLeaveID))
                                        End If
                                        rResult = True
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Next

                ' The two summaries differ only in whether messages were collected during the run.
                ' Each one appends optional lines depending on whether splits were cleared or
                ' replaced.
                If rResult Then
                    If pMsgs.Count > 0 AndAlso bNewMsgs Then
                        sMessage = StringTable.StringTable.GetMessageText(836674)
                        If bCleared Then
                            sMessage = sMessage & StringTable.StringTable.GetMessageText(836732)
                        End If
                        If bHadSplits Then
                            sMessage = sMessage & StringTable.StringTable.GetMessageText(836818)
                        End If
                        MessageDialogs.MessageBoxCompat.ShowMessage(pFrm, sMessage, MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(837002))
                    ElseIf bNewMsgs Then
                        sSummary = StringTable.StringTable.GetMessageText(836674)
                        If bCleared Then
                            sSummary = sSummary & StringTable.StringTable.GetMessageText(837034)
                        End If
                        If bHadSplits Then
                            sSummary &= StringTable.StringTable.GetMessageText(836818)
                        End If
                        MessageDialogs.MessageBoxCompat.ShowMessage(pFrm, sSummary, MsgBoxStyle.OkOnly, StringTable.StringTable.GetMessageText(837002))
                    End If
                End If
            End If
        End If

        Return rResult

    End Function

End Module
End Namespace
