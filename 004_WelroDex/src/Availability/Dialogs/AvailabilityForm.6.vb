' Moves one day's availability between the edit controls and the day entries in _currentEntry, and
' fills the grid used to pick days to copy to. Each tab page of _tbDays carries its day number in
' Tag. LoadAvailability writes the radio buttons, type combo and time pickers into that day, and
' ShowAvailability does the reverse. The tab-changing handler (only while IsBusy() is true) and
' RebuildDayColumns both save the current tab first, so its edits reach the entry before a switch
' or before the copy grid is built. The copy grid holds one checkbox and text column pair per
' week, and the second week's pair shows only in fortnightly mode.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports WelroDex
Imports WelroDex.modEnums

Namespace Availability.Dialogs
Partial Friend Class AvailabilityForm
    Inherits System.Windows.Forms.Form

#Region "Controls"
#End Region

    ''' <summary>
    ''' Runs before the selection moves, so the selected tab read here is the one being left and its
    ''' edits are saved.
    ''' </summary>
    Private Sub OnSelectedIndexChanging(sender As Object, e As C1.Win.C1Command.SelectedIndexChangingEventArgs) Handles _tbDays.SelectedIndexChanging
        If IsBusy() Then
            If _tbDays.SelectedTab IsNot Nothing Then
                LoadAvailability(_tbDays.SelectedTab)
            End If
        End If
    End Sub

    ''' <summary>
    ''' tb.Tag must convert to an Integer day number that indexes _currentEntry, and all writes go
    ''' through d, the object returned for that day.
    ''' </summary>
    Private Sub LoadAvailability(ByVal tb As Object)
        Dim DayNum As Integer = CInt(tb.Tag)
        Dim d As clAvailability.clDay = _currentEntry(DayNum)
        If _radAnyTime.Checked Then
            d.AvailabilityType = enmAvailTypes.ANY_TIME
        ElseIf _radOnly.Checked Then
            ' Combo index maps 0 to BEFORE, 1 to AFTER, 2 to BETWEEN and 3 to OUTSIDE, the same
            ' order ShowAvailability uses. Any other index leaves the type as it was, but the span
            ' is still replaced.
            Select Case cboType.SelectedIndex
                Case 0
                    d.AvailabilityType = enmAvailTypes.BEFORE
                Case 1
                    d.AvailabilityType = enmAvailTypes.AFTER
                Case 2
                    d.AvailabilityType = enmAvailTypes.BETWEEN
                Case 3
                    d.AvailabilityType = enmAvailTypes.OUTSIDE
            End Select
            ' Only hours and minutes are kept, so pickers at 09:30 and 17:00 give clPeriod(9, 30,
            ' 17, 0).
            d.Span = New clPeriod(tmeStartTime.Value.Hour, tmeStartTime.Value.Minute, tmeEndTime.Value.Hour, tmeEndTime.Value.Minute)
        Else
            d.AvailabilityType = enmAvailTypes.NOT_AT_ALL
        End If
        d = Nothing
    End Sub

    ''' <summary>
    ''' This is the inverse of LoadAvailability, and tb must be a C1DockingTabPage or the casts
    ''' fail.
    ''' </summary>
    Private Sub ShowAvailability(ByVal tb As Object)
        Dim DayNum As Integer = CInt(tb.Tag)
        CType(tb, C1.Win.C1Command.C1DockingTabPage).SuspendLayout()
        Dim d As clAvailability.clDay = _currentEntry(DayNum)
        ' ANY_TIME and NOT_AT_ALL only set a radio button, so the time pickers and combo keep
        ' showing their previous values.
        Select Case d.AvailabilityType
            Case enmAvailTypes.ANY_TIME
                _radAnyTime.Checked = True
            Case enmAvailTypes.NOT_AT_ALL
                _radNotAtAll.Checked = True
            Case enmAvailTypes.BEFORE
                _radOnly.Checked = True
                ' Stored times are turned back into DateTime values on today's date so the pickers
                ' can show them.
                tmeStartTime.Value = d.Span.StartTime.ToDate(Now, False)
                tmeEndTime.Value = d.Span.EndTime.ToDate(Now, False)
                cboType.SelectedIndex = 0
            Case enmAvailTypes.AFTER
                _radOnly.Checked = True
                tmeStartTime.Value = d.Span.StartTime.ToDate(Now, False)
                tmeEndTime.Value = d.Span.EndTime.ToDate(Now, False)
                cboType.SelectedIndex = 1
            Case enmAvailTypes.BETWEEN
                _radOnly.Checked = True
                tmeStartTime.Value = d.Span.StartTime.ToDate(Now, False)
                tmeEndTime.Value = d.Span.EndTime.ToDate(Now, False)
                cboType.SelectedIndex = 2
            Case enmAvailTypes.OUTSIDE
                _radOnly.Checked = True
                tmeStartTime.Value = d.Span.StartTime.ToDate(Now, False)
                tmeEndTime.Value = d.Span.EndTime.ToDate(Now, False)
                cboType.SelectedIndex = 3
        End Select
        d = Nothing
        CType(tb, C1.Win.C1Command.C1DockingTabPage).ResumeLayout()
        InitializeLayout()
    End Sub

    ''' <summary>
    ''' The flag is inverted: True disables btnOK and TopPanel2, and False enables them.
    ''' </summary>
    Public Sub SetEnabledState(ByVal Enable As Boolean)
        Me.btnOK.Enabled = Not Enable
        Me.TopPanel2.Enabled = Not Enable
    End Sub

    Private Sub RebuildDayColumns(sender As Object, e As EventArgs)
        ' Locks OK and the top panel while the copy panel is open, then saves the current tab so
        ' the copy uses its latest values.
        SetEnabledState(True)
        LoadAvailability(_tbDays.SelectedTab)
        Dim DayNum As Integer = CInt(_tbDays.SelectedTab.Tag)
        pnlSharedEditCtls.Panel2Collapsed = False
        ' The handler is detached so that ticking Select All here does not run FillCopyGrid.
        RemoveHandler chkSelectAll.CheckedChanged, AddressOf Me.FillCopyGrid
        chkSelectAll.Checked = True
        AddHandler chkSelectAll.CheckedChanged, AddressOf Me.FillCopyGrid

        ' The week index of the start date picks which DayType_/Span_ pair gets the first week,
        ' and weekly mode always uses 1.
        Dim Current As Integer = GetWeekIndex(dteStart.Value)
        If rdWeekly.Checked Then
            Current = 1
        End If

        Dim ig As C1.Win.C1FlexGrid.C1FlexGrid = grdCopyToDays
        ig.Styles.EmptyArea.BackColor = Color.Transparent
        ' Shrinking to 1x1 first clears old columns and cells before the grid is regrown to row 0
        ' plus rows 1 to 7 for the days.
        ig.Rows.Count = 1
        ig.Cols.Count = 1
        ig.Rows.Count = 8
        ig.Cols.Count = ig.Cols.Fixed + 4

        If Not rdShowRosterOrder.Checked Then
            Dim WeekNo As Integer = GetWeekIndex(dteStart.Value.Date)
            WeekNo.ToString()
        End If

        Dim i As Integer
        ' With four data columns this loop runs once. It names the first pair for week Current and
        ' the second for the other week, so Current 2 gives DayType_2/Span_2 and then
        ' DayType_1/Span_1.
        For i = ig.Cols.Fixed To ig.Cols.Count - 1 Step 4
            ig.Cols(i).DataType = GetType(Boolean)
            ig.Cols(i + 1).DataType = GetType(String)
            ig.Cols(i).Caption = "Monday"
            ig.Cols(i + 1).Caption = "Only one tab column is displayed! Use this checkbox to display all days of the week."
            ig.Cols(i).Name = "DayType_" & Current.ToString()
            ig.Cols(i + 1).Name = "Span_" & Current.ToString()
            If Current <> 1 Then
                Current = 1
            Else
                Current = 2
            End If
            ig.Cols(i + 2).DataType = GetType(Boolean)
            ig.Cols(i + 3).DataType = GetType(String)
            ig.Cols(i + 2).Caption = "Monday"
            ig.Cols(i + 3).Caption = "Only one tab column is displayed! Use this checkbox to display all days of the week."
            ig.Cols(i + 2).Name = "DayType_" & Current.ToString()
            ig.Cols(i + 3).Name = "Span_" & Current.ToString()
            ig.Cols("DayType_" & Current.ToString()).Visible = rdFortnight.Checked
            ig.Cols("Span_" & Current.ToString()).Visible = rdFortnight.Checked
        Next i

        ' Current is recomputed because the column loop toggled it.
        Current = GetWeekIndex(dteStart.Value)
        If rdWeekly.Checked Then
            Current = 1
        End If

        Dim LastTab As Integer = _tbDays.TabPages.Count - 1
        Dim r As Integer
        For r = 0 To LastTab
            ' Tabs 0 to 6 fill the first week's columns, and later tabs fill the other week's.
            Dim DayType As String = "DayType_" & If(r <= 6, Current.ToString(), If(Current = 1, 2, 1).ToString())
            Dim Val As String = "Span_" & If(r <= 6, Current.ToString(), If(Current = 1, 2, 1).ToString())
            ' The day name is the tab text before any "(" and before any line feed.
            Dim DayText As String = _tbDays.TabPages(r).Text.Split("("c)(0).Trim()
            DayText = DayText.Split(ControlChars.Lf)(0)
            Dim Row As Integer = ig.FindRow(DayText, 1, ig.Cols(Val).Index, False, True, False)
            Dim Visible As Boolean = _tbDays.TabPages(r).TabVisible
            ' Hidden tabs start unticked, as do tabs whose TabIndex is not greater than the
            ' selected tab's.
            If _tbDays.TabPages(r).TabIndex <= _tbDays.SelectedTab.TabIndex Then
                Visible = False
            End If
            ' Rows repeat for each week, so tab 0 and tab 7 both land on row 1, and tab 6 and tab
            ' 13 on row 7.
            If r > 6 Then
                Row = r - 6
            Else
                Row = r + 1
            End If
            If r <= 6 Then
                ig.Rows(Row).Visible = True
            End If
            ig(Row, DayType) = Visible
            ig(Row, Val) = DayText
            ' Keeps the tab's day number, the value LoadAvailability reads from Tag, with the
            ' checkbox cell.
            ig.SetUserData(Row, DayType, _tbDays.TabPages(r).Tag)
        Next r

        ' Column widths are fitted once all the text is in.
        ig.AutoSizeCols()
        ig = Nothing
    End Sub

End Class
End Namespace
