' Flattens every submitted time sheet of every site into one DataTable with a row per staff member
' per day, plus an optional adjustment row per staff member. A first pass over all submissions
' gathers the distinct pay category names; these become Double columns placed between fixed
' leading and trailing columns. A second pass walks site, sheet, staff row and day, applying the
' payroll and non-payroll check boxes and the start/end date pickers, and converts minutes to
' hours. The table and column-name list are fields that are rebuilt on each call, so callers read
' them only after this method returns.
#Region "Imports"
Imports System.Data.SqlClient
Imports WelroDex.ObsaTo
#End Region


Namespace WelroDex
Partial Public Class frmMultiSiteTimeSheets
    Inherits System.Windows.Forms.Form

    Sub ProcessTimeSheets()
        Dim a, b As Date
        Dim ColumnName, SiteId, StaffId, StaffName, PayCategory, keyCode As String
        Dim j, Col, i, dayIndex, pc As Integer
        Dim w As clSubmitted
        Dim fileList As List(Of clSubmitted)
        Dim TimeSheet As clSubmitted
        Dim row1 As clSubmitted.clRow
        Dim dayGet As clSubmitted.clDay
        Dim dtpTimeSheet, workDate As DateTime
        Dim dictAdjustments As SortedList(Of String, Double)
        Dim dictPayCategorySumHrs As SortedList(Of String, Double)
        Dim TotalPayableHrs, HoursPaid, hoursWork, HoursPaidAdj, hoursWorkAdj As Double
        Dim minutes As Single
        Dim WagesPayable As Single
        Dim row, row2 As DataRow
        Dim key, FPC As String

        ' A fresh table and an emptied name list on each run, so columns and rows from an earlier
        ' run never carry over.
        _timeSheetTable = New DataTable
        _columnNames.Clear()

        ' Collect the pay category column names of all submitted time sheets
        For Each key In _submissionsByKey.Keys
            ' Pass one looks only at column definitions, not at hours, so it builds the full
            ' column set before any row is written.
            fileList = _submissionsByKey(key)
            If fileList IsNot Nothing AndAlso fileList.Count > 0 Then
                For j = 0 To fileList.Count - 1
                    w = fileList(j)
                    For Col = 0 To w.Columns.Count - 1
                        ColumnName = w.Columns(Col).Name
                        ' Names are kept once across all sites and sheets, in first-seen order; a
                        ' category used by any sheet becomes a column for every row, and rows from
                        ' sheets without it leave it empty.
                        If Not _columnNames.Contains(ColumnName) Then
                            _columnNames.Add(ColumnName)
                        End If
                    Next
                Next
            End If
        Next

        With _timeSheetTable
            .Columns.Add(CStr(ResolveItemByIndex(46654)))
            .Columns.Add(StringTable.StringTable.GetMessageText(272234))
            .Columns.Add(CStr(ResolveItemByIndex(26986)), GetType(Date))
            .Columns.Add(CStr(ResolveItemByIndex(515180)))
            .Columns.Add(CStr(ResolveItemByIndex(515198)), GetType(Date))
            .Columns.Add(CStr(ResolveItemByIndex(515218)), GetType(Double))
            .Columns.Add(CStr(ResolveItemByIndex(516676)), GetType(Double))
            .Columns.Add(StringTable.StringTable.GetMessageText(515242), GetType(Double))
            ' The dynamic category columns sit between the fixed leading and trailing columns.
            For Each ColumnName In _columnNames
                .Columns.Add(ColumnName, GetType(Double))
            Next
            .Columns.Add(CStr(ResolveItemByIndex(43298)))
            .Columns.Add(CStr(ResolveItemByIndex(515264)), GetType(Integer))
            .Columns.Add(StringTable.StringTable.GetMessageText(67442))
            .Columns.Add(CStr(ResolveItemByIndex(516702)), GetType(Double))
        End With
        _timeSheetTable.Rows.Clear()

        ' Only the date parts are kept, so the range test below is inclusive at both ends
        ' regardless of the pickers' time of day.
        a = dtpStartDate.Value.Date
        b = dtpEndDate.Value.Date

        ' An exception anywhere stops all remaining sites and sheets and is shown as a message;
        ' rows added before the failure remain in the table.
        Try
            For Each FPC In _submissionsByKey.Keys
                SiteId = _settingsByKey(FPC)
                fileList = _submissionsByKey(FPC)
                If fileList IsNot Nothing Then
                    If fileList.Count > 0 Then
                        For Each TimeSheet In fileList
                            dtpTimeSheet = TimeSheet.TimeSheetStartDate
                            workDate = dtpTimeSheet
                            For Each row1 In TimeSheet.Rows
                                ' The day offset restarts for each staff row, because each row's
                                ' Days run from the sheet's start date.
                                dayIndex = 0
                                StaffId = row1.StaffCode
                                _staffByCode(FPC).IndexOf(StaffId, True)
                                If _entryNamesByUser(FPC).Keys.Contains(StaffId) Then
                                    StaffName = _entryNamesByUser(FPC)(StaffId)
                                    ' Staff listed under the site in _entryCodesByUser are dropped
                                    ' when the non-payroll box is unchecked, and unlisted staff
                                    ' are dropped when the payroll box is unchecked. A site with
                                    ' no entry there is not filtered, and staff missing from
                                    ' _entryNamesByUser skip both filters and get a composed name.
                                    If Not chkIncNonPayroll.Checked Then
                                        If _entryCodesByUser.ContainsKey(FPC) Then
                                            If _entryCodesByUser(FPC).Contains(StaffId) Then Continue For
                                        End If
                                    End If
                                    If Not chkIncPayroll.Checked Then
                                        If _entryCodesByUser.ContainsKey(FPC) Then
                                            If Not _entryCodesByUser(FPC).Contains(StaffId) Then Continue For
                                        End If
                                    End If
                                Else
                                    StaffName = StringTable.StringTable.GetMessageText(16318) & StaffId & CStr(ResolveItemByIndex(16318))
                                End If

                                ' Adjustments are gathered per staff row and written once as a
                                ' separate row after that row's days.
                                dictAdjustments = New SortedList(Of String, Double)
                                TotalPayableHrs = 0.0
                                ' Sums every column's minutes into hours, e.g. 90 and 150 minutes
                                ' give 1.5 + 2.5 = 4.0. The same total is repeated on each day row
                                ' and on the adjustment row.
                                For pc = 0 To TimeSheet.Columns.Count - 1
                                    TotalPayableHrs += row1.TotalColumnMinutes(pc, "", -1) / 60
                                Next
                                TimeSheet.PayGroups.IndexOfGroup(row1.PayGroup)

                                '*************************************
                                ' Add charge hours
                                For Each dayGet In row1.Days
                                    ' Day n of the row falls n days after the sheet start; with
                                    ' dayIndex 3, a Monday start gives Thursday.
                                    workDate = dtpTimeSheet.AddDays(dayIndex)
                                    If dtpTimeSheet >= a And dtpTimeSheet <= b Then
                                        dictPayCategorySumHrs = New SortedList(Of String, Double)
                                        HoursPaid = 0.0
                                        hoursWork = 0.0
                                        ' Worked hours count columns marked InclInHrsTot, and paid
                                        ' hours count those columns unless ExclFromHrsPaid is set.
                                        ' For example, 120 minutes in a plain column plus 30 in an
                                        ' excluded-from-paid one give hoursWork 150 and HoursPaid
                                        ' 120, written as 2.5 and 2.0 hours.
                                        For i = 0 To TimeSheet.Columns.Count - 1
                                            PayCategory = TimeSheet.Columns(i).Name
                                            minutes = dayGet.GetSplitColumnMinutes(i, "")
                                            If TimeSheet.Columns(i).InclInHrsTot Then
                                                hoursWork += minutes
                                                If Not TimeSheet.Columns(i).ExclFromHrsPaid Then
                                                    HoursPaid += minutes
                                                End If
                                            End If
                                            ' If two columns share a name, only the first one's
                                            ' hours reach the category column.
                                            If Not dictPayCategorySumHrs.Keys.Contains(PayCategory) Then
                                                dictPayCategorySumHrs.Add(PayCategory, minutes / 60)
                                            End If
                                            ' Only positive adjustments are kept, and only the
                                            ' first per category name; each is stored as found,
                                            ' with no division by 60.
                                            If Not dictAdjustments.Keys.Contains(PayCategory) Then
                                                If row1.Adjustments(i) > 0 Then
                                                    dictAdjustments.Add(PayCategory, row1.Adjustments(i))
                                                End If
                                            End If
                                        Next

                                        WagesPayable = dayGet.GetWage(True, TimeSheet.Columns)
                                        ' Each row carries site key, site id, staff name and code,
                                        ' sheet date, the day as formatted text and as a date,
                                        ' hours, wages and the per-category hours.
                                        row = _timeSheetTable.NewRow()
                                        row(CStr(ResolveItemByIndex(43298))) = FPC
                                        row(StringTable.StringTable.GetMessageText(46654)) = SiteId
                                        row(StringTable.StringTable.GetMessageText(272234)) = StaffName
                                        row(StringTable.StringTable.GetMessageText(45532)) = dtpTimeSheet
                                        row(StringTable.StringTable.GetMessageText(515180)) = Format(workDate, StringTable.StringTable.GetMessageText(52292))
                                        row(StringTable.StringTable.GetMessageText(515552)) = workDate
                                        row(CStr(ResolveItemByIndex(516676))) = HoursPaid / 60
                                        row(CStr(ResolveItemByIndex(515218))) = hoursWork / 60
                                        row(CStr(ResolveItemByIndex(515242))) = WagesPayable
                                        For Each keyCode In dictPayCategorySumHrs.Keys
                                            row(keyCode) = dictPayCategorySumHrs(keyCode)
                                        Next
                                        ' The value 1 marks a day row here, while the adjustment
                                        ' row below uses 99 in the same column.
                                        row(StringTable.StringTable.GetMessageText(516760)) = 1
                                        row(CStr(ResolveItemByIndex(67442))) = StaffId
                                        row(CStr(ResolveItemByIndex(516702))) = TotalPayableHrs
                                        _timeSheetTable.Rows.Add(row)
                                    End If
                                    ' Advances even when the day is outside the range, so later
                                    ' days keep their correct offset.
                                    dayIndex += 1
                                Next

                                '     Add the adjustments row
                                If dictAdjustments.Count > 0 Then
                                    row2 = _timeSheetTable.NewRow()
                                    row2(StringTable.StringTable.GetMessageText(43298)) = FPC
                                    row2(CStr(ResolveItemByIndex(46654))) = SiteId
                                    row2(CStr(ResolveItemByIndex(272234))) = StaffName
                                    row2(CStr(ResolveItemByIndex(45532))) = dtpTimeSheet
                                    ' In place of a formatted day, this row takes a resolved item,
                                    ' and both date columns hold the sheet start date.
                                    row2(StringTable.StringTable.GetMessageText(515180)) = ResolveItemByIndex(514542)
                                    row2(CStr(ResolveItemByIndex(515552))) = dtpTimeSheet
                                    HoursPaidAdj = 0.0
                                    hoursWorkAdj = 0.0
                                    ' Adjustment values feed the worked and paid hour totals by
                                    ' the same InclInHrsTot and ExclFromHrsPaid rules as the day
                                    ' rows. They are also written into their own category columns.
                                    For Col = 0 To TimeSheet.Columns.Count - 1
                                        ColumnName = TimeSheet.Columns(Col).Name
                                        If dictAdjustments.Keys.Contains(ColumnName) Then
                                            If TimeSheet.Columns(Col).InclInHrsTot Then
                                                hoursWorkAdj += dictAdjustments(ColumnName)
                                                If Not TimeSheet.Columns(Col).ExclFromHrsPaid Then
                                                    HoursPaidAdj += dictAdjustments(ColumnName)
                                                End If
                                            End If
                                            row2(ColumnName) = dictAdjustments(ColumnName)
                                        End If
                                    Next
                                    row2(CStr(ResolveItemByIndex(516676))) = HoursPaidAdj
                                    row2(CStr(ResolveItemByIndex(515218))) = hoursWorkAdj
                                    ' Wages are zero on the adjustment row, so adding up wages
                                    ' across rows counts only day rows.
                                    row2(StringTable.StringTable.GetMessageText(515242)) = 0
                                    row2(CStr(ResolveItemByIndex(516760))) = 99
                                    row2(CStr(ResolveItemByIndex(67442))) = StaffId
                                    row2(StringTable.StringTable.GetMessageText(516702)) = TotalPayableHrs
                                    _timeSheetTable.Rows.Add(row2)
                                End If
                            Next
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.modMessageBox.Show(Me, ex.Message)
        End Try

    End Sub

End Class
End Namespace
