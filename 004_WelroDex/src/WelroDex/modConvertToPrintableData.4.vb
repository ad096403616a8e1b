' Builds one printable timesheet section: a heading row whose cells depend on settings and flags,
' one print row for each shown staff line, and an optional spacer-and-total footer. The heading,
' body and footer passes are gated by the same flags (payroll code or rate 2, minimum hours,
' AddTotalRow, ShowDollars), so that each row gets the same number of cells and the grid lines up
' when printed. Each print row comes from BuildTimesheetRow, which also receives the running,
' column and grand totals that the footer reads afterwards. UniqueStaff comes from the caller and
' is kept across calls, so the staff count reflects codes not already recorded there.
Namespace WelroDex
Partial Public Module modConvertToPrintableData

    ''' <summary>
    ''' Returns the section even when no staff rows qualify. UniqueStaff is passed ByRef and grows
    ''' here, so calling this for several sections with the same list counts a staff code only in
    ''' the first section that includes it. SupTim.Rows is sorted in place, so the caller sees the
    ''' new order afterwards.
    ''' </summary>
    Private Function BuildTimesheetSection(ByVal ParentForm As Form, ByVal PayGroup As clGroups.clPayGroup, ByVal SelectedStaff As clStaff, _
                                           ByVal PayEndDate As Date, ByVal SupTim As clSubmitted, ByVal SectionTitle As String, _
                                           ByVal PayGroupName As String, ByVal IncludeTotalsCol As Boolean, _
                                           ByVal ShowJobSummary As Boolean, ByVal GroupTotalsForAllRows As Boolean, ByVal SplitCode As String, _
                                           ByVal IncludeTotalsRow As Boolean, ByVal PrintRates As Boolean, ByVal AddExportPreTaxHoursTotal As Boolean, _
                                           ByVal AddExportPreTaxDollarsTotal As Boolean, ByVal AddTotalsByGroup As Boolean, ByVal AddTotalRow As Boolean, _
                                           ByVal ShowRate2 As Boolean, ByVal ShowRate3 As Boolean, ByRef UniqueStaff As List(Of String), _
                                           ByVal ShowMinimumHours As Boolean) As clPrintData.SectionDetail

        Dim SectionDetail As New clPrintData.SectionDetail(SectionTitle, 10, 28, 100, False)

        ' The heading cells are added in a fixed left-to-right order: optional code cell, two name
        ' cells, optional minimum-hours cells, then the total pair either before or after the data
        ' columns, then an optional dollars cell.
        Dim HeadingRow As New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        Dim StaffCount As Integer = 0

        ' The same condition adds a blank leading cell to the spacer and total rows, which keeps
        ' the footer aligned under this heading.
        If _comodFiles.GarviDex.PayrollCodeOnTSCSV OrElse ShowRate2 Then
            HeadingRow.Cells.AddText(CStr(LookupString(245602)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        'staff name headings in the order the timesheets are sorted
        _comodSerialise.ReadLocOpts(ParentForm, "", "")
        If _comodFiles.LocOpts.SortTimesheetsbyFirst Then
            HeadingRow.Cells.AddText(StringTable.StringTable.GetMessageText(245464), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            HeadingRow.Cells.AddText(CStr(LookupString(25432)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        Else
            HeadingRow.Cells.AddText(CStr(LookupString(25432)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            HeadingRow.Cells.AddText(CStr(LookupString(245464)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        ' Each of these two optional heading cells has a blank counterpart in both footer rows, so
        ' the three rows keep the same cell count.
        If ShowMinimumHours Then
            HeadingRow.Cells.AddText(CStr(LookupString(245782)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If
        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
            HeadingRow.Cells.AddText(CStr(LookupString(245804)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        Dim TotalHeading1 As String = StringTable.StringTable.GetMessageText(245614)
        Dim TotalHeading2 As String = StringTable.StringTable.GetMessageText(245642)
        Dim DollarsHeading As String = CStr(LookupString(245666))

        ' AddTotalRow only moves the total pair. It goes before the data columns when true and
        ' after them when false, and the footer uses the same rule.
        If AddTotalRow Then
            HeadingRow.Cells.AddText(TotalHeading1, enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            HeadingRow.Cells.AddText(TotalHeading2, enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        Dim GroupIdx As Integer = -1
        ' GroupIdx is -1 when the group name is not found. In that case every column heading shows
        ' its real name.
        GroupIdx = FindGroupIndex(PayGroup, PayGroupName)
        Dim ColEnd As Integer = ColumnCount(SupTim.Columns) - 1

        For Col As Integer = 0 To ColEnd
            ' A column shows its name or alias unless it is known to the pay group, the group was
            ' found, and that group does not use it. Only then is the placeholder text from the
            ' lookup shown instead.
            If FindColumnIndex(PayGroup, SupTim.Columns(Col).Name) = -1 OrElse GroupIdx = -1 OrElse _
               PayGroup.GroupUsesColumn(PayGroup.Groups(GroupIdx).Name, SupTim.Columns(Col).Name, False) Then
                HeadingRow.Cells.AddText(CStr(GetNameOrAlias(SupTim.Columns(Col))), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            Else
                HeadingRow.Cells.AddText(CStr(LookupString(245772)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            End If
        Next

        If Not AddTotalRow Then
            HeadingRow.Cells.AddText(TotalHeading1, enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            HeadingRow.Cells.AddText(TotalHeading2, enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        ' The heading and the footer both use this, so the footer gets a dollars cell only when the
        ' heading has one.
        Dim ShowDollars As Boolean = (_comodFiles.GlobalSettings.DollarsOnTSSummary AndAlso AddExportPreTaxHoursTotal) OrElse _
                                     (Not ShowJobSummary AndAlso IncludeTotalsRow AndAlso AddExportPreTaxHoursTotal)
        If ShowDollars Then
            HeadingRow.Cells.AddText(DollarsHeading, enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        SectionDetail.HeadingRows.Add(HeadingRow)

        Dim GrandDollars As Single = 0
        ' There is one float accumulator for each data column, indexed like SupTim.Columns and
        ' handed to BuildTimesheetRow. The footer prints a blank for any column whose total stays
        ' 0.
        Dim ColumnTotals As Single() = New Single(ColumnCount(SupTim.Columns) - 1) {}
        Dim GrandTotal1 As Single = 0
        Dim GrandTotal2 As Single = 0

        ' The rows are sorted before the IncludeTotalsCol check, so the caller's rows are
        ' reordered even when the section returns with headings only.
        If ShowRate3 Then
            SupTim.Rows.Sort(SelectedStaff, False, _comodFiles.LocOpts.SortTimesheetsbyFirst, False, True)
        Else
            SupTim.Rows.Sort(SelectedStaff, False, _comodFiles.LocOpts.SortTimesheetsbyFirst, False, False)
        End If

        ' Without IncludeTotalsCol the section has only its heading row: no staff rows and no
        ' footer.
        If Not IncludeTotalsCol Then Return SectionDetail

        Dim RunningTotal As Single = 0

        'loop through the rows, adding a print row for each staff line that is shown
        For Row As Integer = 0 To SupTim.Rows.Count - 1

            ' Rows whose staff code fails IsShownOnTimesheet are skipped before any split or
            ' department test.
            If IsShownOnTimesheet(SelectedStaff, SupTim.Rows(Row).StaffCode, AddExportPreTaxDollarsTotal) Then

                ' StaffIdx is -1 when the code is not in SelectedStaff. Both department tests
                ' below then leave the row allowed.
                Dim StaffIdx As Integer = SelectedStaff.IndexOf(SupTim.Rows(Row).StaffCode, True)

                'flag whether this row will be added to the report or not
                Dim AllowToAdd As Boolean = True

                'check for the split column
                If SupTim.Rows(Row).GetSplitColumnMinutes(SplitCode) = 0 Then
                    If Not SupTim.Rows(Row).HasAdjustments Then
                        AllowToAdd = False
                    ElseIf StaffIdx <> -1 AndAlso CompareStrings(SplitCode, "", False) <> 0 AndAlso Not IsInDepartment(SelectedStaff(StaffIdx).Code, SplitCode) Then
                        AllowToAdd = False
                    End If
                End If

                ' When departments print separately, the department test applies whatever the
                ' split minutes are. A staff member outside SplitCode's department is dropped even
                ' if they have minutes.
                If _comodFiles.GarviDex.ShowDepartmentsSeparatelyOnTimesheet AndAlso _comodFiles.GarviDex.Departments.Count > 0 Then
                    If StaffIdx <> -1 AndAlso CompareStrings(SplitCode, "", False) <> 0 AndAlso Not IsInDepartment(SelectedStaff(StaffIdx).Code, SplitCode) Then
                        AllowToAdd = False
                    End If
                End If

                If AllowToAdd Then
                    ' An empty PayGroupName accepts every staff line. Otherwise only staff whose
                    ' pay group name matches exactly are included.
                    If CompareStrings(PayGroupName, "", False) = 0 OrElse PayGroupName = GetPayGroupName(SelectedStaff, SupTim.Rows(Row).StaffCode) Then

                        Dim SelectedGroup As clGroups.clGroup = Nothing
                        Dim GroupIndex As Integer = PayGroup.IndexOfGroup(PayGroupName)
                        If GroupIndex <> -1 Then SelectedGroup = PayGroup.Groups(GroupIndex)

                        ' This is read before UniqueStaff is updated below. Only the first row for
                        ' a code, across this call and earlier ones sharing the list, is flagged
                        ' as new.
                        Dim IsNewStaff As Boolean = Not UniqueStaff.Contains(SupTim.Rows(Row).StaffCode)

                        SectionDetail.Rows.Add(BuildTimesheetRow(PayGroup, SelectedStaff, PayEndDate, SupTim, Row, RunningTotal, ShowJobSummary, SelectedGroup, _
                                                                 GroupTotalsForAllRows, SplitCode, IncludeTotalsRow, PrintRates, IsNewStaff, _
                                                                 AddExportPreTaxHoursTotal, AddTotalRow, ShowRate2, GrandDollars, ColumnTotals, _
                                                                 GrandTotal1, GrandTotal2, ShowMinimumHours))

                        'count each staff member once
                        If Not UniqueStaff.Contains(SupTim.Rows(Row).StaffCode) Then
                            UniqueStaff.Add(SupTim.Rows(Row).StaffCode)
                            StaffCount += 1
                        End If
                    End If
                End If
            End If

        Next

        ' Both footer rows are built whatever the totals are. They are added to the section only
        ' if the final test finds a nonzero total.
        Dim TotalRow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Bold)
        Dim SpacerRow As New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

        If _comodFiles.GarviDex.PayrollCodeOnTSCSV OrElse ShowRate2 Then
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            TotalRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        ' These two blanks sit under the name headings. In TotalRow the same two positions hold
        ' the staff count text and the lookup label.
        SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        If ShowMinimumHours Then
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If
        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        ' StaffCount is the number of staff newly added to UniqueStaff in this call, not the
        ' number of print rows.
        TotalRow.Cells.AddText(StringTable.StringTable.GetMessageText(245826) & CStr(IntToString(StaffCount)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        If ShowMinimumHours Then
            TotalRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If
        If _comodFiles.GlobalSettings.MinimumHoursOnTSSummary Then
            TotalRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If
        TotalRow.Cells.AddText(CStr(LookupString(226440)), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)

        ' The grand total pair mirrors where the heading put it. When both values are zero, blanks
        ' hold the positions.
        If AddTotalRow Then
            If GrandTotal1 <> 0 OrElse GrandTotal2 <> 0 Then
                TotalRow.Cells.AddText(Format(GrandTotal1, CStr(LookupString(17134))), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
                TotalRow.Cells.AddText(Format(GrandTotal2, CStr(LookupString(17134))), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            Else
                TotalRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
                TotalRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            End If
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        ' One cell per data column in each footer row, matching the heading loop. A zero column
        ' total prints as an empty cell.
        For ColIdx As Integer = 0 To SupTim.Columns.Count - 1
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            TotalRow.Cells.AddText(CStr(If(ColumnTotals(ColIdx) <> 0, FormatValue(ColumnTotals(ColIdx), LookupString(17134)), "")), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        Next

        ' This is the trailing position for the total pair, used when AddTotalRow put the heading
        ' pair after the data columns.
        If Not AddTotalRow Then
            If GrandTotal1 <> 0 OrElse GrandTotal2 <> 0 Then
                TotalRow.Cells.AddText(CStr(FormatValue(GrandTotal1, LookupString(17134))), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
                TotalRow.Cells.AddText(CStr(FormatValue(GrandTotal2, StringTable.StringTable.GetMessageText(17134))), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            Else
                TotalRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
                TotalRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            End If
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        End If

        ' The dollars cell is added only when the heading has one, so the footer never has an
        ' extra cell. A zero amount prints as blank.
        If ShowDollars Then
            SpacerRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            If GrandDollars <> 0 Then
                TotalRow.Cells.AddText(CStr(ConcatTwo(StringTable.StringTable.GetMessageText(32352), FormatValue(GrandDollars, LookupString(17134)))), enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            Else
                TotalRow.Cells.AddText("", enumTextAlignment.MiddleCentre, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
            End If
        End If

        'only add the totals if there is something to show
        If GrandTotal1 <> 0 OrElse GrandTotal2 <> 0 OrElse (ShowDollars AndAlso GrandDollars <> 0) Then
            SectionDetail.Rows.Add(SpacerRow)
            SectionDetail.Rows.Add(TotalRow)
        End If

        Return SectionDetail

    End Function

End Module
End Namespace
