' Turns a timesheet into rows of the report's TimeSheetDT table, one row per site code, staff code
' and pay group, with hours and amounts summed per pay-group column. BuildTimeSheetRows walks each
' day in the requested range and each shift on it. It keeps only staff listed in SelStaffDic under
' TimeBoxAndStaffKey and not hidden on reports. For every split column it works out column, total
' and paid hours and an amount, then hands them to AddTimeSheet, which finds or creates the
' matching row and adds the values in. Repeated calls for the same staff and pay group therefore
' sum across days, shifts and splits, and amount cells only grow for users holding the
' admin-financials permission.
Option Explicit On
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGBOOTReport
    Inherits frmRGBaseReport

    ''' <summary>
    ''' WorkerList, StaffName and CurrTimeBoxCode are reset for each in-range day, and WorkersCSStv
    ''' is overwritten for each shown staff member. ColumnsToRemove is the one argument filled for
    ''' the caller: it collects names of columns that are neither sent to payroll nor budgeted. A
    ''' Nothing timesheet adds no rows.
    ''' </summary>
    Private Sub BuildTimeSheetRows(ByVal TS As Timesheet,
                                   ByVal SiteInfo As clsSiteFiles,
                                   ByVal StartDate As Date,
                                   ByVal FinishDate As Date,
                                   ByVal WorkerList As String,
                                   ByVal StaffName As String,
                                   ByVal CurrTimeBoxCode As String,
                                   ByVal SelStaffDic As SortedList(Of String, List(Of clsSelectedStaffInfo)),
                                   ByVal TimeBoxAndStaffKey As String,
                                   ByVal WorkersCSStv As String,
                                   ByVal ColumnsToRemove As List(Of String),
                                   ByVal Award As CustomisedAward)
        If TS Is Nothing Then Exit Sub
        Dim DetStaffDic As SortedList(Of String, StaffListItem) 'THIS DICTIONARY CAN HAVE MULTIPLE RECORDS FOR ONE STAFF CODE!
        DetStaffDic = New SortedList(Of String, StaffListItem)
        Dim i As Integer
        ' Staff are indexed by Mongo_Id, or by staff code when that id is zero, matching how
        ' DetKey is built for each shift below. A later entry with a key already seen replaces the
        ' earlier one, so only the last record per key is kept.
        For i = 0 To TS.Staff.Count - 1
            Dim SI As StaffListItem
            SI = TS.Staff(i)
            Dim Key As String = SI.Mongo_Id
            If Key = 0 Then Key = SI.Code
            If Not DetStaffDic.ContainsKey(Key) Then
                DetStaffDic.Add(Key, SI)
            Else
                DetStaffDic.Item(Key) = SI
            End If
        Next
        ' Every row from this timesheet is dated with the timesheet's start date rather than the
        ' day. AddTimeSheet matches rows on site code, staff code and pay group only, so all days
        ' of one timesheet fold into the same row.
        Dim TSStartDate As Date = TS.StartDate
        Dim TSDate As Date = TSStartDate
        ' Days are visited by position through the key list. The range test is inclusive, so a day
        ' equal to StartDate or FinishDate is kept.
        For i = 0 To TS.Days.Count - 1
            TSDate = TS.Days.Items.Keys(i)
            If TSDate >= StartDate AndAlso TSDate <= FinishDate Then
                Dim CurrDate As Date
                WorkerList = ""
                StaffName = ""
                CurrTimeBoxCode = _periodLabels.Keys(0) 'Currently ignoring Times.
                CurrDate = TSDate
                If TS.Days.Items.ContainsKey(CurrDate) Then
                    Dim TSDay As Timesheet.Day
                    TSDay = TS.Days.Items(CurrDate)
                    Dim SSI As Integer, LnObj As Boolean
                    For SSI = 0 To TSDay.Shifts.Count - 1
                        Dim TSH As Timesheet.Shift
                        TSH = TSDay.Shifts.Item(SSI)
                        Dim StaffCode As String = TSH.StaffCode
                        'FOR REPORTS WE ARE GOING TO UTILISE THE STAFF CODE TO UNIQUELY IDENTIFY EACH STAFF MEMBER. THIS CAN LEAD TO COMPLICATIONS WHERE MONGO ID IS USED,
                        Dim Loc As String = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(TS.Staff, TSH.StaffCode, True)
                        ' MongoID stays -1 when the shift's staff code is not in the timesheet
                        ' staff list, and this value is what gets compared against StaffID below.
                        ' When the staff record's Mongo_Id is zero, the staff code is converted
                        ' and used instead.
                        Dim MongoID As Long = -1
                        If Not Loc = -1 Then
                            MongoID = TS.Staff(Loc).Mongo_Id
                            If MongoID = 0 Then MongoID = StaffCode
                        End If

                        If WorkerList = "" Then WorkerList = TSH.StaffCode
                        ' DetKey follows the same id-or-code scheme as DetStaffDic. A staff member
                        ' missing from it gets a blank StaffListItem and an empty pay group.
                        Dim DetKey As String = StaffCode
                        If Not Loc = -1 AndAlso TS.Staff(Loc).Mongo_Id <> 0 Then DetKey = TS.Staff(Loc).Mongo_Id
                        Dim DetStaff As Boolean = DetStaffDic.ContainsKey(DetKey)
                        Dim SI As New StaffListItem
                        If DetStaff Then SI = DetStaffDic.Item(DetKey)
                        ' A shift is shown only when SelStaffDic has an entry for
                        ' TimeBoxAndStaffKey and that entry lists a StaffID equal to MongoID. If
                        ' the key is absent, nothing is shown, and a record flagged HideOnReports
                        ' is dropped even when selected.
                        LnObj = True
                        Dim ObjStaffFound As Boolean = False
                        If SelStaffDic.ContainsKey(TimeBoxAndStaffKey) Then
                            For StaffNdx As Integer = 0 To SelStaffDic.Item(TimeBoxAndStaffKey).Count - 1
                                If SelStaffDic.Item(TimeBoxAndStaffKey).Item(StaffNdx).StaffID = MongoID Then
                                    ObjStaffFound = True
                                    Exit For
                                End If
                            Next
                        End If
                        LnObj = LnObj AndAlso If(Not SelStaffDic.ContainsKey(TimeBoxAndStaffKey), False, ObjStaffFound)
                        Dim MyGroup As String = ""
                        If DetStaff Then
                            MyGroup = SI.PayGroup
                            If SI.HideOnReports Then
                                LnObj = False
                            End If
                        End If

                        If LnObj Then
                            ' StaffName and WorkerList set here feed only the zero row for a shift
                            ' without splits. Rows built from split data take the name from
                            ' SiteInfo.FullStaffName instead.
                            StaffName = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(TimeBoxAndStaffKey, SI, False, False, False, False, False, False, False, False)
                            WorkerList = TSH.StaffCode
                            WorkersCSStv = SI.ExternalPayrollCode
                            Dim ColommHourDIC As SortedList(Of String, Double)
                            ColommHourDIC = New SortedList(Of String, Double)
                            If TSH.Splits.Count > 0 Then
                                For Each split As Timesheet.Split In TSH.Splits
                                    If split.TSColumns.Count > 0 Then
                                        Dim j As Integer
                                        For j = 0 To split.TSColumns.Count - 1
                                            Dim clnNdx As Integer
                                            clnNdx = split.TSColumns.Keys(j)

                                            ' A split column index outside the pay group's column
                                            ' list adds nothing.
                                            If clnNdx < TS.PayGroups.Columns.Count Then
                                                Dim ColName As String
                                                ColName = TS.PayGroups.Columns.Item(clnNdx).Name
                                                Dim Spns As List(Of Timesheet.Column.Span)
                                                Spns = split.TSColumns(clnNdx).Spans
                                                Dim ColumnHours As Single
                                                Dim HoursWithOutOBPaid As Single
                                                Dim HoursPaid As Single
                                                Dim TotalColHours As Single
                                                Dim PaidHours As Single
                                                Dim DollarsPaid As Single
                                                Dim OBP As Single = 0
                                                ' Column minutes are turned into hours, e.g. 450
                                                ' minutes gives 7.5.
                                                Dim UnitWorkingHrs As Single = TimesheetUtilsv2_0._Split.modAPISplit.GetColMinutes(split, clnNdx, OBP) / 60
                                                ' The stored value is cents scaled by 1000, so this
                                                ' yields a dollar amount despite the variable name,
                                                ' e.g. 2,550,000 gives 25.5.
                                                HoursWithOutOBPaid = split.TSColumns(clnNdx).BeforeBonusCentsTimes1000 / 100000 '100000 = (100 * 1000)
                                                ColumnHours = UnitWorkingHrs
                                                HoursPaid = 0
                                                DollarsPaid = 0
                                                TotalColHours = 0
                                                PaidHours = 0
                                                Dim _splitDurationInHrs As Double
                                                ' The split's length in hours is the fallback for
                                                ' ColumnHours further down. A split with no spans
                                                ' counts as zero length.
                                                If Spns.Count = 0 Then
                                                    _splitDurationInHrs = 0
                                                Else
                                                    _splitDurationInHrs = (split.EndTime - split.StartTime).TotalHours
                                                End If

                                                Dim ColumnValid As Boolean = True
                                                Dim tmpFixedRate As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetFixedRate(TS.PayGroups.Columns(clnNdx), Award)
                                                If tmpFixedRate >= 0 Then DollarsPaid = (AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(TS.PayGroups.Columns(clnNdx), Award) * tmpFixedRate) * ColumnHours
                                                If TS.PayGroups.Columns(clnNdx).InclInHrsTot Then
                                                    TotalColHours = ColumnHours
                                                    DollarsPaid = HoursWithOutOBPaid
                                                Else
                                                    TotalColHours = 0
                                                End If

                                                If TS.PayGroups.Columns(clnNdx).IsDollars Then
                                                    DollarsPaid = HoursWithOutOBPaid
                                                End If
                                                ' Paid columns count their hours as paid and report
                                                ' the before-bonus amount. Columns excluded from
                                                ' paid time split two ways. If not sent to payroll
                                                ' and not budgeted, hours and amount are zero and
                                                ' the column name is added once to ColumnsToRemove.
                                                ' Otherwise hours paid are zero and the amount is
                                                ' kept only for budgeted columns.
                                                If TS.PayGroups.Columns(clnNdx).ExclFromHrsPaid = False Then
                                                    HoursPaid = ColumnHours
                                                    DollarsPaid = HoursWithOutOBPaid
                                                Else ' Column are not added into Paid time
                                                    If TS.PayGroups.Columns(clnNdx).NotToPayroll AndAlso
                                                       TS.PayGroups.Columns(clnNdx).InBudget = False Then
                                                        HoursPaid = 0
                                                        DollarsPaid = 0
                                                        If Not ColumnsToRemove.Contains(ColName) Then
                                                            ColumnsToRemove.Add(ColName)
                                                        End If
                                                    Else
                                                        HoursPaid = 0
                                                        If Not TS.PayGroups.Columns(clnNdx).InBudget Then
                                                            HoursWithOutOBPaid = 0
                                                        End If
                                                        DollarsPaid = HoursWithOutOBPaid
                                                    End If
                                                End If


                                                ' PaidHours takes the column hours when the column
                                                ' counts as paid time or is included in the hours
                                                ' total.
                                                If TS.PayGroups.Columns(clnNdx).InclInHrsTot Then
                                                    TotalColHours = ColumnHours
                                                Else
                                                    TotalColHours = 0
                                                End If

                                                If TS.PayGroups.Columns(clnNdx).ExclFromHrsPaid = False OrElse
                                                   TS.PayGroups.Columns(clnNdx).InclInHrsTot = True Then
                                                    PaidHours = ColumnHours
                                                End If
                                                ' Shift stays empty in every row built from split
                                                ' data.
                                                Dim Shift As String = ""
                                                ' When total, paid and column hours are all zero,
                                                ' the split's own length stands in for ColumnHours,
                                                ' e.g. a 09:00 to 13:00 split with spans gives 4. A
                                                ' zero-length split marks the column invalid
                                                ' instead, and no row is touched.
                                                If (TotalColHours = 0 And HoursPaid = 0) AndAlso
                                                    (ColumnHours = 0) Then
                                                    If _splitDurationInHrs <> 0 Then
                                                        ColumnHours = _splitDurationInHrs
                                                    Else
                                                        ColumnValid = False
                                                    End If
                                                End If
                                                ' Arguments are positional: TotalColHours lands in
                                                ' AddTimeSheet's HoursWorked parameter and PaidHours
                                                ' in its TotalColHours parameter.
                                                If ColumnValid Then AddTimeSheet(SiteInfo.SiteName, SiteInfo.FullStaffName(TSH.StaffCode, False, TS.Staff), TSStartDate, ColumnHours, TotalColHours, HoursPaid, ColName, SiteInfo.SiteCode, TSH.StaffCode, PaidHours, Shift, MyGroup, DollarsPaid, WorkersCSStv)
                                            End If
                                        Next
                                    End If
                                Next
                            Else
                                ' A shown shift with no splits still gets a zero row under the
                                ' first period label with a blank pay group, so the staff member
                                ' appears in the report.
                                AddTimeSheet(SiteInfo.SiteName, StaffName, TSStartDate, 0, 0, 0, CurrTimeBoxCode, SiteInfo.SiteCode, WorkerList, 0, "", "", 0, WorkersCSStv)
                            End If
                        End If
                    Next
                Else
                    ' A day with no entry still produces a zero row. Since WorkerList and
                    ' StaffName were just cleared, its staff code and name are empty.
                    AddTimeSheet(SiteInfo.SiteName, StaffName, TSStartDate, 0, 0, 0, CurrTimeBoxCode, SiteInfo.SiteCode, WorkerList, 0, "", "", 0, WorkersCSStv)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each call rebuilds the caption from BaseReportName and the period selector's start and end
    ''' values, formatted day/month/year. It replaces ReportTitle rather than appending to it.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim MyCaption As String = BaseReportName
        Dim FromDate As String, ToDate As String
        Dim DateFrom As Date
        DateFrom = SrPeriodSel.dtpStart.Value
        FromDate = DateFrom.ToString("dd/MM/yyyy")
        ToDate = SrPeriodSel.dtpEnd.Value.ToString("dd/MM/yyyy")
        MyCaption &= " (For " & FromDate & " To " & ToDate & ")"
        ReportTitle = MyCaption
    End Sub

    ''' <summary>
    ''' Parameters are Object so values go straight into DataRow cells, and the += steps below rely
    ''' on late-bound addition to each cell's current value. Calls that differ in date, column or
    ''' name but share site code, staff code and pay group add into one row.
    ''' </summary>
    Public Sub AddTimeSheet(ByVal Sitename As Object, ByVal Staffname As Object, ByVal Startdate As Object, ByVal ColumnHours As Object, ByVal HoursWorked As Object, ByVal HoursPaid As Object, ByVal ColumnName As Object, ByVal SiteCode As Object, ByVal StaffCode As Object, ByVal TotalColHours As Object, ByVal Shift As String, ByVal PayGroup As String, ByVal DollarsPaid As Double, ByVal PayrollCode As Object)
        Dim SelectFilter As String = ""
        ' Staff code and pay group are escaped before quoting, since they become part of a
        ' DataTable.Select expression.
        SelectFilter = StringResources2.StringTable.GetMessageText(552820) & _quoteUtils.Squote(CStr(SiteCode)) & StringResources2.StringTable.GetMessageText(552846) & _quoteUtils.Squote(EscapeSqlText(_quoteUtils, CStr(StaffCode)))
        SelectFilter = SelectFilter & StringResources2.StringTable.GetMessageText(552952) & _quoteUtils.Squote(EscapeSqlText(_quoteUtils, PayGroup))
        Dim MatchRows() As DataRow
        MatchRows = TimeSheetDT.Select(SelectFilter)
        Dim Row As DataRow
        Row = Nothing
        ' Only a single match is reused; with no match, or with more than one, a fresh row is
        ' created. A reused row may not yet have this column or its companion column set, so
        ' DBNull there becomes 0 before adding.
        If MatchRows.Length = 1 Then
            Row = MatchRows(0)
            If IsDBNull(Row(ColumnName)) Then
                Row(ColumnName) = 0
            End If
            If IsDBNull(Row(ColumnName + StringResources2.StringTable.GetMessageText(552808))) Then
                Row(ColumnName + StringResources2.StringTable.GetMessageText(552808)) = 0
            End If
        Else
            ' A new row gets its accumulator cells zeroed and its site, pay group, staff code,
            ' payroll code, name and date set once. Later calls for the same key only add to the
            ' accumulators.
            Row = TimeSheetDT.NewRow
            Row(StringResources2.StringTable.GetMessageText(515218)) = 0
            Row(StringResources2.StringTable.GetMessageText(516676)) = 0
            Row(StringResources2.StringTable.GetMessageText(515242)) = 0
            Row(StringResources2.StringTable.GetMessageText(552660)) = 0
            Row(StringResources2.StringTable.GetMessageText(552738)) = 0
            Row(StringResources2.StringTable.GetMessageText(552694)) = 0
            Row(StringResources2.StringTable.GetMessageText(552768)) = 0
            Row(StringResources2.StringTable.GetMessageText(552988)) = Sitename
            Row(StringResources2.StringTable.GetMessageText(43298)) = SiteCode
            Row(StringResources2.StringTable.GetMessageText(26730)) = PayGroup
            Row(StringResources2.StringTable.GetMessageText(67442)) = StaffCode
            Row(StringResources2.StringTable.GetMessageText(552634)) = PayrollCode
            Row(StringResources2.StringTable.GetMessageText(553008)) = Staffname
            Row(StringResources2.StringTable.GetMessageText(26986)) = Startdate
            Row(ColumnName) = 0
            Row(ColumnName + StringResources2.StringTable.GetMessageText(552808)) = 0
            Row(StringResources2.StringTable.GetMessageText(516702)) = 0
            TimeSheetDT.Rows.Add(Row)
        End If
        ' These three cells take TotalColHours, HoursWorked and HoursPaid in that order. With
        ' BuildTimeSheetRows's positional call, that means paid hours, total-column hours and
        ' hours paid.
        Row(StringResources2.StringTable.GetMessageText(515218)) += TotalColHours
        Row(StringResources2.StringTable.GetMessageText(516676)) += HoursWorked
        Row(StringResources2.StringTable.GetMessageText(515242)) += HoursPaid
        ' Amount cells grow only for users allowed SEE_ADMIN_FINANCIALS; otherwise they keep the
        ' zero set when the row was made. One of the two amount totals takes DollarsPaid only when
        ' HoursWorked is nonzero.
        If IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            If IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                If HoursWorked <> 0 Then
                    Row(StringResources2.StringTable.GetMessageText(552660)) += DollarsPaid
                End If
                Row(StringResources2.StringTable.GetMessageText(552738)) += DollarsPaid
            End If
        End If
        ' Each call adds its hours both to the named column and to the running all-columns hours
        ' cell. Its amount goes to the column's companion cell when permitted.
        Row(ColumnName) += ColumnHours
        If IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            If IsActionAllowed(_comodFiles.Access, enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                Row(ColumnName + StringResources2.StringTable.GetMessageText(552808)) += DollarsPaid
            End If
        End If
        Row(StringResources2.StringTable.GetMessageText(516702)) += ColumnHours
    End Sub

End Class
End Namespace
