' Builds the printable timesheet section for one pay group. It starts with a heading row of name,
' wage and per-column titles. Then it adds one row per staff member who passes the display,
' department and group filters, followed by optional total rows. Each data row is built by
' BuildTimesheetRow, which is given the hour accumulators that this function later prints. Once
' the rows are in, the numeric cells of every row are summed per column, and a blank spacer row
' and a bold grand-total row are appended. Layout switches come from location options read for F
' and from global settings.
Option Strict Off
Option Explicit On

Namespace WelroDex
    Partial Public Module modConvertToPrintableData

#Region "Timesheet"

        ''' <summary>
        ''' The returned section always holds the heading row. Data and total rows are added only
        ''' when WithoutColumnTitling is True. The column-summing pass sizes its totals from the
        ''' heading cell count, so heading layout and row layout must agree.
        ''' </summary>
        Private Function BuildTimesheetSection(F As Form, ByVal prop_NameForGroup As String, ByVal pgGroups As clGroups.clPayGroup, ByVal Staff As clStaff, ByVal StartOfWeek As Date, ByVal clsSubmitted As clSubmitted, ByVal GroupsCol As String, ByVal GroupName As String, ByVal WithoutColumnTitling As Boolean, ByVal HasDepartments As Boolean, IsTS_GPU As Boolean, labelstring As String, ByVal isPrintRates As Boolean, ByVal isPrintDept As Boolean, ByVal isPrintHrsToDec As Boolean, ByVal TotalChargedColNeeded As Boolean, ByVal DollarColNeeded As Boolean, ByVal ShowWageRate As Boolean) As clPrintData.SectionDetail

            Dim j As Integer, k As Integer, p As Integer, m As Integer 'Loop counters
            Dim TSRowDetail As clPrintData.RowDetail
            Dim EmptyRowDetail As clPrintData.RowDetail
            Dim GrandTotalRowDetail As clPrintData.RowDetail
            Dim TSSectionDetail As clPrintData.SectionDetail
            Dim TSHeaderRowDetail As clPrintData.HeadingRowDetail
            ' Starts at zero before the staff loop and is passed to every BuildTimesheetRow call,
            ' then printed in the total-hours row.
            Dim HoursReg As Single
            ' Passed to every BuildTimesheetRow call and printed in the grand-total row when rates
            ' and decimal hours are both shown.
            Dim Over99TotHours As Single
            Dim StaffCtr As Integer
            Dim StaffIndex As Integer
            Dim ShowStaff As Boolean
            Dim StartNewRow As Boolean
            Dim thisGroup As clGroups.clGroup = Nothing
            Dim GroupID As Integer
            Dim HeadingGroupIndex As Integer
            Dim HeadingText1 As String, HeadingText2 As String, HeadingText3 As String
            ' Index of the first cell, scanning rows in order, that held a non-negative number;
            ' stays -1 if none was found.
            Dim ColPositionHoursStart As Integer
            Dim ColPositionHoursEnd As Integer
            Dim ColRowCtr As Integer
            ' One running total per heading cell, indexed the same way as the heading cells.
            Dim ColHrsTotal() As Single
            Dim CellValue As Single

            Dim Col As Integer 'data column counter

            'Creating a new section detail object.
            TSSectionDetail = New clPrintData.SectionDetail(GroupsCol, 10, 28, 100, False)

            'Adding a header row:
            TSHeaderRowDetail = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
            ' This optional leading column shifts every later heading cell right by one.
            If _comodFiles.GarviDex.PayrollCodeOnTSCSV Then
                TSHeaderRowDetail.Cells.AddText(CStr(LookupString(245602)), , , , False, Nothing)
            End If

            ' Reloads the location options before SortTimesheetsbyFirst is tested.
            _comodSerialise.ReadLocOpts(F, "", "")
            ' Both branches add the same two headings; only their order follows the sort option.
            If _comodFiles.LocOpts.SortTimesheetsbyFirst Then
                TSHeaderRowDetail.Cells.AddText(CStr(LookupString(245464)), , , , False, Nothing)
                TSHeaderRowDetail.Cells.AddText(CStr(LookupString(25432)), , , , False, Nothing)
            Else
                TSHeaderRowDetail.Cells.AddText(CStr(LookupString(25432)), , , , False, Nothing)
                TSHeaderRowDetail.Cells.AddText(StringResources2.StringTable.GetMessageText(245464), , , , False, Nothing)
            End If

            HeadingText1 = CStr(LookupString(245614))
            HeadingText2 = StringResources2.StringTable.GetMessageText(245642)
            HeadingText3 = CStr(LookupString(245666))
            ' With decimal hours and dollars both printed, the texts rotate: the third takes the
            ' old second text and the first two get new strings, so the trailing dollars column
            ' carries the old second heading.
            If isPrintHrsToDec AndAlso _comodFiles.GlobalSettings.DollarsOnTSSummary Then
                HeadingText3 = HeadingText2
                HeadingText1 = StringResources2.StringTable.GetMessageText(245696)
                HeadingText2 = CStr(LookupString(245736))
            End If

            ' Wage headings go before the data columns when ShowWageRate is set, with the second
            ' text first. Otherwise they go after the data columns, with the first text first.
            If ShowWageRate Then
                TSHeaderRowDetail.Cells.AddText(HeadingText2, , , , False, Nothing)
                TSHeaderRowDetail.Cells.AddText(HeadingText1, , , , False, Nothing)
            End If

            'Column titles:
            HeadingGroupIndex = -1
            HeadingGroupIndex = FindGroupIndex(pgGroups, GroupName)
            For Col = 0 To ColumnCount(clsSubmitted.Columns) - 1
                ' A column shows a placeholder only when it is a pay-group column that the named
                ' group does not use. Unknown columns, or a group that is not found, always show
                ' the column's name or alias.
                If FindColumnIndex(pgGroups, clsSubmitted.Columns(Col).Name) = -1 OrElse HeadingGroupIndex = -1 OrElse pgGroups.GroupUsesColumn(pgGroups.Groups(HeadingGroupIndex).Name, clsSubmitted.Columns(Col).Name, False) Then
                    TSHeaderRowDetail.Cells.AddText(CStr(GetNameOrAlias(clsSubmitted.Columns(Col))), , , , False, Nothing)
                Else
                    TSHeaderRowDetail.Cells.AddText(CStr(LookupString(245772)), , , , False, Nothing)
                End If
            Next Col

            If Not ShowWageRate Then
                TSHeaderRowDetail.Cells.AddText(HeadingText1, , , , False, Nothing)
                TSHeaderRowDetail.Cells.AddText(HeadingText2, , , , False, Nothing)
            End If

            If _comodFiles.GlobalSettings.DollarsOnTSSummary AndAlso isPrintHrsToDec Then
                TSHeaderRowDetail.Cells.AddText(HeadingText3, , , , False, Nothing)
            End If

            If Not HasDepartments AndAlso isPrintRates AndAlso isPrintHrsToDec Then
                TSHeaderRowDetail.Cells.AddText(StringResources2.StringTable.GetMessageText(245666), , , , False, Nothing)
            End If

            TSSectionDetail.HeadingRows.Add(TSHeaderRowDetail)

            Over99TotHours = 0
            ' When WithoutColumnTitling is False, the section returns with its heading only.
            If Not WithoutColumnTitling Then
                Return TSSectionDetail
            End If

            HoursReg = 0

            'We loop through for each staff member.
            For StaffCtr = 0 To RowCount(clsSubmitted.Rows) - 1
                StartNewRow = True
                If IsShownOnTimesheet(Staff, clsSubmitted.Rows(StaffCtr).StaffCode, TotalChargedColNeeded) Then
                    StaffIndex = FindStaffIndex(Staff, clsSubmitted.Rows(StaffCtr).StaffCode, True)
                    ShowStaff = True
                    ' Rows for which SplitColumnMinutes returns zero under labelstring are hidden.
                    If SplitColumnMinutes(clsSubmitted.Rows(StaffCtr), labelstring) = 0 Then
                        ShowStaff = False
                    End If

                    'Department filter:
                    If _comodFiles.GarviDex.ShowDepartmentsSeparatelyOnTimesheet AndAlso DepartmentCount(_comodFiles.GarviDex.Departments) > 0 AndAlso StaffIndex <> -1 AndAlso CompareStrings(labelstring, "", False) <> 0 Then
                        If Not IsInDepartment(Staff(StaffIndex).Code, labelstring) Then
                            ShowStaff = False
                        End If
                    End If

                    If ShowStaff Then
                        ' An empty GroupName keeps every staff member; otherwise the staff
                        ' member's pay group must match it.
                        If GroupName = "" OrElse CompareStrings(GroupName, GetPayGroupName(Staff, clsSubmitted.Rows(StaffCtr).StaffCode), False) = 0 Then
                            thisGroup = Nothing
                            ' The lookup gives the same group on every pass, because GroupName is
                            ' fixed for the call.
                            GroupID = FindGroupIndex(pgGroups, GroupName)
                            If GroupID <> -1 Then
                                thisGroup = pgGroups.Groups(GroupID)
                            End If
                            TSSectionDetail.Rows.Add(BuildTimesheetRow(prop_NameForGroup, pgGroups, Staff, StartOfWeek, clsSubmitted, StaffCtr, HoursReg, HasDepartments, thisGroup, IsTS_GPU, labelstring, isPrintRates, isPrintDept, StartNewRow, isPrintHrsToDec, ShowWageRate, Over99TotHours))
                            StartNewRow = False
                        End If
                    End If
                End If
            Next StaffCtr

            'Total hours row:
            If RowDetailCount(TSSectionDetail.Rows) > 0 AndAlso isPrintRates AndAlso isPrintHrsToDec AndAlso Not HasDepartments Then
                TSRowDetail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                ' k runs to ColumnCount inclusive, so ColumnCount+1 blanks come before the label.
                ' For example, 5 columns give 6 blanks, and the label lands in cell 6.
                For k = 0 To ColumnCount(clsSubmitted.Columns)
                    TSRowDetail.Cells.AddText("", , , , False, Nothing)
                Next k
                TSRowDetail.Cells.AddText(CStr(LookupString(217838)), , , , False, Nothing)
                TSRowDetail.Cells.AddText(CStr(ConcatTwo(LookupString(32352), FormatValue(HoursReg, LookupString(17134)))), , , , False, Nothing)
                TSSectionDetail.Rows.Add(TSRowDetail)
                If _comodFiles.GlobalSettings.DollarsOnTSSummary AndAlso isPrintHrsToDec Then
                    TSRowDetail.Cells.AddText("", , , , False, Nothing)
                End If
            End If

            'Summing the hours columns:
            ColPositionHoursEnd = CellDetailCount(TSSectionDetail.HeadingRows(0).Cells) - 1
            ' With 8 heading cells, ColPositionHoursEnd is 7 and ColHrsTotal has indices 0 to 7.
            ReDim ColHrsTotal(ColPositionHoursEnd)
            ColPositionHoursStart = -1

            ' Every row added so far is summed, including the total-hours row.
            For j = 0 To TSSectionDetail.Rows.Count - 1
                ' When decimal hours and dollars are both printed, the last heading column is left
                ' out of the summing. A row with fewer cells is summed only as far as its last
                ' cell.
                For p = 0 To Math.Min(If(isPrintHrsToDec AndAlso _comodFiles.GlobalSettings.DollarsOnTSSummary, ColPositionHoursEnd - 1, ColPositionHoursEnd), CellDetailCount(TSSectionDetail.Rows(j).Cells) - 1)
                    ' Cells matching this string are rewritten with it and are not summed.
                    If CompareStrings(TSSectionDetail.Rows(j).Cells(p).Body.Text, LookupString(25248), False) = 0 Then
                        TSSectionDetail.Rows(j).Cells(p).Body.Text = CStr(LookupString(25248))
                    Else
                        ' Non-numeric cells read as -9999 and are left out of that column's
                        ' total.
                        Dim CellIsNumeric As Boolean = IsNumeric(TSSectionDetail.Rows(j).Cells(p).Body.Text)
                        CellValue = CSng(IifValue(CellIsNumeric, ValToDouble(GetText(TSSectionDetail.Rows(j).Cells(p).Body)), -9999))
                        ' The start is fixed by the first qualifying cell in row order. If row 0
                        ' first has a number in column 4 and row 1 in column 3, the start stays at
                        ' 4.
                        If CellValue >= 0 And ColPositionHoursStart = -1 Then
                            ColPositionHoursStart = p
                        End If
                        ' Negative numeric values are still added; only non-numeric cells are
                        ' skipped.
                        If CellIsNumeric Then ColHrsTotal(p) += CellValue
                    End If
                Next p
            Next j

            'Grand total row:
            GrandTotalRowDetail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Bold)
            EmptyRowDetail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

            If isPrintRates AndAlso isPrintHrsToDec Then
                ' This widens the total rows by one cell for the Over99TotHours figure. With 8
                ' heading cells, the end becomes 8, giving 9 cells without dollars and 8 with
                ' dollars.
                ColPositionHoursEnd = ColPositionHoursEnd + 1
            End If

            For m = 0 To If(isPrintHrsToDec AndAlso _comodFiles.GlobalSettings.DollarsOnTSSummary, ColPositionHoursEnd - 1, ColPositionHoursEnd)
                GrandTotalRowDetail.Cells.AddText("", , , , False, Nothing)
                EmptyRowDetail.Cells.AddText("", , , , False, Nothing)
            Next m

            ' Total rows are added only when the start is above zero, which leaves a cell to its
            ' left for the label. A start of 0 or -1 adds neither the spacer nor the totals.
            If ColPositionHoursStart > 0 Then
                GrandTotalRowDetail.Cells(ColPositionHoursStart - 1).Body.Text = CStr(LookupString(226440))
                For ColRowCtr = ColPositionHoursStart To If(isPrintHrsToDec AndAlso _comodFiles.GlobalSettings.DollarsOnTSSummary, ColPositionHoursEnd - 1, ColPositionHoursEnd)
                    ' The bound check covers the extra cell past ColHrsTotal after widening.
                    ' Columns that total zero stay blank.
                    If ColRowCtr <= ColHrsTotal.GetUpperBound(0) AndAlso ColHrsTotal(ColRowCtr) <> 0 Then
                        SetText(GrandTotalRowDetail.Cells(ColRowCtr).Body, FormatValue(ColHrsTotal(ColRowCtr), LookupString(17134)))
                    End If
                Next ColRowCtr
                If isPrintRates AndAlso isPrintHrsToDec Then
                    ' This overwrites cell ColPositionHoursEnd-1 with the Over99TotHours total.
                    ' For example, an end of 8 writes into cell 7.
                    SetText(GrandTotalRowDetail.Cells(ColPositionHoursEnd - 1).Body, ConcatTwo(StringResources2.StringTable.GetMessageText(32352), FormatValue(Over99TotHours, LookupString(17134))))
                End If
                ' The spacer row is added first so that it sits above the grand total.
                TSSectionDetail.Rows.Add(EmptyRowDetail)
                TSSectionDetail.Rows.Add(GrandTotalRowDetail)
            End If

            Return TSSectionDetail

        End Function

#End Region

    End Module
End Namespace
