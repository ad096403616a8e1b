' Keeps a set of weekday tabs in step with a start and end date range, and edits one day's
' availability at a time. Changing the dates calls RebuildDayTabs2. It moves tabs for weekdays
' outside the range into the hidden _dayTabs control, and brings them back when they fall inside
' the range again. One group of editing controls is moved onto whichever tab is selected. Leaving
' a tab saves those controls into _availabilityDays, found through the tab's Tag, and entering a
' tab calls LoadDay, while _isUpdating suppresses both during tab moves.
Imports WelroDex

Namespace AvailabilityEditor
Partial Friend Class AvailabilityForm
    Inherits Form

    ''' <summary>
    ''' If the end date falls before the start date, it is pulled up to the start date. In both
    ''' cases the tabs are rebuilt only while _dateSyncEnabled is set.
    ''' </summary>
    Private Sub OnDateRangeChanged(sender As System.Object, e As System.EventArgs)
        Dim dteEndDate As Date

        'Check that end date is > or = start date.  If not, modify it, then adjust week. 
        dteEndDate = dteEnd.Value
        ' The ToShortDateString round trip drops the time of day, so an end of 5 June 09:00
        ' against a start of 5 June 17:00 counts as equal and is kept.
        If CDate(dteEndDate.ToShortDateString) >= CDate(dteStart.Value.ToShortDateString) Then
            If Not _dateSyncEnabled Then Exit Sub
            RebuildDayTabs2()
            Exit Sub
        End If

        dteEnd.Value = dteStart.Value
        If Not _dateSyncEnabled Then Exit Sub
        RebuildDayTabs2()

    End Sub

    ''' <summary>
    ''' Label N always describes the tab at position N. The day's data, though, is picked by that
    ''' tab's Tag, so after tabs are hidden lblDay0 may describe, say, Friday.
    ''' </summary>
    Private Sub RefreshDayLabels()
        Dim intCmp As Integer
        Dim lblDay As Label
        Dim intMax As Integer
        Dim intTab As Integer
        Dim enmShade As Color

        'Adjust labels in all tabs that exist

        'Get the total tabs, to limit the adjustment 
        intMax = tbcDays.TabPages.Count - 1

        ' The text and background shade come from GetAvailabilityLabel, using the stored
        ' availability type of the tab's day.
        For intTab = 0 To intMax

            'Get the day being processed 
            intCmp = CInt(tbcDays.TabPages(intTab).Tag)

            'Set its label name 
            lblDay = CType(Me.Controls("lblDay" & CStr(intTab)), Label)

            'Adjust the label 
            lblDay.Text = GetAvailabilityLabel(_availabilityDays(intCmp).AvailabilityType, enmShade)

            'Set its background
            lblDay.BackColor = enmShade
        Next

    End Sub

    ''' <summary>
    ''' Shows only the tabs whose caption matches a weekday within the date range. Tab text is
    ''' compared with WeekdayName output, so the captions must use the same names.
    ''' </summary>
    Private Sub RebuildDayTabs2()

        'List of the days that now exist 
        Dim strDays As List(Of String)

        Dim dteCounter As Date

        Dim tbpCmp As TabPage

        Dim tbpTab As TabPage

        Dim intTab As Integer

        Dim intIdx As Integer

        Dim intCtl As Integer

        Dim intLbl As Integer

        strDays = New List(Of String)

        'Get total days between weeks 
        dteCounter = dteStart.Value

        'Add the weekday name (the tab caption) of each day in the range 
        Do Until dteCounter.Date > dteEnd.Value.Date
            ' Weekday and WeekdayName both use Monday as day 1, so they agree with each other.
            ' Only distinct names are kept, so at most seven entries result.
            Dim dayName As String = WeekdayName(Weekday(dteCounter, FirstDayOfWeek.Monday), False, FirstDayOfWeek.Monday)
            If Not strDays.Contains(dayName) Then
                strDays.Add(dayName)
            End If
            dteCounter = dteCounter.AddDays(1)
        Loop

        ' A span of seven or more days covers every weekday, so the full rebuild is used. For
        ' example, Friday to Sunday gives 2, and keeps only Friday, Saturday and Sunday.
        If CInt(DateDiff(DateInterval.Day, dteStart.Value, dteEnd.Value, FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)) >= 7 Then
            RebuildDayTabs()
        Else
            'Restore hidden tabs of the days that now exist 
            If _dayTabs.TabPages.Count > 0 Then
                ' The loop runs backwards because it removes pages from the collection it walks.
                For intTab = _dayTabs.TabPages.Count - 1 To 0 Step -1
                    tbpCmp = _dayTabs.TabPages(intTab)
                    If strDays.Contains(tbpCmp.Text) Then
                        _dayTabs.TabPages.Remove(tbpCmp)
                        ' The Tag holds the tab's original position. If the visible collection is
                        ' too short to hold that index, the page is appended. For example, Tag 5
                        ' with 3 visible pages gives 2 < 5, so the page is added at the end.
                        If tbcDays.TabPages.Count - 1 < tbpCmp.Tag Then
                            tbcDays.TabPages.Add(tbpCmp)
                        Else
                            tbcDays.TabPages.Insert(CInt(tbpCmp.Tag), tbpCmp)
                        End If
                    End If
                Next
            End If

            'Now reduce tabs from end of tab collection until it's the same as the above collection
            For intIdx = tbcDays.TabPages.Count - 1 To 0 Step -1
                tbpTab = tbcDays.TabPages(intIdx)
                If Not strDays.Contains(tbpTab.Text) Then
                    ' Removing the selected page raises the tab selection events. The flag stops
                    ' OnTabSelecting from saving or loading part-way through the move.
                    _isUpdating = True
                    tbcDays.TabPages.Remove(tbpTab)
                    _dayTabs.TabPages.Add(tbpTab)
                End If
            Next

            ' If nothing is left to show, the full rebuild is used instead.
            If tbcDays.TabPages.Count = 0 Then RebuildDayTabs()

            LoadDay()

            'Set up controls 
            For intCtl = 0 To 6
                ' All seven labels are shown first, and then those past the last visible tab are
                ' hidden. For example, 3 tabs hide lblDay3 to lblDay6.
                Me.Controls("lblDay" & CStr(intCtl)).Visible = True
            Next

            For intLbl = tbcDays.TabPages.Count To 6
                Me.Controls("lblDay" & CStr(intLbl)).Visible = False
            Next
        End If

        RefreshDayLabels()
        ' The flag is cleared only after the labels are refreshed, so tab events resume once the
        ' layout is final.
        _isUpdating = False

    End Sub

    Private Sub OnTimeRangeChanged(sender As System.Object, e As System.EventArgs) Handles cboType.SelectedIndexChanged
        UpdateTimeControlVisibility()
    End Sub

    ''' <summary>
    ''' Does anything only when the not-at-all option is checked. In that case it hides every time
    ''' control and colours the current tab's label.
    ''' </summary>
    Private Sub OnFormLoad(sender As System.Object, e As System.EventArgs)

        If Not _radNotAtAll.Checked Then Exit Sub

        UpdateButtonColours()
        _radOnly.Text = StringTable.StringTable.GetMessageText(678386)
        cboType.Visible = False
        tmeStartTime.Visible = False
        lblAnd.Visible = False
        tmeEndTime.Visible = False

        'Change background colour of label in current tab 
        Dim enmShade As Color
        Dim lblDay As Label
        lblDay = CType(Me.Controls("lblDay" & CStr(tbcDays.SelectedIndex)), Label)

        lblDay.Text = GetAvailabilityLabel(enmAvailTypes.NOT_AT_ALL, enmShade)
        lblDay.BackColor = enmShade

    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on unchecking, so the work is done only when this option becomes
    ''' checked.
    ''' </summary>
    Private Sub OnTypeSelectionChanged(sender As System.Object, e As System.EventArgs) Handles _radOnly.CheckedChanged

        If Not _radOnly.Checked Then Exit Sub

        UpdateButtonColours()
        _radOnly.Text = StringTable.StringTable.GetMessageText(676852)
        cboType.Visible = True

        ' Defaults to the first comparison, so the time controls and the saved type have a value.
        If cboType.SelectedIndex = -1 Then
            cboType.SelectedIndex = 0
        End If

        UpdateTimeControlVisibility()

        'Change background colour of label in current tab 
        Dim enmShade As Color
        Dim lblDay As Label
        lblDay = CType(Me.Controls("lblDay" & CStr(tbcDays.SelectedIndex)), Label)

        lblDay.Text = GetAvailabilityLabel(enmAvailTypes.BETWEEN, enmShade)
        lblDay.BackColor = enmShade

    End Sub

    ''' <summary>
    ''' The first two comparisons need one time, and the last two need a range with the "and" label.
    ''' Any other index leaves visibility unchanged.
    ''' </summary>
    Private Sub UpdateTimeControlVisibility()
        Dim intType As Integer

        intType = cboType.SelectedIndex

        Select Case intType
            Case 0  'Before
                tmeStartTime.Visible = True
                lblAnd.Visible = False
                tmeEndTime.Visible = False

            Case 1  'After
                tmeStartTime.Visible = True
                lblAnd.Visible = False
                tmeEndTime.Visible = False

            Case 2  'Between
                tmeStartTime.Visible = True
                lblAnd.Visible = True
                tmeEndTime.Visible = True

            Case 3  'Outside
                tmeStartTime.Visible = True
                lblAnd.Visible = True
                tmeEndTime.Visible = True

        End Select

    End Sub

    ''' <summary>
    ''' Matches the not-at-all layout, but shades the label as ANY_TIME.
    ''' </summary>
    Private Sub ShowAnyTimeLayout(sender As System.Object, e As System.EventArgs)

        If Not _radAnyTime.Checked Then Exit Sub

        UpdateButtonColours()
        _radOnly.Text = StringTable.StringTable.GetMessageText(678386)
        cboType.Visible = False
        tmeStartTime.Visible = False
        lblAnd.Visible = False
        tmeEndTime.Visible = False

        'Change background colour of label in current tab 
        Dim enmShade As Color
        Dim lblDay As Label
        lblDay = CType(Me.Controls("lblDay" & CStr(tbcDays.SelectedIndex)), Label)

        lblDay.Text = GetAvailabilityLabel(enmAvailTypes.ANY_TIME, enmShade)
        lblDay.BackColor = enmShade

    End Sub

    ''' <summary>
    ''' A single set of editing controls is shared by all tabs and is re-parented onto the selected
    ''' one.
    ''' </summary>
    Private Sub OnDayTabChanged(sender As Object, e As EventArgs)
        grpDay.Parent = tbcDays.SelectedTab
        btnCopy.Parent = tbcDays.SelectedTab
    End Sub

    ''' <summary>
    ''' The save runs on Deselecting, while the old tab is still selected, so its values go to the
    ''' right day. The load then runs on Selecting.
    ''' </summary>
    Private Sub OnTabSelecting(sender As Object, e As TabControlCancelEventArgs)

        If _isUpdating Then Exit Sub

        Select Case e.Action
            Case TabControlAction.Selecting
                LoadDay()

            Case TabControlAction.Deselecting
                SaveDayAvailability()

        End Select

    End Sub

    Private Sub SaveDayAvailability()

        'Save the control values into the day structure in the _availabilityDays structure. 

        Dim clsDay As clAvailability.clDay
        Dim intType As Integer
        Dim intDay As Integer

        'Get the day 
        intDay = CInt(tbcDays.SelectedTab.Tag)
        ' The Tag of the selected tab indexes _availabilityDays, whatever the tab's current
        ' position is.
        clsDay = CType(_availabilityDays(intDay), clAvailability.clDay)

        If _radAnyTime.Checked Then

            clsDay.AvailabilityType = enmAvailTypes.ANY_TIME

        ElseIf _radOnly.Checked Then

            intType = cboType.SelectedIndex

            Select Case intType
                Case 0
                    clsDay.AvailabilityType = enmAvailTypes.BEFORE

                Case 1
                    clsDay.AvailabilityType = enmAvailTypes.AFTER

                Case 2
                    clsDay.AvailabilityType = enmAvailTypes.BETWEEN

                Case 3
                    clsDay.AvailabilityType = enmAvailTypes.OUTSIDE

            End Select

            ' The span is rebuilt from both pickers even when the end picker is hidden. The other
            ' choices leave the stored span unchanged.
            clsDay.Span = New clPeriod(tmeStartTime.Value.Hour, tmeStartTime.Value.Minute, tmeEndTime.Value.Hour, tmeEndTime.Value.Minute)

        Else

            clsDay.AvailabilityType = enmAvailTypes.NOT_AT_ALL

        End If

        clsDay = Nothing

    End Sub


End Class
End Namespace
