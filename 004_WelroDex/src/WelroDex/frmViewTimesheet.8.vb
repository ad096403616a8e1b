' Drives the timesheet viewer's week list, its step navigation and the drawing of clock times on
' the week tabs. FillPayPeriodList loads submitted timesheets for the chosen site into lstSort as
' formatted dates, then turns them into week rows in lvwWeeks whose Tag holds the start date.
' ProcessNext reads that Tag from the selected row to print site summaries. A tab change runs
' ApplyTabState, which moves one shared set of per-day shift, day and paid controls onto the
' selected week tab; OnTabPaint then draws the staff member's clock lines over those shift
' controls.
Imports WelroDex.Tools
Imports WelroDex.TimesheetUtilsv2_0

Namespace WelroDex
    Partial Public Class frmViewTimesheet
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Holds each submitted timesheet's start date as formatted text; FillPayPeriodList reads
        ''' it back in reverse order to build the week rows.
        ''' </summary>
        Protected WithEvents lstSort As ListBox

        Protected Sub FillPayPeriodList()
            Dim timesheetList As ObsaTo.Core.TimesheetList
            Dim siteLookIn As Integer
            Dim siteToView As String

            lstSort.Items.Clear()  'Clear to make room for new list
            lvwWeeks.Items.Clear()

            timesheetList = Nothing
            ' An msSiteName equal to message text 25274 is replaced by the session user name; any
            ' other value is used as the site to list.
            siteToView = If(msSiteName = StringTable.StringTable.GetMessageText(25274), Cloud.Session.modSession.Username, msSiteName)

            ' At central, a site with SeparatePayrollForMainSite set has that other site's
            ' timesheets listed; if IndexOf returns -1, the earlier site name stays.
            If Me.mbViewingAtCentral AndAlso _comodFiles.GarviDex.Sites(_reportFlags).SeparatePayrollForMainSite <> "" Then
                siteLookIn = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(_reportFlags).SeparatePayrollForMainSite)
                If siteLookIn <> -1 Then
                    siteToView = _comodFiles.GarviDex.Sites(siteLookIn).SiteName
                End If
            End If

            ' Fills timesheetList with the ORIGINAL timesheets of siteToView; the loop below reads
            ' its Count straight away.
            modAPITimesheetv2_0.List(Me, siteToView, ObsaTo.Core.TimesheetType.ORIGINAL, timesheetList, True)

            For j As Integer = 0 To timesheetList.Count - 1
                ' Only submitted timesheets become weeks.
                If timesheetList(j).IsSubmitted Then
                    lstSort.Items.Add(Format(timesheetList(j).StartDate, StringTable.StringTable.GetMessageText(12760)))
                End If
            Next

            ' Walks lstSort from its last item back to its first, so the last item becomes the top
            ' week row and is the one selected below.
            For idx As Integer = lstSort.Items.Count - 1 To 0 Step -1
                Try
                    Dim startDate As Date = CDate(lstSort.Items(idx))
                    ' Row text is the start date, a separator, then the end date. The end adds 6
                    ' days unless FortnightlyTimesheet is on and IsFortnightly is false, when it
                    ' adds 13: a 1 March start gives 7 March or 14 March. Tag keeps the Date for
                    ' ProcessNext. Text that CDate cannot convert throws, and that row is skipped.
                    lvwWeeks.Items.Add(Format(startDate, StringTable.StringTable.GetMessageText(237542)) & StringTable.StringTable.GetMessageText(63582) & Format(startDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, IIf(IsFortnightly, 6, 13), 6))), StringTable.StringTable.GetMessageText(237542))).Tag = startDate
                Catch ex As Exception
                End Try
            Next

            If lvwWeeks.Items.Count > 0 Then
                ' Preselects the top row so Next has a week to read; with no submitted timesheets,
                ' nothing is selected.
                lvwWeeks.Items(0).Selected = True
            End If
        End Sub


        Private Sub OnCloseClicked(ByVal sender As System.Object, ByVal e As EventArgs)
            Me.Close()
        End Sub

        Private Sub OnNextClicked(ByVal sender As System.Object, ByVal e As EventArgs)
            ProcessNext()
        End Sub

        Protected Sub ProcessNext()
            ' Before initialisation, Next only refreshes the view and prints nothing.
            If Not _initialised Then
                RefreshTimesheetView()
                Exit Sub
            End If
            ' Once the consolidation report is chosen, Next prints every site's summary for the
            ' selected week. Needs a selected week; SelectedItems(0) throws when nothing is selected.
            mtStartDate = CDate(lvwWeeks.SelectedItems(0).Tag)
            TimesheetHelpers.TimesheetPrinter.PrintSiteSummaries(Me, mtStartDate)
        End Sub

        ''' <summary>
        ''' Builds a read-only text column 50 pixels wide whose name and header are both fieldName,
        ''' with no display format on the column or its cells.
        ''' </summary>
        Private Function CreateColumn(ByVal fieldName As String, ByVal alignment As DataGridViewContentAlignment) As DataGridViewColumn
            Dim colUse As New DataGridViewColumn
            colUse.HeaderText = fieldName
            colUse.Name = fieldName
            colUse.DefaultCellStyle.Alignment = alignment
            colUse.DefaultCellStyle.Format = ""
            colUse.CellTemplate = New DataGridViewTextBoxCell
            colUse.CellTemplate.Style.Format = ""
            colUse.Width = 50
            colUse.ReadOnly = True
            Return colUse
        End Function

        Private Overloads Sub OnFormClosing(ByVal sender As System.Object, ByVal e As EventArgs)
            ' Closing steps back one wizard step; when viewing a single staff member, it always
            ' lands on step 1.
            miCurrentStep -= 1
            If mbForSingleStaffMember Then
                'Can't go to step 2 if just viewing one person's timesheet
                miCurrentStep = 1
            End If
            If miCurrentStep = 2 Then
                ' Bounds are saved only when returning to step 2 with the form's right edge past x
                ' = 0: Left -300 with Width 400 gives 100 and is saved, while Left -500 gives -100
                ' and is not.
                If (Me.Left + Me.Width) > 0 Then
                    _comodFiles.LocOpts.viewTimesheetPoint = New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
                    _comodSerialise.WriteLocOpts(Me)
                End If
            End If
            ' RefreshStep runs in every case, once miCurrentStep is final.
            RefreshStep()
        End Sub

        Private Sub OnTabPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            Dim dc As Graphics
            Dim iDay As Integer
            Dim dayUse As clSubmitted.clDay
            Dim bWeek2 As Boolean
            Dim clkWeek As clClockTimes
            Dim iEntry As Integer
            Dim iEarlyCount As Integer
            Dim penAdded As Pen
            Dim penClockOut As Pen
            Dim penClockIn As Pen
            Dim iLastTime As Integer
            Dim iTime As Integer
            Dim iLastClock As Integer
            Dim iClock As Integer
            Dim clkStaff As clClockTimes.clClock
            Dim dtLeft As Integer
            Dim sTime As String
            Dim dtObj As System.Drawing.StringFormat
            Dim iOdd As Integer

            ' Skips drawing while a capture is in progress or before a submitted timesheet is
            ' loaded.
            If AppSettings.ControlHelpers.CaptureInProgress Then Exit Sub
            If msubUse Is Nothing Then Exit Sub

            dc = DirectCast(sender, TabPage).CreateGraphics

            ' Clears the whole tab to white first, so lines from an earlier staff member or week
            ' do not remain.
            dc.Clear(Drawing.Color.White)
            For iDay = 0 To 6
                dayUse = Nothing
                ' The tab tagged with message 235862 is week two, whose days are Days 7 to 13 of
                ' the row; week one uses 0 to 6.
                bWeek2 = (tbcUse.SelectedTab.Tag = StringTable.StringTable.GetMessageText(235862))
                If miRowIndex <> -1 Then
                    dayUse = msubUse.Rows(miRowIndex).Days(iDay + If(bWeek2, 7, 0))
                End If

                If dayUse IsNot Nothing Then
                    clkWeek = _comodMain.Clone(Of clClockTimes)(If(bWeek2, ClockTimesWeek2, ClockTimesWeek1))
                    ' Finds this staff member's entry for the day; -1 leaves the day without
                    ' lines.
                    iEntry = FindEntryIndex(clkWeek.Days(iDay).Entries, msStaffCode)
                    If iEntry <> -1 Then
                        iEarlyCount = 0
                        iLastTime = clkWeek.Days(iDay).Entries(iEntry).ClockTimes.Count - 1
                        ' Counts clocks earlier than the clock-off threshold; the parity of this
                        ' count decides which side the first label goes, below.
                        For iTime = 0 To iLastTime
                            If clkWeek.Days(iDay).Entries(iEntry).ClockTimes(iTime).Time < _comodFiles.GarviDex.BusinessHours.ClockBeforeThisTimeIsClockOff Then
                                iEarlyCount += 1
                            End If
                        Next

                        penAdded = New Pen(Brushes.Blue, 2)
                        penClockOut = New Pen(Brushes.Red, 2)
                        penClockIn = New Pen(Brushes.DarkGreen, 2)

                        iLastClock = clkWeek.Days(iDay).Entries(iEntry).ClockTimes.Count - 1
                        For iClock = 0 To iLastClock
                            clkStaff = clkWeek.Days(iDay).Entries(iEntry).ClockTimes(iClock)
                            ' x is the shift control's left edge plus GetTimeX for the time, so
                            ' each line sits at that time on the day's shift bar, from its top to
                            ' its bottom.
                            dtLeft = Me.mroShift(iDay).Left + Me.mroShift(iDay).GetTimeX(clkStaff.Time)

                            ' Blue marks added clocks, dark green clock-ins and red all others;
                            ' the label uses the same colour.
                            If clkStaff.IsAdded Then
                                dc.DrawLine(penAdded, dtLeft, Me.mroShift(iDay).Top, dtLeft, Me.mroShift(iDay).Bottom)
                            ElseIf clkStaff.IsClockIn Then
                                dc.DrawLine(penClockIn, dtLeft, Me.mroShift(iDay).Top, dtLeft, Me.mroShift(iDay).Bottom)
                            Else
                                dc.DrawLine(penClockOut, dtLeft, Me.mroShift(iDay).Top, dtLeft, Me.mroShift(iDay).Bottom)
                            End If

                            sTime = clkStaff.Time.ToString(True, False)

                            dtObj = New System.Drawing.StringFormat
                            iOdd = 0
                            If iEarlyCount Mod 2 = 1 Then iOdd = 1
                            ' Labels alternate sides of their line: Near starts the text at the
                            ' line, Far ends it there. With no early clocks, clock 0 is Near and
                            ' clock 1 is Far; with one early clock, clock 0 is Far and clock 1 is
                            ' Near.
                            If iClock Mod 2 = iOdd Then
                                dtObj.Alignment = StringAlignment.Near
                            Else
                                dtObj.Alignment = StringAlignment.Far
                            End If

                            If clkStaff.IsAdded Then
                                dc.DrawString(sTime, Me.Font, Brushes.Blue, dtLeft, Me.mroShift(iDay).Bottom, dtObj)
                            ElseIf clkStaff.IsClockIn Then
                                dc.DrawString(sTime, Me.Font, Brushes.DarkGreen, dtLeft, Me.mroShift(iDay).Bottom, dtObj)
                            Else
                                dc.DrawString(sTime, Me.Font, Brushes.Red, dtLeft, Me.mroShift(iDay).Bottom, dtObj)
                            End If

                            clkStaff = Nothing
                        Next iClock
                    End If
                End If
            Next iDay

        End Sub

        Private Sub OnWeekTabChanged(ByVal sender As System.Object, ByVal e As EventArgs)
            ' Every tab change also refreshes the shifts.
            Call ApplyTabState(CType(sender, TabControl), True)
        End Sub

        ''' <summary>
        ''' Sets the print buttons for the selected tab and, for the two week tabs only, moves the
        ''' shared per-day controls onto it.
        ''' </summary>
        Private Sub ApplyTabState(ByVal tbcUse As TabControl, ByVal bRefreshShifts As Boolean)
            Dim oTag As Object
            Dim dayCount As Integer
            Dim iWeek As Integer

            GetPrintTimesheetButton(Me).Text = StringTable.StringTable.GetMessageText(225710)
            oTag = tbcUse.SelectedTab.Tag

            ' The two week tabs show both print buttons. The tab tagged 235908 shows the print
            ' button with other text, and any other tab hides it; both of those cases return
            ' before any control moves.
            If oTag = StringTable.StringTable.GetMessageText(235826) OrElse oTag = StringTable.StringTable.GetMessageText(235862) Then
                GetPrintButton(Me).Text = StringTable.StringTable.GetMessageText(217452)
                GetPrintButton(Me).Visible = True
                btnPrintTimesheet.Visible = True
            ElseIf oTag = StringTable.StringTable.GetMessageText(235908) Then
                GetPrintButton(Me).Text = StringTable.StringTable.GetMessageText(237568)
                GetPrintButton(Me).Visible = True
                Exit Sub
            Else
                GetPrintButton(Me).Visible = False
                Exit Sub
            End If

            ' A control has one parent, so the seven shift bars, day labels and paid labels move
            ' to whichever week tab is selected rather than each tab having its own.
            For dayCount = 0 To 6
                mroShift(dayCount).Parent = tbcUse.SelectedTab
                mroShift(dayCount).BackColor = Drawing.Color.White

                mlblDay(dayCount).Parent = tbcUse.SelectedTab

                Me.mlblPaid(dayCount).Parent = tbcUse.SelectedTab
                Me.mlblPaid(dayCount).ForeColor = Drawing.Color.Black
            Next

            ' Week two is recognised here by the tab's name matching GetWeek2Tab, not by its tag.
            If bRefreshShifts Then RefreshShifts(tbcUse.SelectedTab.Name = GetWeek2Tab(Me).Name)

            ' The three total labels move to the same tab.
            For iWeek = 0 To 2
                _totalLabels(iWeek).Parent = tbcUse.SelectedTab
            Next

        End Sub
    End Class

End Namespace
