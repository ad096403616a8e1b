' Decides which staff entries and list items belong to particular pay groups, and builds delimited
' text lines plus exception-report rows from a fourteen-day submitted timesheet row. Pay groups
' are tested with a Select Case against texts fetched from StringTable. The two builders take a
' row, gate on its total minutes for one role, and add a detail row to the first section of
' ExceptionReport. They then try to describe all worked days as one unbroken run and otherwise
' emit one line per worked day. FormatMinutesSummary instead formats three totals gathered by
' AccumulateTotals.
Imports WelroDex.modModule1
Imports WelroDex.modPrint
Imports WelroDex.BridaTo
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clDalsaLio

    ''' <summary>
    ''' True only when the entry's pay group equals text 24520 or 20604. IsListItemIncluded tests
    ''' the same two codes for list items, so a change to one set should be mirrored in the other.
    ''' </summary>
    Private Function HasEligiblePayGroup(entry As clStaff.Entry) As Boolean
        Dim result As Boolean
        Select Case entry.PayGroup
            Case StringTable.StringTable.GetMessageText(24520), StringTable.StringTable.GetMessageText(20604)
                result = True
            Case Else
                result = False
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Matches texts 24548 and 20036, the same pair IsListItemEligible uses for list items.
    ''' </summary>
    Private Function IsPayGroupIncluded(entry As clStaff.Entry) As Boolean
        Dim result As Boolean
        Select Case entry.PayGroup
            Case StringTable.StringTable.GetMessageText(24548), StringTable.StringTable.GetMessageText(20036)
                result = True
            Case Else
                result = False
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Matches three codes, two of which also appear in the sets above, so one pay group can
    ''' satisfy more than one of these predicates at once.
    ''' </summary>
    Private Function IsPayGroupExcluded(entry As clStaff.Entry) As Boolean
        Dim result As Boolean
        Select Case entry.PayGroup
            Case StringTable.StringTable.GetMessageText(20604), StringTable.StringTable.GetMessageText(20036), StringTable.StringTable.GetMessageText(21406)
                result = True
            Case Else
                result = False
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Same codes as HasEligiblePayGroup, applied to a StaffListItem instead of a staff entry.
    ''' </summary>
    Private Function IsListItemIncluded(item As StaffListItem) As Boolean
        Dim result As Boolean
        Select Case item.PayGroup
            Case StringTable.StringTable.GetMessageText(24520), StringTable.StringTable.GetMessageText(20604)
                result = True
            Case Else
                result = False
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Same codes as IsPayGroupIncluded, applied to a StaffListItem.
    ''' </summary>
    Private Function IsListItemEligible(item As StaffListItem) As Boolean
        Dim result As Boolean
        Select Case item.PayGroup
            Case StringTable.StringTable.GetMessageText(24548), StringTable.StringTable.GetMessageText(20036)
                result = True
            Case Else
                result = False
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Same three codes as IsPayGroupExcluded, applied to a StaffListItem.
    ''' </summary>
    Private Function IsListItemRejected(item As StaffListItem) As Boolean
        Dim result As Boolean
        Select Case item.PayGroup
            Case StringTable.StringTable.GetMessageText(20604), StringTable.StringTable.GetMessageText(20036), StringTable.StringTable.GetMessageText(21406)
                result = True
            Case Else
                result = False
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Returns the line text for one role on a row and, as a side effect, appends a detail row to
    ''' ExceptionReport whenever the role has any minutes. It returns an empty string when the role
    ''' total is zero.
    ''' </summary>
    Private Function BuildDayRangeSummary(code As String, roleLabel As String, roleName As String, addExtraColumn As Boolean, suffix As String, periodEnd As DateTime, row As clSubmitted.clRow, staffName As String, payrollCode As String, category As String) As String
        ' The period is fourteen days ending on periodEnd, so day index 0 is periodEnd minus 13
        ' and index 13 is periodEnd itself.
        Dim periodStart As DateTime = periodEnd.AddDays(-13)
        Dim result As String = ""
        ' This row total decides whether anything is produced at all; the per-day minutes are read
        ' separately below.
        Dim totalMinutes As Integer = row.RoleMinutes(roleName, False)
        If totalMinutes > 0 Then
            Dim startText As String = ""
            Dim endText As String = ""
            Dim runStart As Integer = -1
            Dim lastDay As Integer = -1
            Dim runLength As Integer = -1
            Dim detail As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            detail.Cells.AddText(staffName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            detail.Cells.AddText(payrollCode, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            detail.Cells.AddText(category, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            detail.Cells.AddText(roleLabel & StringTable.StringTable.GetMessageText(24574), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            detail.Cells.AddText(StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            ' The report row is added before the run check, so it appears whether the output
            ' becomes one range line or several single-day lines.
            ExceptionReport.Sections(0).Rows.Add(detail)

            ' Looks for a single unbroken run of worked days. The first worked day after a gap
            ' clears runStart and stops the scan, which forces the per-day output below.
            For dayIndex As Integer = 0 To 13
                If GetDayRoleMinutes(row.Days(dayIndex), roleName, False) > 0 Then
                    If runStart = -1 Then
                        runStart = dayIndex
                    ElseIf lastDay <> dayIndex - 1 Then
                        runStart = -1
                        Exit For
                    End If
                    ' runLength starts at -1, so after a run of n days it holds n-1, the offset of
                    ' the last day from runStart.
                    runLength += 1
                    lastDay = dayIndex
                End If
            Next

            If runStart <> -1 Then
                startText = Format(periodStart.AddDays(runStart), StringTable.StringTable.GetMessageText(22974))
                ' For example, worked days 3, 4 and 5 give runStart 3 and runLength 2, so the end
                ' date is periodStart plus 5, the last worked day.
                endText = Format(periodStart.AddDays(runStart + runLength), StringTable.StringTable.GetMessageText(22974))
                ' One line carries the row total with the run's first and last dates.
                ' addExtraColumn appends text 17466 once more before the closing pieces.
                result = StringTable.StringTable.GetMessageText(17466) & code & StringTable.StringTable.GetMessageText(24602) & totalMinutes.ToString() & StringTable.StringTable.GetMessageText(17466) & startText & StringTable.StringTable.GetMessageText(17466) & endText & StringTable.StringTable.GetMessageText(17466) & suffix & IIf(addExtraColumn, StringTable.StringTable.GetMessageText(17466), "") & StringTable.StringTable.GetMessageText(17466) & StringTable.StringTable.GetMessageText(4824)
            Else
                ' Non-contiguous days give one line per worked day. Each line uses that day's own
                ' minutes, and the lines are concatenated in day order.
                For dayIndex2 As Integer = 0 To 13
                    Dim dayMinutes As Integer = GetDayRoleMinutes(row.Days(dayIndex2), roleName, False)
                    If dayMinutes > 0 Then
                        Dim dayText As String = Format(periodStart.AddDays(dayIndex2), StringTable.StringTable.GetMessageText(22974))
                        ' A single day is written as a range whose start and end are the same
                        ' date, so every line keeps the same field layout as the range form.
                        result &= StringTable.StringTable.GetMessageText(17466) & code & StringTable.StringTable.GetMessageText(24602) & dayMinutes.ToString() & StringTable.StringTable.GetMessageText(17466) & dayText & StringTable.StringTable.GetMessageText(17466) & dayText & StringTable.StringTable.GetMessageText(17466) & suffix & IIf(addExtraColumn, StringTable.StringTable.GetMessageText(17466), "") & StringTable.StringTable.GetMessageText(17466) & StringTable.StringTable.GetMessageText(4824)
                    End If
                Next
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Works the same way as BuildDayRangeSummary, with the role fixed to text 23568 and the name
    ''' and payroll code taken from the staff entry. Each output line is wrapped in texts 24664 and
    ''' 24680 and carries no code, suffix or extra column.
    ''' </summary>
    Private Function BuildRangeDetailText(periodEnd As DateTime, row As clSubmitted.clRow, staff As clStaff.Entry, category As String) As String
        Dim periodStart As DateTime = periodEnd.AddDays(-13)
        Dim result As String = ""
        Dim totalMinutes As Integer = row.RoleMinutes(StringTable.StringTable.GetMessageText(23568), False)
        If totalMinutes > 0 Then
            Dim startText As String = ""
            Dim endText As String = ""
            Dim runStart As Integer = -1
            Dim lastDay As Integer = -1
            Dim runLength As Integer = -1
            Dim detail As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            detail.Cells.AddText(staff.FullName(False, False, False, False), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            detail.Cells.AddText(staff.ExternalPayrollCode, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            detail.Cells.AddText(category, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            detail.Cells.AddText(StringTable.StringTable.GetMessageText(24612), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            detail.Cells.AddText(StringTable.StringTable.GetMessageText(23304), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
            ExceptionReport.Sections(0).Rows.Add(detail)

            For dayIndex As Integer = 0 To 13
                If GetDayRoleMinutes(row.Days(dayIndex), StringTable.StringTable.GetMessageText(23568), False) > 0 Then
                    If runStart = -1 Then
                        runStart = dayIndex
                    ElseIf lastDay <> dayIndex - 1 Then
                        runStart = -1
                        Exit For
                    End If
                    runLength += 1
                    lastDay = dayIndex
                End If
            Next

            If runStart <> -1 Then
                startText = Format(periodStart.AddDays(runStart), StringTable.StringTable.GetMessageText(22974))
                endText = Format(periodStart.AddDays(runStart + runLength), StringTable.StringTable.GetMessageText(22974))
                ' runLength is again the offset of the last worked day, so a single worked day
                ' yields equal start and end dates.
                result = StringTable.StringTable.GetMessageText(24664) & totalMinutes.ToString() & StringTable.StringTable.GetMessageText(17466) & startText & StringTable.StringTable.GetMessageText(17466) & endText & StringTable.StringTable.GetMessageText(24680)
            Else
                For dayIndex2 As Integer = 0 To 13
                    Dim dayMinutes As Integer = GetDayRoleMinutes(row.Days(dayIndex2), StringTable.StringTable.GetMessageText(23568), False)
                    If dayMinutes > 0 Then
                        Dim dayText As String = Format(periodStart.AddDays(dayIndex2), StringTable.StringTable.GetMessageText(22974))
                        result = result & StringTable.StringTable.GetMessageText(24664) & dayMinutes.ToString() & StringTable.StringTable.GetMessageText(17466) & dayText & StringTable.StringTable.GetMessageText(17466) & dayText & StringTable.StringTable.GetMessageText(24680)
                    End If
                Next
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns an empty string when all three totals are zero. Otherwise it returns one line with
    ''' three fields in fixed order between texts 24694 and 24710, followed by text 4824.
    ''' </summary>
    Private Function FormatMinutesSummary(staffIndex As Integer, submitted As clSubmitted) As String
        Dim result As String = ""
        Dim firstTotal As Integer = 0
        Dim secondTotal As Integer = 0
        Dim thirdTotal As Integer = 0
        ' The three totals start at zero and are tested straight after this call, so the result
        ' relies on AccumulateTotals filling them for this staff index.
        AccumulateTotals(staffIndex, submitted, firstTotal, secondTotal, thirdTotal)
        If firstTotal > 0 OrElse secondTotal > 0 OrElse thirdTotal > 0 Then
            ' A zero total becomes an empty field but keeps its delimiters, so positions stay
            ' fixed. For example, totals 0, 45 and 0 give an empty first field, 45 in the second
            ' and an empty third.
            result = StringTable.StringTable.GetMessageText(24694) & IIf(firstTotal = 0, "", firstTotal)
            result &= StringTable.StringTable.GetMessageText(17466) & IIf(secondTotal = 0, "", secondTotal) & StringTable.StringTable.GetMessageText(17466)
            result &= IIf(thirdTotal = 0, "", thirdTotal) & StringTable.StringTable.GetMessageText(24710) & StringTable.StringTable.GetMessageText(4824)
        End If
        Return result
    End Function

End Class
End Namespace
