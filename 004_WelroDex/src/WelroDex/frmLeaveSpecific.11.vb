' Builds, adjusts and displays the leave dates on the leave form for the staff member picked in
' cboStaff. GetLeaveinfoString turns a list of leave dates into one summary string and returns the
' leave minutes through its ByRef argument. The event handlers work on the shared LeaveDates list:
' they mark the selected staff member's dates deleted, trim or split leave around public holiday
' day parts, or run a chosen leave template through App.RosterHelpers.ProcessLeaveRequests. After
' editing, they call RefreshLeaveGrid, and sometimes PopulateStrips, so the grid and roster strips
' show the changed list. ApplyRowTheme colours one date label using a day-off flag and the capture
' state.
Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region
#Region "Fill Leave info into label/s"

    ''' <summary>
    ''' Builds one entry per leave date that has splits, in the form "Date: ..., from S to E as Role
    ''' for H.HH hours[, then ...][ - DAY OFF];". Dates with no splits add nothing. Minutes of dates
    ''' marked DeleteThisDate still appear in the text but are not added to the total.
    ''' </summary>
    Public Function GetLeaveinfoString(AllReqList As List(Of clsLeaveDates.clsLeaveDate), ByRef TotalMinutesOnLeave As Integer, Optional ListOfChangedDates As List(Of clsLeaveDates.clsLeaveDate) = Nothing) As String
        ' An empty result means no date had splits. In that case TotalMinutesOnLeave is left as
        ' the caller passed it.
        Dim returntext As String = ""
        'a counter to keep the total minutes on leave
        Dim minutesOnLeave As Integer = 0
        For iLeaveDates As Integer = 0 To AllReqList.Count - 1
            Dim splitcount = AllReqList(iLeaveDates).getLeaveShiftStruct.ContainedSplits.Count
            If splitcount > 0 Then
                returntext &= "Date: " & AllReqList(iLeaveDates).getDateOfLeave.ToString("d MMM yyyy")
                ' Groups the date's splits by RoleType, keeping splits in their ContainedSplits
                ' order within each group. Each role then produces one "from ... to ..." segment.
                Dim SortedListIndexedByRoleType As New clUnSortedList(Of String, List(Of clRoster.clSplit))
                For i As Integer = 0 To splitcount - 1
                    Dim key As String = AllReqList(iLeaveDates).getLeaveShiftStruct.ContainedSplits(i).RoleType
                    If Not SortedListIndexedByRoleType.ContainsKey(key) Then
                        SortedListIndexedByRoleType.Add(key, New List(Of clRoster.clSplit))
                    End If
                    SortedListIndexedByRoleType.Item(key).Add(AllReqList(iLeaveDates).getLeaveShiftStruct.ContainedSplits(i))
                Next
                For index As Long = 0 To SortedListIndexedByRoleType.Count - 1
                    Dim value As String = SortedListIndexedByRoleType.Keys(CInt(index))
                    ' The first and last splits are taken by list position, not by time. The
                    ' printed range is therefore the first split's start to the last split's end,
                    ' as stored.
                    Dim FirstSplitPeriod = SortedListIndexedByRoleType(value)(0)
                    Dim LastSplitPeriod = SortedListIndexedByRoleType(value)(SortedListIndexedByRoleType(value).Count - 1)
                    Dim iMinutesOfShift = 0
                    For iSplit As Integer = 0 To SortedListIndexedByRoleType(value).Count - 1
                        ' Hours are the sum of each split's own minutes, so gaps between splits
                        ' are not counted. For example, splits 09:00–12:00 and 13:00–17:00 give
                        ' 180 + 240 = 420.
                        iMinutesOfShift += SortedListIndexedByRoleType(value)(iSplit).Span.Minutes
                    Next
                    ' The break is subtracted once per role group, and only when the group total
                    ' is above the threshold. With a threshold of 300 and a 30-minute break, 420
                    ' becomes 390 and prints as "6.50 hours".
                    If SiteSettings.Breaks.Use AndAlso
                                    iMinutesOfShift > SiteSettings.Breaks.InsertWhenLongerThan Then
                        iMinutesOfShift = iMinutesOfShift - SiteSettings.Breaks.InsertMinutes
                    End If
                    If AllReqList(iLeaveDates).DeleteThisDate = False Then

                        minutesOnLeave = minutesOnLeave + iMinutesOfShift

                    End If
                    returntext &= ", from " & FirstSplitPeriod.Span.StartTime.ToString
                    returntext &= " to " & LastSplitPeriod.Span.EndTime.ToString &
                                    " as " & value & " for " & Format((iMinutesOfShift / 60), "0.00") & " hours"
                    ' ", then" joins role segments but is left off after the last one.
                    If index < SortedListIndexedByRoleType.Count - 1 Then
                        returntext &= ", then"
                    End If
                Next
                If AllReqList(iLeaveDates).DeleteThisDate Then
                    returntext &= " - DAY OFF"
                Else
                    ' A note is appended for every changed-list entry with the same staff code and
                    ' date. Duplicate entries therefore repeat the note.
                    If Not ListOfChangedDates Is Nothing Then
                        For iChangedList As Integer = 0 To ListOfChangedDates.Count - 1
                            'There is no difference in dates, but there is a difference in shifts to what was requested
                            '(not a leave day, but a different shift or times)
                            If AllReqList(iLeaveDates).getStaffCode = ListOfChangedDates(iChangedList).getStaffCode AndAlso
                                AllReqList(iLeaveDates).getDateOfLeave = ListOfChangedDates(iChangedList).getDateOfLeave Then
                                returntext &= " - In Roster Leave Form there was a change to shift or times " &
                                    "of requested shift - changes have been made"

                            End If
                        Next
                    End If
                End If
                returntext &= ";"
            End If
        Next
        ' Only the total counted here is written back through the ByRef argument.
        If returntext <> "" Then
            TotalMinutesOnLeave = minutesOnLeave
        End If
        Return returntext
    End Function

#End Region

    Private Sub RestoreManualTimeSetting(sender As System.Object, e As System.EventArgs)
        ' Copies the form's unsaved-changes flag into the global manual-time setting.
        GlobalSettings.Roster.EnableManualTime = HasUnsavedChanges
    End Sub

    ''' <summary>
    ''' Marks every LeaveDates entry of the selected staff member as deleted. It does not remove
    ''' them, so GetLeaveinfoString later reports them as DAY OFF. The grid and all roster strips
    ''' are redrawn only if at least one entry matched.
    ''' </summary>
    Private Sub RefreshStaffRows(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cStaffCode As String = CStr(Me.cboStaff.SelectedKey)
        Dim StaffFound As Boolean = False
        Dim iLeaveDateDelete As Integer
        For iLeaveDateDelete = 0 To Me.LeaveDates.Count - 1
            ' ReadLeaveDate is called for every entry, whichever staff member it belongs to. Its
            ' return value is not used here.
            ReadLeaveDate(Me.LeaveDates(iLeaveDateDelete))
            If Me.LeaveDates(iLeaveDateDelete).getStaffCode = cStaffCode Then
                Me.LeaveDates(iLeaveDateDelete).DeleteThisDate = True
                StaffFound = True
            End If
        Next
        If StaffFound Then
            RefreshLeaveGrid()
            For iStrip As Integer = 0 To Me._rosterStrips.Length - 1
                PopulateStrips(_rosterStrips(iStrip))
            Next
        End If
    End Sub

    Private Sub ShowLeaveTemplate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim staffcode As String
        staffcode = CStr(cboStaff.KeyValue(cboStaff(False)))
        Dim roledat As List(Of clStaffExt.clShiftTemplate)
        If SiteSettings.LeaveTemplate.Use Then
            ' The template list is only checked for being empty. When none exist, the handler
            ' exits before any dialog is shown.
            roledat = App.RosterHelpers.BuildShiftTemplates(staffcode)
        Else
            roledat = RosterRules2.StaffRosterHelpers.GetStaffShiftTemplates(staffcode)
        End If
        Dim TYPEDefaultRole As List(Of String)
        Dim tstartdate As String
        Dim selROle As frmLeaveTemplateSelect
        Dim cSelRole As String
        If roledat.Count <= 0 Then
            Exit Sub
        End If
        TYPEDefaultRole = AvailableRolesForStaff(staffcode, True)
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' Both dialog types are held in a frmLeaveTemplateSelect variable. The capture-state
            ' choice only changes which form is shown.
            selROle = New frmNewLookLeaveTemplateSelect(TYPEDefaultRole)
        Else
            selROle = New frmLeaveTemplateSelect(TYPEDefaultRole)

        End If
        With selROle
            tstartdate = ""
            If SiteSettings.LeaveTemplate.Use = True Then
                tstartdate = SiteSettings.LeaveTemplate.StartDate.ToString("dd dd MM yyyy")
            Else
                Dim d1 As Date = RosterRules2.StaffRosterHelpers.GetShiftTemplateStartDate(Cloud.Session.modSession.Username, staffcode)
                tstartdate = d1.ToString("dd dd MM yyyy")
            End If
            .Text = " Leave template"
            .lblInfo.Text = "Select role for Leave" & tstartdate
        End With
        ' Cancelling the dialog or confirming with an empty role leaves LeaveDates untouched.
        If selROle.ShowDialog(Me) = DialogResult.OK Then
            If selROle.SelectedRole = "" Then
                Exit Sub

            End If
            cSelRole = selROle.SelectedRole
        Else
            Exit Sub
        End If

        Dim TYPEListOfChangedDates As New List(Of String)
        ' Val returns 0 for a non-numeric PortalLeaveRequestId, so the call then receives request
        ' id 0.
        App.RosterHelpers.ProcessLeaveRequests(Me, LeaveDates, staffcode, cSelRole, StartDate, EndDate, Nothing, False, AllowEdit, CLng(Val(PortalLeaveRequestId)))
        RefreshLeaveGrid()
    End Sub

    ''' <summary>
    ''' Only the selected staff member's dates that fall on a public holiday are processed. A leave
    ''' split that overlaps a holiday day part is cut around it. A date where no split meets any
    ''' overlap rule is marked deleted. Dates that were trimmed are listed in one message.
    ''' </summary>
    Private Sub SaveLeaveDates(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cStaffCode As String = CStr(Me.cboStaff.SelectedKey)
        Dim check As Boolean = False
        Dim listOfChangedDates As New List(Of String)
        Dim iMax As Integer = Me.LeaveDates.Count - 1
        Dim iThisLeaveDate As Integer = 0
        For iThisLeaveDate = 0 To iMax
            Dim selEventMempublicholday As Date
            selEventMempublicholday = ReadLeaveDate(Me.LeaveDates(iThisLeaveDate))
            Dim DayPartPubHol As clPubHols.Entry = PubHols.PubHolEntry(selEventMempublicholday)
            If DayPartPubHol Is Nothing Then
                Continue For
            End If
            If Not ReadStaffCode(Me.LeaveDates(iThisLeaveDate)) = cStaffCode Then
                Continue For
            End If
            ' The original leave split of the leave request gets stored,
            'so it can be split around the day off
            Dim StoredOldLeaveSplit As modSubmitted.clShiftStruct
            ' The splits are edited in place on the shift struct returned by getLeaveShiftStruct.
            StoredOldLeaveSplit = Me.LeaveDates(iThisLeaveDate).getLeaveShiftStruct
            Dim DeleteThisDay As Boolean = True
            Dim LeaveChanged As Boolean = False

            For iDPID As Integer = 0 To DayPartPubHol.rawDayParts.Count - 1
                Dim thispeid As clPeriod
                thispeid = DayPartPubHol.rawDayParts(iDPID)
                ' The loop bound is evaluated once, so a split added below is not revisited for
                ' the same day part. It is checked against later day parts.
                For iSplit As Integer = 0 To StoredOldLeaveSplit.ContainedSplits.Count - 1
                    Dim str1 As clRoster.clSplit = StoredOldLeaveSplit.ContainedSplits(iSplit)
                    'The code below here purpose is to split leave around Day off
                    If str1.Span.Contains(thispeid, True) = True Then
                        'Find the end time of the shift
                        Dim TempEndShiftTime As clTime = str1.Span.EndTime
                        str1.Span.EndTime = thispeid.StartTime
                        Dim newLsttimeSpan As New clRoster.clSplit
                        With newLsttimeSpan
                            .Department = str1.Department
                            'Jan 2018 Fix for when leave is in a different role then staff first role
                            .RoleType = str1.RoleType
                            'Added 29 Nov 2018 to fix sub end shift problem
                            .EndShiftType = str1.EndShiftType
                            .Span = New clPeriod(thispeid.EndTime, TempEndShiftTime)
                        End With
                        StoredOldLeaveSplit.ContainedSplits.Add(newLsttimeSpan)
                        LeaveChanged = True
                        DeleteThisDay = False
                    ElseIf str1.Span.EndTime <= thispeid.EndTime AndAlso str1.Span.StartTime < thispeid.StartTime Then
                        If str1.Span.EndTime > thispeid.StartTime Then
                            str1.Span.EndTime = thispeid.StartTime
                            LeaveChanged = True
                        End If
                        DeleteThisDay = False
                    ElseIf str1.Span.EndTime > thispeid.EndTime AndAlso str1.Span.StartTime >= thispeid.StartTime Then
                        If str1.Span.StartTime < thispeid.EndTime Then
                            str1.Span.StartTime = thispeid.EndTime
                            LeaveChanged = True
                        End If
                        DeleteThisDay = False
                    End If
                Next
            Next iDPID

            ' A message line is added only when leave was trimmed or split, not when the date is
            ' deleted.
            If Not DeleteThisDay Then
                If LeaveChanged Then
                    Dim AddText As String = ""
                    AddText = StringTable.StringTable.GetMessageText(775256)
                    AddText = AddText & StringTable.StringTable.GetMessageText(775420) & Format(selEventMempublicholday, CStr(GetLookupValue(217818)))
                    listOfChangedDates.Add(AddText)
                    check = True
                End If
            End If

            If ReadStaffCode(Me.LeaveDates(iThisLeaveDate)) = cStaffCode Then
                ' DeleteThisDay is still True only when no split matched any overlap rule against
                ' any day part.
                If DeleteThisDay Then
                    Me.LeaveDates(iThisLeaveDate).DeleteThisDate = True
                    check = True
                End If
            End If
        Next

        If listOfChangedDates.Count > 0 Then
            Dim MessageText As String = ""
            For Each ChangedDateText As String In listOfChangedDates
                ' The lookup value is appended after each line, including the last one.
                MessageText = MessageText & ChangedDateText & CStr(GetLookupValue(12150))
            Next
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, MessageText, MsgBoxStyle.OkOnly, Nothing)
        End If

        If check Then
            RefreshLeaveGrid()
            ' Only the first roster strip is repopulated here, whereas RefreshStaffRows
            ' repopulates every strip.
            PopulateStrips(_rosterStrips(0))
        End If
    End Sub

    ''' <summary>
    ''' The day-off flag wins over capture state. Without it, black on transparent is used while
    ''' capture is in progress; otherwise the default theme's label colours are used.
    ''' </summary>
    Private Sub ApplyRowTheme(ByVal i As Integer, ByVal TakeFromDayOffHighlightOfSplitCalandar As Boolean)

        Dim staffRst As clsSkin2.clTheme = CType(FetchDefaultValue(), clsSkin2.clTheme)
        Dim c As Nullable(Of System.Drawing.Color)
        If TakeFromDayOffHighlightOfSplitCalandar = True Then
            c = GetDayOffForeColor()
        Else
            c = If(AppSettings.ControlHelpers.CaptureInProgress = True, GetBlackColor(), staffRst.Label.ForeColor)
        End If

        ' The nullable colour is converted to Color before it is assigned, so c must hold a value
        ' at this point.
        DateLabels(i).ForeColor = CType(c, System.Drawing.Color)

        Dim c2 As Nullable(Of System.Drawing.Color)
        If TakeFromDayOffHighlightOfSplitCalandar = True Then
            c2 = GetMaroonColor()
        Else
            c2 = If(AppSettings.ControlHelpers.CaptureInProgress = True, GetTransparentColor(), staffRst.Label.BackColor)
        End If
        DateLabels(i).BackColor = CType(c2, System.Drawing.Color)

    End Sub
End Class
End Namespace
