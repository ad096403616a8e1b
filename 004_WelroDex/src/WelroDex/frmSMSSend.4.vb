' Builds one row of the SMS send list for a staff member, with a roster text for the day chosen in
' the publish-date box. The text is built from message-table strings and the staff member's shift
' splits for that day. Adjacent splits are merged on a cloned copy, so the stored roster keeps its
' own splits, and end-type rules replace clock times with open, first-patient, close or
' until-required wording. The finished text becomes a row in the main list view, together with the
' message's usage count. GetCloseText maps a single end type to the same close wording.
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmSMSSend
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns with no row when the staff mobile number normalises to an empty string; otherwise
    ''' adds exactly one checked or unchecked list item.
    ''' </summary>
    Private Sub BuildSmsListItems(aPublishDate As Date, aRoster As clHoursRoster, aRowIndex As Integer, aStaff As clStaff.Entry, aPhoneRow As Integer, aPhoneNumber As String, Checked As Boolean)
        Dim lText As String
        Dim lPhoneNumber As String
        Dim lGroup As clGroups.clPayGroup
        Dim lRegLine As String
        Dim lPublishDate As Date
        Dim lDay As Integer
        Dim lDayRoster As clHoursRoster.clDay
        Dim lSplits As clHoursRoster.clSplits
        Dim lPatient As Integer
        Dim i As Integer
        Dim lRoleIndex As Integer
        Dim lSplitRoleIndex As Integer
        Dim lOpenTime As String
        Dim lCloseTime As String
        Dim lMessage As ClickSend.SMSMessage

        lPhoneNumber = NormaliseIntegerText(CStr(GetStaffMobileNo(aStaff)))
        ' Roles are looked up in the pay group in force at the current time, not the publish date,
        ' and are used to tell leave roles from working roles.
        lGroup = CType(GetGroupAt(_comodFiles.Groups, GetCurrentTime()), clGroups.clPayGroup)
        If lPhoneNumber = "" Then Exit Sub

        lRegLine = ""
        Try
            ' Any exception while reading the reg line leaves it empty, and the reg part of the
            ' header is then left out.
            lRegLine = _comodFiles.GarviDex.RegLine1
        Catch ex As Exception
        End Try

        lPublishDate = CDate(cboPublishDate.Text)
        ' DateDiff gives the combo date minus aPublishDate in days, for example aPublishDate on
        ' the 3rd and a combo date on the 5th give 2, which selects Days(2).
        lDay = CInt(DateDiff(DateInterval.Day, aPublishDate, lPublishDate))

        lText = StringResources2.StringTable.GetMessageText(745648) _
                & Format(lPublishDate, StringResources2.StringTable.GetMessageText(745676)) _
                & lPublishDate.Date.Day _
                & StringResources2.StringTable.GetMessageText(17368) _
                & lPublishDate.Date.Month _
                & If(lRegLine = "", "", StringResources2.StringTable.GetMessageText(189260) & lRegLine) _
                & StringResources2.StringTable.GetMessageText(4832)

        ' A combo date before aPublishDate wraps into the week, so -2 becomes 5.
        If lDay < 0 Then lDay += 7

        ' Merging removes splits, so it works on a clone and leaves the roster's own day
        ' untouched.
        lSplits = _comodMain.Clone(aRoster.Rows(aRowIndex).Days(lDay).RosterSplits)

        'merge shifts of the same role that follow each other
        For lPatient = lSplits.Count - 1 To 1 Step -1
            ' The loop walks backwards, so removing index lPatient never shifts the indices still
            ' to visit, and a chain of splits collapses into the earliest one.
            lRoleIndex = lGroup.IndexOfRole(lSplits(lPatient).RoleType, aStaff.PayGroup)
            ' Splits merge when they share a role, or when the later split's role is a known
            ' non-leave role.
            If lSplits(lPatient).RoleType = lSplits(lPatient - 1).RoleType OrElse (lRoleIndex <> -1 AndAlso Not lGroup.Roles(lRoleIndex).IsLeave) Then
                ' A gap larger than the split break differential keeps the splits apart;
                ' 09:00-12:00 and 12:30-17:00 become 09:00-17:00 when the gap is within it.
                If Not (lSplits(lPatient).Span.StartTime - lSplits(lPatient - 1).Span.EndTime > GetSplitBreakDifferential(_comodFiles.GarviDex)) Then
                    ' Close-style end types move back onto the surviving earlier split, while
                    ' open-style ones take the earlier split's end type.
                    Select Case lSplits(lPatient).EndShiftType
                        Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.UNTIL_REQUIRED, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                            lSplits(lPatient - 1).EndShiftType = lSplits(lPatient).EndShiftType
                        Case enmSplitEnds.FROM_OPEN, enmSplitEnds.FIRST_PATIENT
                            lSplits(lPatient).EndShiftType = lSplits(lPatient - 1).EndShiftType
                    End Select
                    lSplits(lPatient - 1).Span.EndTime = New clTime(lSplits(lPatient).Span.EndTime)
                    RemoveSplitAt(lSplits, lPatient)
                End If
            End If
        Next

        lDayRoster = aRoster.Rows(aRowIndex).Days(lDay)
        GetDayRosterBreakMinutes(lDayRoster)

        ' The empty check uses the stored day, but the text is built from the merged clone.
        If lDayRoster.RosterSplits IsNot Nothing AndAlso lDayRoster.RosterSplits.Count <> 0 Then
            For i = 0 To lSplits.Count - 1
                lOpenTime = lSplits(i).Span.StartTime.ToString(True, False)
                lCloseTime = lSplits(i).Span.EndTime.ToString(True, False)

                Select Case lSplits(i).EndShiftType
                    Case enmSplitEnds.UNTIL_CLOSE
                        lCloseTime = StringResources2.StringTable.GetMessageText(36414)
                    Case enmSplitEnds.UNTIL_REQUIRED
                        lCloseTime = StringResources2.StringTable.GetMessageText(247614)
                    Case enmSplitEnds.FROM_OPEN
                        If i = 0 Then lOpenTime = StringResources2.StringTable.GetMessageText(26142)
                    Case enmSplitEnds.FROM_OPEN_UNTIL_CLOSE
                        If i = 0 Then lOpenTime = StringResources2.StringTable.GetMessageText(26142)
                        If i = lSplits.Count - 1 Then lCloseTime = StringResources2.StringTable.GetMessageText(36414)
                    Case enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                        If i = 0 Then lOpenTime = StringResources2.StringTable.GetMessageText(26142)
                        ' Until-required wording is shown only at the last split or where a real
                        ' break follows, so merged-looking adjacent splits keep their clock time.
                        If lSplits.Count = 1 OrElse i = lSplits.Count - 1 OrElse lSplits(i + 1).Span.StartTime - lSplits(i).Span.EndTime > GetSplitBreakDifferential(_comodFiles.GarviDex) Then
                            lCloseTime = StringResources2.StringTable.GetMessageText(247614)
                        End If
                    Case enmSplitEnds.FIRST_PATIENT
                        If i = 0 Then lOpenTime = StringResources2.StringTable.GetMessageText(247626)
                    Case enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                        If i = 0 Then lOpenTime = StringResources2.StringTable.GetMessageText(247626)
                        If i = lSplits.Count - 1 Then lCloseTime = StringResources2.StringTable.GetMessageText(36414)
                    Case enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                        If i = 0 Then lOpenTime = StringResources2.StringTable.GetMessageText(247626)
                        If lSplits.Count = 1 OrElse i = lSplits.Count - 1 OrElse lSplits(i + 1).Span.StartTime - lSplits(i).Span.EndTime > GetSplitBreakDifferential(_comodFiles.GarviDex) Then
                            lCloseTime = StringResources2.StringTable.GetMessageText(247614)
                        End If
                End Select

                If lSplits(i).SendOnSMS Then
                    lSplitRoleIndex = lGroup.IndexOfRole(lSplits(i).RoleType, aStaff.PayGroup)
                    ' A leave role with no end type shows the role name instead of times.
                    If lSplits(i).RoleType <> "" AndAlso lSplitRoleIndex <> -1 AndAlso lGroup.Roles(lSplitRoleIndex).IsLeave AndAlso lSplits(i).EndShiftType = "" Then
                        lText &= lSplits(i).RoleType
                    Else
                        lText = lText & lOpenTime & StringResources2.StringTable.GetMessageText(25248) & lCloseTime
                    End If
                    ' The separator depends only on position, so it is added after every split
                    ' except the last.
                    If i < lSplits.Count - 1 Then lText &= StringResources2.StringTable.GetMessageText(21468)
                End If
            Next
        Else
            ' A day with no splits gets a fixed message-table line in place of times.
            lText &= StringResources2.StringTable.GetMessageText(72632)
        End If

        lDayRoster = Nothing

        ' The message is created with an empty recipient only to read its UsageCount for the third
        ' column.
        lMessage = New ClickSend.SMSMessage("", lText)

        Dim lItem As ListViewItem = CType(GetMainListView(Me), ListView).Items.Add(aPhoneNumber)
        lItem.ToolTipText = lText
        lItem.SubItems.Add(lText)
        lItem.SubItems.Add(lMessage.UsageCount)
        ' The tag holds the normalised number, while the visible text keeps aPhoneNumber as given.
        lItem.Tag = lPhoneNumber
        lItem.Checked = Checked
    End Sub

    ''' <summary>
    ''' Close-style end types map to close or until-required wording; any other end type returns
    ''' aTime unchanged.
    ''' </summary>
    Private Function GetCloseText(aEndType As enmSplitEnds, aTime As String) As String
        Select Case aEndType
            Case enmSplitEnds.UNTIL_CLOSE, enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                Return StringResources2.StringTable.GetMessageText(36414)
            Case enmSplitEnds.UNTIL_REQUIRED, enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED, enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                Return StringResources2.StringTable.GetMessageText(247614)
            Case Else
                Return aTime
        End Select
    End Function
End Class
End Namespace
