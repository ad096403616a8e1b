' Rebuilds the day tabs of _tbDays so they match the date range in dteStart and dteEnd. Redraw and
' tab events are suspended while the tab collection is cleared and refilled from _pageTabsByName.
' The pages for up to fourteen days from the start date are relabelled and shown, and every other
' page is added hidden. When the rebuild is done, the first tab is selected and its availability
' is shown. The shared edit panel is moved onto that tab, and tab events are turned back on only
' after queued messages have been handled.
Imports C1.Win.C1Command

Namespace Availability.Dialogs
    Partial Friend Class AvailabilityForm
        Inherits System.Windows.Forms.Form

#Region "Print Roster"

        Public Sub RefreshRosterTabs()
            Dim startDate As Date
            Dim dayCount As Integer
            Dim weekNo As Integer
            Dim tabDate As Date
            Dim tabKey As String
            Dim dateText As String
            Dim tabText As String
            Dim page As C1DockingTabPage
            Dim shownPages As List(Of C1DockingTabPage)

            AppSettings.ControlHelpers.ControlHelper.BeginUpdate(_tbDays)
            SetTabEventsEnabled(False)
            _tbDays.TabPages.Clear()
            shownPages = New List(Of C1DockingTabPage)
            _tbDays.SelectedIndex = 1
            ' The range is inclusive, so a start of the 1st and an end of the 10th gives 9 + 1 =
            ' 10 days, and the loops below run for days 0 to 9; a range of 20 days is capped at
            ' index 13, giving 14 days.
            dayCount = CInt(DateDiff(DateInterval.Day, dteStart.Value.Date, dteEnd.Value.Date) + 1)
            GetWeekdayNameFromGarviDexDayIndex(0, False)

            If rdShowRosterOrder.Checked Then
                ' Pages are ordered by their integer Tag; SortedList.Add throws if two pages share
                ' a Tag value.
                Dim sortedDays As New SortedList(Of Integer, C1DockingTabPage)
                For index As Long = 0 To _pageTabsByName.Count - 1
                    Dim d As C1DockingTabPage = _pageTabsByName.Values(CInt(index))
                    sortedDays.Add(CInt(d.Tag), d)
                Next
                For idx As Integer = 0 To sortedDays.Count - 1
                    Dim d As C1DockingTabPage = sortedDays.Values(idx)
                    _tbDays.TabPages.Add(d)
                    d.TabVisible = False
                Next
                For dayIdx As Integer = 0 To If(dayCount - 1 > 13, 13, dayCount - 1)
                    startDate = dteStart.Value
                    startDate = startDate.Date
                    tabDate = startDate.AddDays(dayIdx)
                    dateText = Format(tabDate, DecodeString(219136))
                    weekNo = GetWeekIndex(tabDate)
                    tabKey = DecodeString(677734) & weekNo.ToString() & StringTable.StringTable.GetMessageText(25222)
                    tabKey = tabKey & dateText
                    page = _pageTabsByName(tabKey)
                    ' shownPages makes sure each page is relabelled only once, even when several
                    ' dates resolve to the same key.
                    If Not shownPages.Contains(page) Then
                        ' Only the first line of the existing caption is kept, so repeated
                        ' refreshes replace the date and week suffix instead of stacking another
                        ' one on.
                        tabText = page.Text.Split(ControlChars.Lf)(0)
                        tabText = tabText & DecodeString(12150) & tabDate.ToString(StringTable.StringTable.GetMessageText(217818))
                        If Not rdWeekly.Checked Then
                            tabText = tabText & DecodeString(677742) & weekNo.ToString() & StringTable.StringTable.GetMessageText(16844)
                        End If
                        page.Text = tabText
                        shownPages.Add(page)
                    End If
                    Console.WriteLine(page.Text)
                    page.TabVisible = True
                Next
                ' Pages for dates outside the shown days are still added to the control, but
                ' hidden.
                For Each d As C1DockingTabPage In _pageTabsByName.Values
                    If Not shownPages.Contains(d) Then
                        _tbDays.TabPages.Add(d)
                        d.TabVisible = False
                    End If
                Next
            Else
                For dayIdx As Integer = 0 To If(dayCount - 1 > 13, 13, dayCount - 1)
                    startDate = dteStart.Value
                    startDate = startDate.Date
                    tabDate = startDate.AddDays(dayIdx)
                    dateText = Format(tabDate, StringTable.StringTable.GetMessageText(219136))
                    weekNo = GetWeekIndex(tabDate)
                    ' In weekly mode every date looks up the week-1 page, whatever week the date
                    ' falls in.
                    If rdWeekly.Checked Then
                        weekNo = 1
                    End If
                    tabKey = DecodeString(677734) & weekNo.ToString() & StringTable.StringTable.GetMessageText(25222)
                    tabKey = tabKey & dateText
                    page = _pageTabsByName(tabKey)
                    ' A lookup that yields Nothing is skipped here and when the page is shown
                    ' below.
                    If page IsNot Nothing AndAlso Not shownPages.Contains(page) Then
                        _tbDays.TabPages.Add(page)
                        tabText = page.Text.Split(ControlChars.Lf)(0)
                        tabText = tabText & DecodeString(12150) & tabDate.ToString(CStr(DecodeString(217818)))
                        If Not rdWeekly.Checked Then
                            ' In this branch the week suffix is added only when the roster is
                            ' fortnightly; in the roster-order branch it is added in every
                            ' non-weekly case.
                            If WelroDex._comodFiles.GarviDex.FortnightlyRoster Then
                                tabText = tabText & DecodeString(677742) & weekNo.ToString() & DecodeString(16844)
                            End If
                        End If
                        page.Text = tabText
                        shownPages.Add(page)
                    End If
                    If page IsNot Nothing Then
                        Console.WriteLine(page.Text)
                        page.TabVisible = True
                    End If
                Next
                For Each d As C1DockingTabPage In _pageTabsByName.Values
                    If Not shownPages.Contains(d) Then
                        _tbDays.TabPages.Add(d)
                        d.TabVisible = False
                    End If
                Next
            End If

            ' Weekly mode hides tabs 7 to 13, so at most seven days stay visible; this indexing,
            ' and the loop below, assume the control now holds at least 14 pages.
            If rdWeekly.Checked Then
                For theIndex As Integer = 7 To 13
                    _tbDays.TabPages(theIndex).TabVisible = False
                Next
            End If
            For theIndex As Integer = 0 To 13
                _tbDays.TabPages(theIndex).TabIndex = theIndex
            Next
            ' Updates are resumed before selecting, so selection and ShowAvailability work on the
            ' rebuilt tab set.
            AppSettings.ControlHelpers.ControlHelper.EndUpdate(_tbDays)
            _tbDays.SelectedIndex = 0
            ShowAvailability(_tbDays.SelectedTab)
            ' The panel is hidden while it is moved onto the newly selected tab, then docked to
            ' fill that tab and brought to the front.
            pnlSharedEditCtls.Visible = False
            pnlSharedEditCtls.Parent = _tbDays.SelectedTab
            pnlSharedEditCtls.Dock = DockStyle.Fill
            pnlSharedEditCtls.BringToFront()
            pnlSharedEditCtls.Visible = True
            ScrollTabIntoView(_tbDays)
            _tbDays.Invalidate()
            ' Queued messages are handled while tab events are still off, so selection changes
            ' made during the rebuild don't run the tab handlers before events are re-enabled.
            Application.DoEvents()
            SetTabEventsEnabled(True)
            ProcessPendingEvents()
        End Sub

#End Region

    End Class
End Namespace
