' Builds a seven-day roster text message for one staff member and adds it to the form's main list
' view as a row ready for sending. The mobile number and pay group are looked up first, and a
' header is built from the date and an optional registration line. For each day, splits that sit
' close together are merged, then rendered as start/end ranges or special labels. The finished
' text fills the row's tooltip and second column, and an SMS object supplies the usage count for
' the third column; the mobile number goes in the tag and the caller's flag sets the check.
Namespace WelroDex
    Partial Public Class frmSMSSend
        Inherits Form

        Private Sub BuildRosterSmsSummary(TodayDate As Date, thisEntry As clHoursRoster, ByVal rowsRow As Integer, ByVal thisStaff As clStaff.Entry, ByVal DayID As Integer, ByVal Initials As String, Checked As Boolean)
            ' The number is normalised before the empty check below, so a value that normalises to
            ' nothing also skips this staff member.
            Dim MobileNumber As String = NormaliseIntegerText(CStr(GetStaffMobileNo(thisStaff)))
            ' The pay group is picked by the current time, not by TodayDate, and its role list
            ' decides both merging and leave display below.
            Dim thisGroup As clGroups.clPayGroup = CType(GetGroupAt(_comodFiles.Groups, GetCurrentTime()), clGroups.clPayGroup)
            ' Staff with no mobile number get no message and no list row.
            If MobileNumber = "" Then Exit Sub

            Dim RegLine As String = ""
            ' Any failure reading the registration line leaves RegLine empty, and the header part
            ' that uses it is then left out of ScheduleText.
            Try
                RegLine = _comodFiles.GarviDex.RegLine1
            Catch
            End Try

            Dim ScheduleText As String = CStr(ConcatStrings4(GetResourceObject(521502), FormatValue(TodayDate, GetResourceObject(22826)), If(CompareStrings(RegLine, "", False) = 0, "", ConcatStrings2(GetResourceObject(126568), RegLine)), GetResourceObject(12150)))
            Dim thisDay As clHoursRoster.clDay
            Dim StartTime As String
            Dim EndTime As String

            ' Seven passes, DayID through DayID + 6. With DayID = 0 the dates run from TodayDate
            ' to TodayDate + 6, because AddDays uses thisDayID itself.
            For thisDayID As Integer = DayID To DayID + 6
                ' Merging works on the result of Clone, so removals below act on thisSplits rather
                ' than on the roster day's own split list.
                Dim thisSplits As clHoursRoster.clSplits = _comodMain.Clone(Of clHoursRoster.clSplits)(thisEntry.Rows(rowsRow).Days(thisDayID).RosterSplits)

                'combine the splits, they madee a mistake
                For I As Integer = thisSplits.Count - 1 To 1 Step -1
                    Dim mergeRoleIDX As Integer = GetPayGroupRoleIndex(thisGroup, thisSplits(I).RoleType, thisStaff.PayGroup)
                    ' Merge when both splits share a role type, or when the later split's role is
                    ' a non-leave role in the pay group.
                    If CompareStrings(thisSplits(I).RoleType, thisSplits(I - 1).RoleType, False) = 0 OrElse (mergeRoleIDX <> -1 AndAlso Not thisGroup.Roles(mergeRoleIDX).IsLeave) Then
                        If thisSplits(I).Span.StartTime - thisSplits(I - 1).Span.EndTime <= GetSplitBreakDifferential(_comodFiles.GarviDex) Then
                            ' An ending that runs to close or to required moves back onto the
                            ' surviving earlier split, so its label still shows after the later
                            ' split is removed.
                            Select Case thisSplits(I).EndShiftType
                                Case modEnums.enmSplitEnds.UNTIL_CLOSE, modEnums.enmSplitEnds.UNTIL_REQUIRED, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                    thisSplits(I - 1).EndShiftType = thisSplits(I).EndShiftType
                                Case modEnums.enmSplitEnds.FROM_OPEN, modEnums.enmSplitEnds.FIRST_PATIENT
                                    thisSplits(I).EndShiftType = thisSplits(I - 1).EndShiftType
                            End Select
                            thisSplits(I - 1).Span.EndTime = New clTime(thisSplits(I).Span.EndTime)
                            thisSplits.RemoveAt(I)
                        End If
                    End If
                Next

                ' Each day starts with its formatted date followed by a fixed separator text.
                ScheduleText = CStr(ConcatStrings3(ScheduleText, FormatValue(TodayDate.AddDays(thisDayID), Global.StringTable.StringTable.GetMessageText(52292)), Global.StringTable.StringTable.GetMessageText(4832)))
                thisDay = thisEntry.Rows(rowsRow).Days(thisDayID)
                ' This tests the roster day's own splits, while the loop below renders the merged
                ' thisSplits.
                If thisDay.RosterSplits Is Nothing OrElse GetSplitCount(thisDay.RosterSplits) = 0 Then
                    ScheduleText = CStr(ConcatStrings2(ScheduleText, Global.StringTable.StringTable.GetMessageText(72632)))
                Else
                    'format the text to display on schedule
                    For J As Integer = 0 To GetSplitCount(thisSplits) - 1
                        StartTime = thisSplits(J).Span.StartTime.ToString(True, False)
                        EndTime = thisSplits(J).Span.EndTime.ToString(True, False)
                        Select Case thisSplits(J).EndShiftType
                            ' Special end types swap the clock times for label text. Open and
                            ' first-patient labels replace only the first split's start (J = 0),
                            ' and close labels usually replace only the last split's end.
                            Case modEnums.enmSplitEnds.UNTIL_CLOSE
                                EndTime = Global.StringTable.StringTable.GetMessageText(36414)
                            Case modEnums.enmSplitEnds.UNTIL_REQUIRED
                                EndTime = Global.StringTable.StringTable.GetMessageText(247614)
                            Case modEnums.enmSplitEnds.FROM_OPEN
                                If J = 0 Then StartTime = CStr(GetResourceObject(26142))
                            Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                                If J = 0 Then StartTime = CStr(GetResourceObject(26142))
                                If J = thisSplits.Count - 1 Then EndTime = CStr(GetResourceObject(36414))
                            Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                                If J = 0 Then StartTime = CStr(GetResourceObject(26142))
                                ' OrElse short-circuits, so thisSplits(J + 1) is read only when J
                                ' is not the last index. The required label is shown when the next
                                ' split starts more than the break differential later.
                                If thisSplits.Count = 1 OrElse J = thisSplits.Count - 1 OrElse CompareTimes(thisSplits(J + 1).Span.StartTime, thisSplits(J).Span.EndTime) > GetSplitBreakDifferential(_comodFiles.GarviDex) Then
                                    EndTime = CStr(GetResourceObject(247614))
                                End If
                            Case modEnums.enmSplitEnds.FIRST_PATIENT
                                If J = 0 Then StartTime = Global.StringTable.StringTable.GetMessageText(247626)
                            Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                                If J = 0 Then StartTime = CStr(GetResourceObject(247626))
                                If J = GetSplitCount(thisSplits) - 1 Then EndTime = CStr(GetResourceObject(36414))
                            Case modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                                If J = 0 Then StartTime = CStr(GetResourceObject(247626))
                                If GetSplitCount(thisSplits) = 1 OrElse J = GetSplitCount(thisSplits) - 1 OrElse thisSplits(J + 1).Span.StartTime - thisSplits(J).Span.EndTime > GetSplitBreakDifferential(_comodFiles.GarviDex) Then
                                    EndTime = CStr(GetResourceObject(247614))
                                End If
                        End Select

                        ' Splits not flagged for SMS add no text at all, including no trailing
                        ' separator.
                        If thisSplits(J).SendOnSMS Then
                            Dim thisRoleIDX As Integer = GetPayGroupRoleIndex(thisGroup, thisSplits(J).RoleType, thisStaff.PayGroup)
                            ' A non-empty role that is a leave role in the staff member's pay
                            ' group, and that passes the end-type test, is shown by its role type
                            ' instead of a time range.
                            If CompareStrings(thisSplits(J).RoleType, "", False) <> 0 AndAlso thisRoleIDX <> -1 AndAlso thisGroup.Roles(thisRoleIDX).IsLeave AndAlso CInt(thisSplits(J).EndShiftType) = ParseDouble("") Then
                                ScheduleText &= thisSplits(J).RoleType
                            Else
                                ScheduleText = CStr(ConcatStrings4(ScheduleText, StartTime, Global.StringTable.StringTable.GetMessageText(25248), EndTime))
                            End If
                            If J < GetSplitCount(thisSplits) - 1 Then
                                ScheduleText = CStr(ConcatStrings2(ScheduleText, GetResourceObject(21468)))
                            End If
                        End If
                    Next
                End If
                thisDay = Nothing
                ' The day separator goes between days only, never after the seventh.
                If thisDayID < DayID + 6 Then
                    ScheduleText = CStr(ConcatStrings2(ScheduleText, GetResourceObject(12150)))
                End If
            Next

            ' The message is built with an empty recipient, only to read UsageCount for the third
            ' column.
            Dim thisSMS As New ClickSend.SMSMessage("", ScheduleText)
            Dim thisListViewItem As ListViewItem = CType(AddListViewItem(GetListViewItems(GetMainListView(Me)), Initials), ListViewItem)
            thisListViewItem.ToolTipText = ScheduleText
            AddSubItem(GetListViewItemSubItems(thisListViewItem), ScheduleText)
            thisListViewItem.SubItems.Add(CStr(IntToString(thisSMS.UsageCount)))
            ' The mobile number is kept in the tag rather than shown, and Checked sets the row's
            ' initial check state.
            SetListViewItemTag(thisListViewItem, MobileNumber)
            SetListViewItemChecked(thisListViewItem, Checked)
        End Sub

    End Class
End Namespace
