' Fills the timesheet view's breakdown grid and day-by-day roster strips for the selected staff
' row of the submitted timesheet. FillDayTotals adds one row per day and FillRosterRows adds a row
' of adjustments. Both add minutes into a shared totals array: slot 0 holds the overall total,
' slot 1 the counted hours, and slot 2 plus a column index holds that column's total.
' RefreshShifts redraws seven day strips for one week with paid hours, merged splits and clock
' times. All three depend on miRowIndex, which is -1 when no row is selected.
Namespace WelroDex
Partial Public Class frmViewTimesheet
    Inherits System.Windows.Forms.Form

    ' Cell formats of the breakdown grid: hours worked, hours to two places, and a day's short date.
    Private Const fgCWORKED As String = "0.00"
    Private Const fgCDEC2 As String = "0.00"
    Private Const fgCDAYDATESIMPLE As String = "ddd d/MM"


#Region " Submitted Timesheet "
    ''' <summary>
    ''' Appends a row of per-column adjustments, which are shown in hours but added to totals in
    ''' minutes. For example, an adjustment of 1.5 shows as 1.50 and adds 90 to both its column slot
    ''' and slot 0. The two leading blank cells line up with the two total columns that
    ''' FillDayTotals fills.
    ''' </summary>
    Private Sub FillRosterRows(ByRef totals() As Single)
        Dim r As DataGridViewRow
        Dim j As Integer
        Dim lastindex As Integer
        Dim cellIndex As Integer
        Dim workFlexIndex As Integer
        Dim adjust As Single

        r = New DataGridViewRow
        r.Height = 19
        r.HeaderCell.Value = Format(StringTable.GetMessageText(237494), "")
        r.Cells.Add(New DataGridViewTextBoxCell)
        r.Cells.Add(New DataGridViewTextBoxCell)
        ' With no selected row the method returns before the row is added, so the grid gets no
        ' adjustments row at all.
        If Me.miRowIndex = -1 Then
            Exit Sub
        End If
        lastindex = Me.msubUse.Columns.Count - 1
        For j = 0 To lastindex
            If IsColumnVisible(Me.msubUse.Columns(j).Name) Then
                cellIndex = r.Cells.Add(New DataGridViewTextBoxCell)
                ' The column's position is looked up in the collection, and a -1 result leaves the
                ' cell blank.
                workFlexIndex = Me.msubUse.Columns.IndexOf(Me.msubUse.Columns(j))
                If workFlexIndex = -1 Then
                    'no exists anymore
                    r.Cells(cellIndex).Value = ""
                Else
                    adjust = Me.msubUse.Rows(Me.miRowIndex).Adjustments(workFlexIndex)
                    If adjust = 0 Then
                        r.Cells(cellIndex).Value = ""
                    Else
                        r.Cells(cellIndex).Value = Format(adjust, fgCWORKED)
                        ' Slot j + 2 uses the raw column index, the same slot FillDayTotals uses
                        ' through colNo, so hidden columns add nothing to their slots.
                        totals(j + 2) += adjust * 60
                        totals(0) += adjust * 60
                    End If
                End If
            End If
        Next
        Me.grdUse.Rows.Add(r)
    End Sub

    ''' <summary>
    ''' Appends one grid row per day: two total cells, one cell per visible column and, when
    ''' includeHiddenColumns is set, one cell per submitted column that is not shown on the
    ''' timesheet. Cells show hours while totals gathers minutes.
    ''' </summary>
    Private Sub FillDayTotals(ByRef totals() As Single, ByVal submitted As clSubmitted, ByVal includeHiddenColumns As Boolean)
        Dim us As List(Of String)
        Dim c As Integer
        Dim i As Integer
        Dim day As clSubmitted.clDay
        Dim r As DataGridViewRow
        Dim cellIndex As Integer
        Dim mins As Integer
        Dim lastindex As Integer
        Dim j As Integer
        Dim colNo As Integer
        Dim workFlexIndex As Integer
        Dim tmpClock As Single
        Dim lastColumn As Integer
        Dim k As Integer
        Dim hrs As Single

        us = _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)
        ' The loop runs from 0 to c, so a c of 6 gives seven day rows and 13 gives fourteen.
        ' Fourteen rows come only when the fortnightly setting is on and IsFortnightly is False.
        c = CInt(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, IIf(IsFortnightly, 6, 13), 6))
        For i = 0 To c
            day = New clSubmitted.clDay
            r = New DataGridViewRow
            ' Days with any DayPHParts entries get a light yellow background.
            If Me.msubUse.DayPHParts(i).Count > 0 Then
                r.DefaultCellStyle.BackColor = Color.LightYellow
                r.DefaultCellStyle.ForeColor = Color.Black
            End If
            ' Without a selected row, day stays a new clDay rather than one read from the
            ' timesheet.
            If Me.miRowIndex <> -1 Then
                day = Me.msubUse.Rows(Me.miRowIndex).Days(i)
            End If
            r.Height = 19
            r.HeaderCell.Value = Format(Me.mtStartDate.AddDays(i), fgCDAYDATESIMPLE)

            cellIndex = r.Cells.Add(New DataGridViewTextBoxCell)
            mins = day.TotalMinutesInclRoles
            totals(0) += mins
            If mins = 0 Then
                r.Cells(cellIndex).Value = ""
            Else
                r.Cells(cellIndex).Value = Format(mins / 60, fgCWORKED)
            End If

            cellIndex = r.Cells.Add(New DataGridViewTextBoxCell)
            ' Counted hours use only the roles returned in us, so this value can differ from the
            ' first cell.
            mins = day.TotalMinutes(us, True)
            totals(1) += mins
            If mins <> 0 Then
                r.Cells(cellIndex).Value = Format(mins / 60, fgCWORKED)
            Else
                r.Cells(cellIndex).Value = ""
            End If

            ' colNo advances for every column, visible or not, so it always equals j and keeps the
            ' totals slots aligned with column indexes.
            colNo = 0
            lastindex = Me.msubUse.Columns.Count - 1
            For j = 0 To lastindex
                If IsColumnVisible(Me.msubUse.Columns(j).Name) Then
                    cellIndex = r.Cells.Add(New DataGridViewTextBoxCell)
                    tmpClock = 0
                    workFlexIndex = Me.msubUse.Columns.IndexOf(Me.msubUse.Columns(colNo))
                    If workFlexIndex <> -1 Then
                        ' Role columns take their minutes from the day itself, while other columns
                        ' need a selected row to read its split minutes.
                        If Me.msubUse.Columns(workFlexIndex).AssignAsRole Then
                            tmpClock = day.RoleMinutes(Me.msubUse.Columns(workFlexIndex).Name, False)
                        ElseIf Me.miRowIndex <> -1 Then
                            tmpClock = GetRowSplitMinutes(Me.msubUse.Rows(Me.miRowIndex), workFlexIndex, i)
                        End If
                        totals(2 + colNo) += tmpClock
                    End If
                    If tmpClock <> 0 Then
                        ' The value is rounded to four places before the two-place format, so 95
                        ' minutes gives 1.5833 and is shown as 1.58.
                        r.Cells(cellIndex).Value = Format(Math.Round(tmpClock / 60, 4), fgCDEC2)
                    Else
                        r.Cells(cellIndex).Value = ""
                    End If
                End If
                colNo += 1
            Next

            ' Hidden columns are shown but not added to totals. Here k indexes submitted.Columns
            ' and the row comes from submitted.Rows, not from msubUse.
            If includeHiddenColumns Then
                lastColumn = submitted.Columns.Count - 1
                For k = 0 To lastColumn
                    If Not submitted.Columns(k).ShowOnTimesheet Then
                        cellIndex = r.Cells.Add(New DataGridViewTextBoxCell)
                        hrs = 0
                        If Me.miRowIndex <> -1 Then
                            hrs = CSng(Math.Round(GetRowSplitMinutes(submitted.Rows(Me.miRowIndex), k, i) / 60, 2))
                        End If
                        If hrs <> 0 Then
                            r.Cells(cellIndex).Value = Format(hrs, fgCDEC2)
                        Else
                            r.Cells(cellIndex).Value = ""
                        End If
                    End If
                Next
            End If

            Me.grdUse.Rows.Add(r)
        Next
    End Sub

    ''' <summary>
    ''' Redraws the seven day strips for one week. Each strip is cleared, set up from business
    ''' hours, labelled, and then given the day's merged splits and clock times. ForWeek2 selects
    ''' days 7 to 13 for the DayPHParts list and the clock data.
    ''' </summary>
    Protected Overridable Sub RefreshShifts(ByVal ForWeek2 As Boolean)
        Dim i As Integer

        Dim days As List(Of clPeriod)
        Dim day As clSubmitted.clDay
        Dim settings As clGarviDexSettings.clBusHours
        Dim hrs As Single
        Dim role As String
        Dim split As clSubmitted.clPaidSplit
        Dim merged As List(Of clSubmitted.clPaidSplit)
        Dim mergedj As Integer
        Dim clks As clClockTimes
        Dim clkj As Integer
        Dim clkk As Integer
        Dim clk As clClockTimes.clClock
        Dim sls As List(Of RosterStrip.clSetTimes)

        _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)

        For i = 0 To 6
            If ForWeek2 Then
                days = msubUse.DayPHParts(i + 7)
            Else
                days = msubUse.DayPHParts(i)
            End If

            ' The strip is cleared with this day's DayPHParts list before being set up again from
            ' the business hours span and block length.
            mroShift(i).Clear(days, False, False)

            settings = _comodFiles.GarviDex.BusinessHours

            mroShift(i).Initialise(settings.Span, settings.BlockLength, settings.BlockLength, 0, Color.Black, Color.GreenYellow, Color.Black, Color.GreenYellow, AllRoleNames(True, mpayUse, True, i, False), AllRoleTextColours(True, mpayUse, True, i, False), AllRoleFillColours(True, mpayUse, True, i, False), RoleNames, RoleTextColours, RoleFillColours, True)

            settings = Nothing
            day = Nothing

            ' The date label and the day read from the row follow the selected tab. Tag S offsets
            ' both by seven, independently of ForWeek2.
            If tbcUse.SelectedTab.Tag = "S" Then
                mlblDay(i).Text = Format(mtStartDate.AddDays(i + 7), fgCDAYDATESIMPLE)
                If miRowIndex <> -1 Then
                    day = Me.msubUse.Rows(Me.miRowIndex).Days(i + 7)
                End If
                If msubUse.DayPHParts(i + 7).Count > 0 Then
                    mlblDay(i).ForeColor = Color.Black
                    mlblDay(i).BackColor = Color.LightYellow
                Else
                    mlblDay(i).ForeColor = Color.Black
                    mlblDay(i).BackColor = Color.White
                End If
            Else
                mlblDay(i).Text = Format(mtStartDate.AddDays(i), fgCDAYDATESIMPLE)
                If miRowIndex <> -1 Then
                    day = Me.msubUse.Rows(Me.miRowIndex).Days(i)
                End If
                If msubUse.DayPHParts(i).Count > 0 Then
                    mlblDay(i).ForeColor = Color.Black
                    mlblDay(i).BackColor = Color.LightYellow
                Else
                    mlblDay(i).ForeColor = Color.Black
                    mlblDay(i).BackColor = Color.White
                End If
            End If

            ' With no selected row, day stays Nothing, so the paid label is blanked and the strip
            ' gets no splits or clock times.
            If day Is Nothing Then
                mlblPaid(i).Text = ""
                Continue For
            End If

            hrs = day.TotalMinutes / 60
            If hrs = 0 Then
                mlblPaid(i).Text = ""
            Else
                mlblPaid(i).Text = Format(hrs, fgCWORKED)
            End If

            merged = day.GetMergedSplits(Me.msubUse.Columns)

            For mergedj = 0 To merged.Count - 1
                split = merged(mergedj)
                role = split.RoleType
                ' Splits without a role type are drawn under their allowance name.
                If role = "" Then
                    role = split.AllowanceName
                End If
                Me.mroShift(i).AddSplit(days, split.Span, role, "", split.Department, False, modEnums.enmSplitEnds.NORMAL, False, False, "")
                split = Nothing
            Next

            'find the clock times for the day
            clks = _comodMain.Clone(If(ForWeek2, mclkWeek2, mclkWeek1))
            clkk = clks.Days(i).Entries.IndexOf(Me.msStaffCode)
            If clkk = -1 Then
                Continue For
            End If

            sls = New List(Of RosterStrip.clSetTimes)
            For clkj = 0 To clks.Days(i).Entries(clkk).ClockTimes.Count - 1
                clk = clks.Days(i).Entries(clkk).ClockTimes(clkj)
                ' Each clock reading is copied field by field into the strip's clSetTimes form,
                ' keeping the order of the readings.
                sls.Add(New RosterStrip.clSetTimes(clk.Time, clk.IsAdded, clk.IsMobile, clk.IsMobileManual, clk.GPSx, clk.GPSy, clk.MobileTimeDiffMins, clk.MobileManualLocation, clk.Department, clk.ClockedIntoRole, clk.IsClockIn))
                clk = Nothing
            Next

            Me.mroShift(i).SetClockTimes(sls)
        Next

    End Sub
#End Region


End Class
End Namespace
