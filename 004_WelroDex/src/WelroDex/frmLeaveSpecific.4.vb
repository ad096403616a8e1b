' Drives a day-by-day leave view in which each row is a roster strip with a date label and an
' hours label. A vertical scrollbar picks which leave request appears in the top row. Scrolling
' sets LastPayDate2, and LoadDay searches LeaveRequests for that date to find its starting index,
' so LastPayDate2 must be set before RefreshAllDays runs. IsReady is raised around programmatic
' scrollbar changes so that OnScrollValueChanged ignores them. Row hours and the overall total
' both subtract optional break minutes taken from site settings.
Namespace WelroDex
Partial Public Class frmLeaveSpecific
    Inherits Form


    ''' <summary>
    ''' Recomputes the hours shown for one strip after its splits change. The row index is the text
    ''' after the first underscore in the strip's control name, so a strip named "Strip_3" updates
    ''' row 3, and a name without an underscore throws.
    ''' </summary>
    Private Sub PopulateStrips(ByVal objSender As Object)
        Dim objStrip As RosterStrip
        Dim intStripNumber As Integer
        Dim sngHours As Single
        Dim intSplitCount As Integer

        objStrip = CType(objSender, RosterStrip)
        intStripNumber = CInt(objStrip.Name.Split("_"c)(1))
        sngHours = 0

        ' Each split adds minutes/60 hours. When breaks are enabled and a split is longer than the
        ' threshold, the break is taken off. For example, a 300-minute split with a 240 threshold
        ' and 30 break minutes gives 5 - 0.5 = 4.5 hours.
        For intSplitCount = 0 To objStrip.SplitCount - 1
            sngHours = sngHours + objStrip.GetSplit(intSplitCount).Minutes / 60
            If _comodFiles.SiteSettings.Breaks.Use Then
                If objStrip.GetSplit(intSplitCount).Minutes > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                    sngHours = sngHours - _comodFiles.SiteSettings.Breaks.InsertMinutes / 60
                End If
            End If
        Next

        ' Only when a staff entry is selected is the label written and are leave dates reapplied;
        ' otherwise the computed hours are discarded.
        If cboStaff(False) >= 0 Then
            HoursLabels(intStripNumber).Text = Format(sngHours, CStr(GetLookupValue(17134)))
            ApplyLeaveDates(CStr(cboStaff.KeyValue(cboStaff(False))), False, -1)
            CalculateLeaveTotals()
        End If
    End Sub

    ''' <summary>
    ''' Totals all leave for the selected staff between StartDate and EndDate. It sums whole minutes
    ''' and converts to hours once, at the end.
    ''' </summary>
    Private Sub CalculateLeaveTotals()
        Dim sngTotal As Single
        Dim strStaffKey As String
        Dim lstLeaveDates As List(Of clsLeaveDates.clsLeaveDate)
        Dim objLeaveDate As clsLeaveDates.clsLeaveDate
        Dim objSplit As clRoster.clSplit
        Dim intMinutes As Integer

        sngTotal = 0
        strStaffKey = CStr(ReadSelectedKey(cboStaff))
        lstLeaveDates = LeaveDates.getLeaveFromStaffAndDate(strStaffKey, StartDate, EndDate)

        For Each objLeaveDate In lstLeaveDates
            ' Leave dates without a shift structure add nothing. The break rule matches
            ' PopulateStrips: with a 240 threshold and 30 break minutes, splits of 480 and 120
            ' minutes sum to 450 + 120 = 570 minutes, which is 9.5 hours.
            If objLeaveDate.getLeaveShiftStruct IsNot Nothing Then
                For Each objSplit In objLeaveDate.getLeaveShiftStruct.ContainedSplits
                    intMinutes = objSplit.Span.Minutes
                    If _comodFiles.SiteSettings.Breaks.Use AndAlso intMinutes > _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan Then
                        sngTotal += intMinutes - _comodFiles.SiteSettings.Breaks.InsertMinutes
                    Else
                        sngTotal += intMinutes
                    End If
                Next
            End If
        Next

        CType(GetDailyHoursLabel(Me), Control).Text = Format(sngTotal / 60, CStr(GetLookupValue(17134)))
        ShowLeaveTotals()
    End Sub

    ''' <summary>
    ''' Scrollbar handler that re-anchors the visible rows and reloads them.
    ''' </summary>
    Private Sub OnScrollValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dtDate As DateTime

        ' IsReady is True only while ConfigureScrollBar or ResetToStartDate set the value, so
        ' those programmatic moves do not trigger a reload from inside a reload.
        If IsReady Then Exit Sub

        dtDate = StartDate.AddDays(Me.vscMain.Value)
        dtDate = LeaveRequests(Me.vscMain.Value).Date

        ' The scroll value is used as an index into LeaveRequests, and that request's date becomes
        ' the anchor LoadDay searches for.
        LastPayDate2 = dtDate

        RefreshAllDays()
        RefreshLeaveGrid()
        ApplyLeaveDates(CStr(cboStaff.KeyValue(cboStaff(False))), False, -1)
    End Sub

    ''' <summary>
    ''' Reloads every row, then resizes the scrollbar because the number of requests may have
    ''' changed.
    ''' </summary>
    Private Sub RefreshAllDays()
        Dim intDayCount As Integer

        For intDayCount = 0 To DayCount - 1
            LoadDay(intDayCount)
        Next

        ConfigureScrollBar()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Fills one row from the leave request that falls intStripNumber places after the anchored
    ''' request.
    ''' </summary>
    Private Sub LoadDay(ByVal intStripNumber As Integer)
        Dim objLeaveReq As clLeave.clLeaveReq
        Dim intLeaveCount As Integer
        Dim dtCheckIfLeaveDate As DateTime
        Dim intLeaveSplitCount As Integer
        Dim intStartIndex As Integer
        Dim intFindCount As Integer
        Dim intDayIndex As Integer
        Dim sngHours As Single

        'this routine filters the list down to the correct item & then displays it
        intStartIndex = 0
        ' The first request whose Date equals LastPayDate2 becomes the start; if none matches, the
        ' start stays at 0.
        For intFindCount = 0 To LeaveRequests.Count - 1
            If LeaveRequests(intFindCount).Date = LastPayDate2 Then
                intStartIndex = intFindCount
                Exit For
            End If
        Next

        ' With a start of 4, row 2 and five requests, 4 + 2 = 6 is not below 5, so the date is
        ' pushed past EndDate and the row is hidden below.
        If intStripNumber + intStartIndex < LeaveRequests.Count Then
            dtCheckIfLeaveDate = LeaveRequests(intStripNumber + intStartIndex).Date
        Else
            dtCheckIfLeaveDate = EndDate.AddDays(1)
        End If

        FetchDefaultValue()

        If dtCheckIfLeaveDate > EndDate Then
            _rosterStrips(intStripNumber).Visible = False
            DateLabels(intStripNumber).Visible = False
            HoursLabels(intStripNumber).Visible = False
        Else
            objLeaveReq = Nothing

            Console.WriteLine(dtCheckIfLeaveDate.ToString() & CStr(GetLookupValue(4832)) & intStartIndex.ToString() & CStr(GetLookupValue(4832)) & intStripNumber.ToString())

            DateLabels(intStripNumber).Text = Format(dtCheckIfLeaveDate, CStr(GetLookupValue(773986)))
            ApplyRowTheme(intStripNumber, TestDateRule(dtCheckIfLeaveDate))
            ' The strip is cleared with that day's parts before any splits are added, so splits
            ' from the row's previous date do not remain.
            _rosterStrips(intStripNumber).Clear(GetDaysParts(dtCheckIfLeaveDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing), False, False)

            ' The request date is reduced to its short-date form before comparing, so a time
            ' component does not stop a match; the first match wins.
            For intLeaveCount = 0 To LeaveRequests.Count - 1
                If CDate(LeaveRequests(intLeaveCount).Date.ToShortDateString()) = dtCheckIfLeaveDate Then
                    objLeaveReq = LeaveRequests(intLeaveCount)
                    Exit For
                End If
            Next

            ' A missing request and a request without splits look the same: default colours and a
            ' blank hours label.
            If objLeaveReq Is Nothing Then
                _rosterStrips(intStripNumber).RefreshColours(Color.Black, Color.GreenYellow)
                HoursLabels(intStripNumber).Text = ""
            Else
                With objLeaveReq
                    intDayIndex = _comodMain.GetDayIndex(dtCheckIfLeaveDate)

                    If .Splits.Count = 0 Then
                        _rosterStrips(intStripNumber).RefreshColours(Color.Black, Color.GreenYellow)
                        HoursLabels(intStripNumber).Text = ""
                    Else
                        For intLeaveSplitCount = 0 To .Splits.Count - 1
                            With .Splits(intLeaveSplitCount)
                                _rosterStrips(intStripNumber).AddSplit(GetDaysParts(dtCheckIfLeaveDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing), .Span, .Role, "", .Department, False, modEnums.enmSplitEnds.NORMAL, False, False, "")
                            End With
                        Next
                    End If

                    ' Departments and roles the selected staff cannot use on that day index are
                    ' hidden on the strip.
                    _rosterStrips(intStripNumber).HideUnavailableDepts(Global.RosterRules2.StaffRosterHelpers.GetStaffDepartments(WelroDex.Cloud.Session.modSession.Username, CStr(ReadSelectedKey(cboStaff))))
                    _rosterStrips(intStripNumber).HideUnavailableRoles(modRolesDepts.GetRoles(False, PayGroup, Global.App.RosterHelpers.CurrentStaff, CStr(ReadSelectedKey(cboStaff)), intDayIndex, True, False), GetDaysParts(dtCheckIfLeaveDate, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing))

                    ' Zero hours show as a blank label rather than a formatted zero.
                    sngHours = ReadTotalMinutes(objLeaveReq) / 60
                    If sngHours <> 0 Then
                        HoursLabels(intStripNumber).Text = Format(sngHours, CStr(GetLookupValue(17134)))
                    Else
                        HoursLabels(intStripNumber).Text = ""
                    End If
                End With
            End If

            _rosterStrips(intStripNumber).Visible = True
            DateLabels(intStripNumber).Visible = True
            HoursLabels(intStripNumber).Visible = True
        End If

        ' Totals are recomputed after every row, so a full refresh recalculates them once per row.
        CalculateLeaveTotals()
    End Sub

    ''' <summary>
    ''' Sizes the scrollbar while IsReady is raised, so assigning Value fires no reload. The
    ''' scrollbar is shown only when there are more requests than rows.
    ''' </summary>
    Private Sub ConfigureScrollBar()
        Dim intCurrentValue As Integer

        IsReady = True

        intCurrentValue = Me.vscMain.Value
        Me.vscMain.Minimum = 0

        If LeaveRequests.Count > DayCount Then
            Me.vscMain.Maximum = LeaveRequests.Count - 2
            Me.vscMain.LargeChange = DayCount - 1
            Me.vscMain.Visible = True
        Else
            Me.vscMain.Visible = False
            Me.vscMain.Maximum = 1
            intCurrentValue = 0
        End If

        ' The previous position is kept when it is still within the new range; otherwise the
        ' scrollbar returns to the top.
        If intCurrentValue <= Me.vscMain.Maximum Then
            Me.vscMain.Value = intCurrentValue
        Else
            Me.vscMain.Value = 0
        End If

        IsReady = False
    End Sub

    ''' <summary>
    ''' Re-anchors to StartDate and moves to the top without firing the scroll handler; the caller
    ''' has to reload the rows itself.
    ''' </summary>
    Private Sub ResetToStartDate()
        LastPayDate2 = StartDate
        IsReady = True
        Me.vscMain.Value = 0
        IsReady = False
    End Sub


    ''' <summary>
    ''' Each time is built as text (the date in one lookup format, a lookup separator, then the
    ''' split time in another format) and parsed back with CDate, so parsing follows the current
    ''' culture. EndShiftType is converted by its numeric value.
    ''' </summary>
    Public Function OldSplitToApiSplitv1_0(ByVal OldFormatSplit As clRoster.clSplit, ByVal DateForSplit As Date) As SolriNia.Core.Split
        Return New SolriNia.Core.Split() With {
                .Department = OldFormatSplit.Department,
                .EndShiftType = CType(OldFormatSplit.EndShiftType, SolriNia.Core.ShiftEndType),
                .EndTime = CDate(Format(DateForSplit, CStr(GetLookupValue(17108))) & CStr(GetLookupValue(4832)) & OldFormatSplit.Span.EndTime.ToDate(DateForSplit, False).ToString(CStr(GetLookupValue(67500)))),
                .StartTime = CDate(Format(DateForSplit, CStr(GetLookupValue(17108))) & CStr(GetLookupValue(4832)) & OldFormatSplit.Span.StartTime.ToDate(DateForSplit, False).ToString(CStr(GetLookupValue(67500)))),
                .Role = OldFormatSplit.RoleType}
    End Function

    ''' <summary>
    ''' Same mapping as the previous function, producing the other API split type.
    ''' </summary>
    Public Function OldSplitToApiSplitv2_0(ByVal OldFormatSplit As clRoster.clSplit, ByVal DateForSplit As Date) As ObsaTo.Core.Roster.Split
        Return New ObsaTo.Core.Roster.Split() With {
                .Department = OldFormatSplit.Department,
                .EndShiftType = CType(OldFormatSplit.EndShiftType, ObsaTo.Core.ShiftEndType),
                .EndTime = CDate(Format(DateForSplit, CStr(GetLookupValue(17108))) & CStr(GetLookupValue(4832)) & OldFormatSplit.Span.EndTime.ToDate(DateForSplit, False).ToString(CStr(GetLookupValue(67500)))),
                .StartTime = CDate(Format(DateForSplit, CStr(GetLookupValue(17108))) & CStr(GetLookupValue(4832)) & OldFormatSplit.Span.StartTime.ToDate(DateForSplit, False).ToString(CStr(GetLookupValue(67500)))),
                .Role = OldFormatSplit.RoleType}
    End Function
End Class
End Namespace
