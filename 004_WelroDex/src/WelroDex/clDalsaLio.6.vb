' Turns one submitted timesheet row into export text. Each column total is read by column name:
' the row's split minutes plus its hour adjustment times 60. ProcessContractor joins these totals,
' converted to hours, into one delimited contractor line. BuildDetailText condenses a fourteen-day
' spread of one column into either a single date-range line or one line per worked day.
' BuildDetailText also adds at most one exception-report row per call when a listed column has a
' day over 720 minutes. GetColumnMinutes is the lookup shared by the other methods.
Namespace WelroDex
Partial Public Class clDalsaLio

    ''' <summary>
    ''' ToilTotal is overwritten, but OvertimeTotal and NightTotal are added to, so callers must
    ''' zero those two first. A column name missing from TS leaves its total unchanged.
    ''' </summary>
    Private Sub AccumulateTotals(ByVal Row As Integer, ByVal TS As clSubmitted, ByRef ToilTotal As Integer, ByRef OvertimeTotal As Integer, ByRef NightTotal As Integer)
        Dim Idx As Integer
        ' Toil is the sum of two columns; each contributes 0 when its name is not found.
        ToilTotal = GetColumnMinutes(Row, TS, CStr(GetLocalizedText(24724)))
        ToilTotal += GetColumnMinutes(Row, TS, CStr(GetLocalizedText(24734)))
        ' A negative combined toil, such as -30 from adjustments, is clamped to 0 so it neither
        ' prints nor counts as activity.
        If ToilTotal < 0 Then ToilTotal = 0
        Idx = TS.Columns.IndexOf(StringTable.StringTable.GetMessageText(24784))
        If Idx <> -1 Then
            ' The adjustment is stored in hours, so 90 split minutes with an adjustment of 1 adds
            ' 150.
            OvertimeTotal += TS.Rows(Row).GetSplitColumnMinutes(Idx) + (TS.Rows(Row).Adjustments(Idx) * 60)
        End If
        Idx = TS.Columns.IndexOf(CStr(GetLocalizedText(24802)))
        ' With no night column the method ends here, after overtime has already been handled.
        If Idx = -1 Then Return
        NightTotal += TS.Rows(Row).GetSplitColumnMinutes(Idx) + (TS.Rows(Row).Adjustments(Idx) * 60)
    End Sub

    ''' <summary>
    ''' Returns the label text with the column's minutes embedded when they are positive. Zero or
    ''' negative minutes give an empty string.
    ''' </summary>
    Private Function BuildSplitLabel(ByVal Row As Integer, ByVal TS As clSubmitted, ByVal ColName As String, ByVal Label As String) As String
        Dim HrsPerDay As Integer = GetColumnMinutes(Row, TS, ColName)
        If HrsPerDay > 0 Then Return CStr(GetLocalizedText(24820)) & Label & StringTable.StringTable.GetMessageText(24710) & HrsPerDay.ToString & CStr(GetLocalizedText(24834))
        Return ""
    End Function
    ''' <summary>
    ''' Finds the column by name in TS and returns whole-row minutes, or 0 when the name is absent.
    ''' For example, 45 split minutes plus an adjustment of 2 gives 45 + 120 = 165.
    ''' </summary>
    Private Function GetColumnMinutes(ByVal Row As Integer, ByVal TS As clSubmitted, ByVal ColName As String) As Integer
        Dim HrsPerDay As Integer
        Dim ColIdx = TS.Columns.IndexOf(ColName)
        If ColIdx = -1 Then Return 0
        HrsPerDay = (TS.Rows(Row).GetSplitColumnMinutes(ColIdx) + (TS.Rows(Row).Adjustments(ColIdx) * 60))
        Return HrsPerDay
    End Function
    ''' <summary>
    ''' Minutes for one day index of a row. The row-level adjustment is added only when
    ''' IsOrdinaryName is true. Callers pass D = 0, so the adjustment lands on the first day once
    ''' instead of on all fourteen days.
    ''' </summary>
    Private Function GetDayMinutes(ByVal Row As Integer, ByVal TS As clSubmitted, ByVal Distribution As Integer, ByVal ColName As String, ByVal IsOrdinaryName As Boolean) As Integer
        Dim MinutesWorked As Integer
        Dim ColIdx = TS.Columns.IndexOf(ColName)
        If ColIdx = -1 Then Return 0
        If IsOrdinaryName Then MinutesWorked = TS.Rows(Row).Days(Distribution).SplitColumnMinutes(ColIdx) + (TS.Rows(Row).Adjustments(ColIdx) * 60) Else MinutesWorked = TS.Rows(Row).Days(Distribution).SplitColumnMinutes(ColIdx)
        Return MinutesWorked

    End Function
    ''' <summary>
    ''' Builds detail text for one column over the fourteen days ending on Period. It returns an
    ''' empty string when the column's row total is not positive.
    ''' </summary>
    Private Function BuildDetailText(Period As Date, RowIndex As Integer, TS As clSubmitted, WLColumn As String, PayCode As String, StaffCode As String, Surname As String, FirstName As String, Firstrow As Boolean, Lastrow As Boolean) As String
        Dim result As String
        Dim TotalMinutes As Integer
        Dim StartDate As Date
        Dim FromDate As String
        Dim ToDate As String
        Dim FirstDayIdx As Integer
        Dim PrevLastDayIdx As Integer
        Dim ExtraDays As Integer
        Dim ExceptionAdded As Boolean
        Dim D As Integer
        Dim DayTotal As Integer
        Dim Row As clPrintData.RowDetail
        Dim N As Integer
        Dim DayMinutes As Integer
        Dim DayDate As String
        result = ""
        TotalMinutes = GetColumnMinutes(RowIndex, TS, WLColumn)
        If TotalMinutes > 0 Then
            ' Day index 0 is thirteen days before Period, so index 13 falls on Period itself.
            StartDate = Period.AddDays(-13)
            FromDate = ""
            ToDate = ""
            FirstDayIdx = -1
            PrevLastDayIdx = -1
            ' Starts at -1 so that after a run of k worked days it equals k-1, the offset from the
            ' first day to the last.
            ExtraDays = -1
            ExceptionAdded = False
            For D = 0 To 13
                DayTotal = GetDayMinutes(RowIndex, TS, D, WLColumn, D = 0)
                If DayTotal > 0 Then
                    If Not ExceptionAdded Then
                        Select Case WLColumn
                            Case CStr(GetLocalizedText(23592)), CStr(GetLocalizedText(23618)), StringTable.StringTable.GetMessageText(23648), CStr(GetLocalizedText(23676)), CStr(GetLocalizedText(23708)), CStr(GetLocalizedText(23568))
                                ' 720 minutes is twelve hours in a day. ExceptionAdded limits this
                                ' to one exception row per call, whichever day triggers it.
                                If DayTotal > 720 Then
                                    Row = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                                    Row.Cells.AddText(StaffCode, , , , )
                                    Row.Cells.AddText(Surname, , , , )
                                    Row.Cells.AddText(FirstName, , , , )
                                    Row.Cells.AddText(CStr(GetLocalizedText(24852)), , , , )
                                    Row.Cells.AddText(CStr(GetLocalizedText(23304)), , , , )
                                    ExceptionReport.Sections(0).Rows.Add(Row)
                                    ExceptionAdded = True
                                End If
                        End Select
                    End If
                    ' Tracks whether the worked days form one unbroken run. For example, days 3, 4
                    ' and 5 give FirstDayIdx 3 and ExtraDays 2.
                    If FirstDayIdx = -1 Then
                        FirstDayIdx = D
                    ElseIf PrevLastDayIdx <> D - 1 Then
                        ' A gap between worked days, such as days 3 and 5, discards the run and
                        ' stops the scan. The per-day branch below then lists each day separately.
                        FirstDayIdx = -1
                        Exit For
                    End If
                    ExtraDays += 1
                    PrevLastDayIdx = D
                End If
            Next
            If FirstDayIdx <> -1 Then
                FromDate = Format(StartDate.AddDays(FirstDayIdx), CStr(GetLocalizedText(22974)))
                ' The range ends FirstDayIdx + ExtraDays days after StartDate. The line carries
                ' TotalMinutes for the whole row, not the sum of the days.
                ToDate = Format(StartDate.AddDays(FirstDayIdx + ExtraDays), CStr(GetLocalizedText(22974)))
                result = CStr(GetLocalizedText(24904)) & TotalMinutes.ToString & CStr(GetLocalizedText(17466)) & FromDate & CStr(GetLocalizedText(17466)) & ToDate & StringTable.StringTable.GetMessageText(17466) & PayCode & CStr(GetLocalizedText(24920))
            Else
                ' Each worked day becomes its own line, with the same date as both start and end.
                ' If no day had positive minutes, nothing is added and the result stays empty.
                For N = 0 To 13
                    DayMinutes = GetDayMinutes(RowIndex, TS, N, WLColumn, N = 0)
                    If DayMinutes > 0 Then
                        DayDate = Format(StartDate.AddDays(N), CStr(GetLocalizedText(22974)))
                        result = result & StringTable.StringTable.GetMessageText(24904) & DayMinutes.ToString & CStr(GetLocalizedText(17466)) & DayDate & CStr(GetLocalizedText(17466)) & DayDate & CStr(GetLocalizedText(17466)) & PayCode & StringTable.StringTable.GetMessageText(24920)
                    End If
                Next
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Produces one delimited line for a staff member. It starts with surname and first name, or a
    ''' not-found marker followed by the code. Hour fields follow in a fixed order: toil, each
    ''' configured export column, overtime, night, one further column, then ten role values.
    ''' </summary>
    Public Function ProcessContractor(stfUse As clStaff, StaffCode As String, TS As clSubmitted, RowIndex As Integer) As String
        Dim StaffIdx As Integer
        Dim ToilTotal As Integer
        Dim AnyColumn As Boolean
        Dim ColumnText As String
        Dim LastDayIdx As Integer
        Dim D As Integer
        Dim DayTotal As Integer
        Dim OvertimeTotal As Integer
        Dim NightTotal As Integer
        Dim ColumnMinutes As Integer
        Dim RoleMinutes1 As Integer
        Dim RoleMinutes2 As Integer
        Dim RoleMinutes3 As Integer
        Dim RoleMinutes4 As Integer
        Dim RoleMinutes5 As Integer
        Dim RoleMinutes6 As Integer
        Dim RoleMinutes7 As Integer
        Dim RoleMinutes8 As Integer
        Dim RoleMinutes9 As Integer
        Dim RoleMinutes10 As Integer

        ProcessContractor = ""

        StaffIdx = stfUse.IndexOf(StaffCode, False)
        If StaffIdx = -1 Then
            ProcessContractor = CStr(GetLocalizedText(16318)) & StaffCode
        Else
            ProcessContractor = stfUse(StaffIdx).Surname & CStr(GetLocalizedText(21468)) & stfUse(StaffIdx).FirstName & CStr(GetLocalizedText(21468))
        End If

        ToilTotal = 0
        AnyColumn = False
        ColumnText = ""
        ' One field is written per entry in _csvColumns, looked up by each entry's FirstText.
        LastDayIdx = _csvColumns.Count - 1
        For D = 0 To LastDayIdx
            DayTotal = GetColumnMinutes(RowIndex, TS, _csvColumns(D).FirstText)
            If DayTotal <> 0 Then AnyColumn = True
            ' Zero is written as an empty field. Other values become hours rounded to two places,
            ' so 100 minutes gives 1.67. Any non-zero value, even a negative one, marks the row as
            ' having data.
            ColumnText &= IIf(DayTotal = 0, "", Math.Round(DayTotal / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
        Next D

        ' These totals must be reset before AccumulateTotals, because it adds to them rather than
        ' assigning them.
        OvertimeTotal = 0
        NightTotal = 0
        ColumnMinutes = GetColumnMinutes(RowIndex, TS, CStr(GetLocalizedText(23578)))
        RoleMinutes1 = TS.Rows(RowIndex).RoleMinutes(CStr(GetLocalizedText(23508)), False)
        RoleMinutes2 = TS.Rows(RowIndex).RoleMinutes(CStr(GetLocalizedText(23354)), False)
        RoleMinutes3 = TS.Rows(RowIndex).RoleMinutes(StringTable.StringTable.GetMessageText(23410), False)
        RoleMinutes4 = TS.Rows(RowIndex).RoleMinutes(CStr(GetLocalizedText(23592)), False)
        RoleMinutes5 = TS.Rows(RowIndex).RoleMinutes(CStr(GetLocalizedText(23454)), False)
        RoleMinutes6 = TS.Rows(RowIndex).RoleMinutes(CStr(GetLocalizedText(23618)), False)
        RoleMinutes7 = TS.Rows(RowIndex).RoleMinutes(StringTable.StringTable.GetMessageText(23648), False)
        RoleMinutes8 = TS.Rows(RowIndex).RoleMinutes(CStr(GetLocalizedText(23676)), False)
        RoleMinutes9 = TS.Rows(RowIndex).RoleMinutes(StringTable.StringTable.GetMessageText(23708), False)
        RoleMinutes10 = TS.Rows(RowIndex).RoleMinutes(StringTable.StringTable.GetMessageText(23568), False)

        AccumulateTotals(RowIndex, TS, ToilTotal, OvertimeTotal, NightTotal)

        ' Exit Function returns the name prefix already built, so a row with no non-zero figure
        ' still yields the name part without any hour fields.
        If ToilTotal = 0 AndAlso Not AnyColumn AndAlso OvertimeTotal = 0 AndAlso NightTotal = 0 AndAlso ColumnMinutes = 0 AndAlso RoleMinutes1 = 0 AndAlso RoleMinutes2 = 0 AndAlso RoleMinutes3 = 0 AndAlso RoleMinutes4 = 0 AndAlso RoleMinutes5 = 0 AndAlso RoleMinutes6 = 0 AndAlso RoleMinutes7 = 0 AndAlso RoleMinutes8 = 0 AndAlso RoleMinutes9 = 0 AndAlso RoleMinutes10 = 0 Then Exit Function

        ProcessContractor &= IIf(ToilTotal = 0, "", Math.Round(ToilTotal / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
        ProcessContractor &= ColumnText
        ProcessContractor &= IIf(OvertimeTotal = 0, "", Math.Round(OvertimeTotal / 60, 2)) & StringTable.StringTable.GetMessageText(21468)
        ProcessContractor &= IIf(NightTotal = 0, "", Math.Round(NightTotal / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(ColumnMinutes = 0, "", Math.Round(ColumnMinutes / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes1 = 0, "", Math.Round(RoleMinutes1 / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes2 = 0, "", Math.Round(RoleMinutes2 / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes3 = 0, "", Math.Round(RoleMinutes3 / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes4 = 0, "", Math.Round(RoleMinutes4 / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes5 = 0, "", Math.Round(RoleMinutes5 / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes6 = 0, "", Math.Round(RoleMinutes6 / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes7 = 0, "", Math.Round(RoleMinutes7 / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes8 = 0, "", Math.Round(RoleMinutes8 / 60, 2)) & GetLocalizedText(21468)
        ProcessContractor &= IIf(RoleMinutes9 = 0, "", Math.Round(RoleMinutes9 / 60, 2)) & GetLocalizedText(21468)
        ' The final field has no trailing delimiter, unlike every field before it.
        ProcessContractor &= IIf(RoleMinutes10 = 0, "", Math.Round(RoleMinutes10 / 60, 2))

    End Function


End Class
End Namespace
