' Turns a roster ListView, read as pairs of items, into print sections. Each section has a Day
' heading, one row per roster entry giving name, hours and pay, and a closing total row.
' BuildRosterPrintData decides whether to split by site. When sub-sites print separately and more
' than one site exists, each site with a separate payroll value gets its own filtered section;
' every other case goes through BuildSectionDetail, which covers the whole list. Both paths fill
' rows through AddRowCells, which adds into running hours and amount totals that the caller passes
' by reference and resets at the start of each section.
Imports WelroDex

Namespace RosterPrinting2
Partial Module RosterPrintHelper

    ''' <summary>
    ''' Returns the clPrintData it was given, creating one when it is Nothing; because printData is
    ''' ByRef, the caller's variable also receives the new object. Sections are appended after any
    ''' that already exist.
    ''' </summary>
    Private Function BuildRosterPrintData(ByRef printData As clPrintData, ByRef rosterList As ListView, startDate As DateTime, staff As clStaff, Optional title As String = "") As clPrintData

        Dim itemIndex As Integer
        Dim staffIndex As Integer

        Dim itemRow, totalRow As clPrintData.RowDetail
        Dim headingRow As clPrintData.HeadingRowDetail
        Dim section As clPrintData.SectionDetail

        If printData Is Nothing Then
            printData = New clPrintData()
        End If

        section = Nothing
        ' These rows are only placeholders; each branch below replaces them before anything is
        ' added to a section.
        headingRow = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        itemRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        totalRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        Dim totalHours As Single
        Dim totalAmount As Double

        If _comodFiles.GarviDex.PrintSubSitesSeperatelty Then
            If _comodFiles.GarviDex.Sites.Count > 1 Then
                For Each site As clGarviDexSettings.clSite In _comodFiles.GarviDex.Sites
                    If site.SeparatePayrollForMainSite <> "" Then
                        ' The heading is the title, the site name without a leading "*", then a
                        ' tab-separated week range. The end date is the start plus 13 days for a
                        ' fortnightly roster, otherwise 6, so a start of 1 Mar ends on 14 Mar or 7
                        ' Mar.
                        section = New clPrintData.SectionDetail(title & " - " & If(site.FullSiteName.StartsWith("*"), site.FullSiteName.Substring(1), site.FullSiteName) & "	Week	" & Format(startDate, clBrariVik2Calculations.cnFortnightSummaryDateFormat) & "	to	" & Format(startDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), "dd MMM yyyy"), 50, 28, 100, False)
                        ' Totals restart for each site so each section's total row covers only its
                        ' own rows.
                        totalHours = 0
                        totalAmount = 0
                        headingRow = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
                        headingRow.Cells.AddText("Day")
                        headingRow.Cells.AddText("")
                        headingRow.Cells.AddText("Total Hours")
                        section.HeadingRows.Add(headingRow)

                        ' Items come in pairs: item itemIndex-1 carries the name and staff code,
                        ' and item itemIndex carries the hours and amounts. With 8 items,
                        ' itemIndex runs 1, 3, 5, so the pairs (0,1), (2,3) and (4,5) are read and
                        ' the final pair (6,7) is not visited.
                        For itemIndex = 1 To rosterList.Items.Count - 3 Step 2
                            itemRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                            For staffIndex = 0 To staff.Count - 1
                                ' Staff are matched by display name. Exit For runs only once a
                                ' matching staff member belongs to this site, so a name match at
                                ' another site keeps the search going. An entry that matches no
                                ' staff member at this site gets no row.
                                If _comodMain.StaffName(staff, True, _comodFiles.LocOpts.ShowSurnameLast, staff(staffIndex).Code, False, False, "", False) = rosterList.Items(itemIndex - 1).Text Then
                                    If staff(staffIndex).Sites.Contains(site.SeparatePayrollForMainSite) Then
                                        AddRowCells(rosterList, itemIndex, itemRow, totalHours, totalAmount)
                                        ' A row whose cell at index 1 reads "ID" is dropped when
                                        ' its cell at index 2 is blank. AddRowCells has already
                                        ' added that row's hours and amount into the totals, so
                                        ' the total row still counts them.
                                        If itemRow.Cells(1).Body.Text = "ID" Then
                                            If itemRow.Cells(2).Body.Text <> "" Then
                                                section.Rows.Add(itemRow)
                                            End If
                                        Else
                                            section.Rows.Add(itemRow)
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next
                        Next

                        totalRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                        totalRow.Cells.AddText("Total")
                        totalRow.Cells.AddText(Format(totalHours, "0.00"))
                        totalRow.Cells.AddText("$" & Format(totalAmount, "0.00"))
                        section.Rows.Add(totalRow)
                        printData.Sections.Add(section)
                    Else
                        ' A site without a separate payroll value adds a full, unfiltered section,
                        ' once for each such site.
                        printData.Sections.Add(BuildSectionDetail(section, itemRow, staff, totalHours, totalAmount, headingRow, rosterList, totalRow, startDate, title))
                    End If
                Next
            Else
                printData.Sections.Add(BuildSectionDetail(section, itemRow, staff, totalHours, totalAmount, headingRow, rosterList, totalRow, startDate, title))
            End If
        Else
            printData.Sections.Add(BuildSectionDetail(section, itemRow, staff, totalHours, totalAmount, headingRow, rosterList, totalRow, startDate, title))
        End If

        Return printData
    End Function

    ''' <summary>
    ''' Every ByRef argument is overwritten, so the caller's variables end up holding this section's
    ''' last rows and its final totals.
    ''' </summary>
    Private Function BuildSectionDetail(ByRef section As clPrintData.SectionDetail, ByRef itemRow As clPrintData.RowDetail, staff As clStaff, ByRef totalHours As Single, ByRef totalAmount As Double, ByRef headingRow As clPrintData.HeadingRowDetail, rosterList As ListView, ByRef totalRow As clPrintData.RowDetail, startDate As DateTime, title As String) As clPrintData.SectionDetail

        Dim itemIndex As Integer

        section = New clPrintData.SectionDetail(title & "	Week	" & Format(startDate, clBrariVik2Calculations.cnFortnightSummaryDateFormat) & "	to	" & Format(startDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))), "dd MMM yyyy"), 50, 28, 100, False)
        totalHours = 0
        totalAmount = 0

        headingRow = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        headingRow.Cells.AddText("Day")
        headingRow.Cells.AddText("")
        headingRow.Cells.AddText("Total Hours")
        section.HeadingRows.Add(headingRow)

        ' Same pair walk as the per-site path, with no staff or site filter.
        For itemIndex = 1 To rosterList.Items.Count - 3 Step 2
            itemRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            AddRowCells(rosterList, itemIndex, itemRow, totalHours, totalAmount)
            If itemRow.Cells(1).Body.Text = "ID" Then
                If itemRow.Cells(2).Body.Text <> "" Then
                    section.Rows.Add(itemRow)
                End If
            Else
                section.Rows.Add(itemRow)
            End If
        Next

        totalRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        totalRow.Cells.AddText("Total")
        totalRow.Cells.AddText(Format(totalHours, "0.00"))
        totalRow.Cells.AddText("$" & Format(totalAmount, "0.00"))
        section.Rows.Add(totalRow)

        Return section
    End Function

    ''' <summary>
    ''' Appends three cells to row: name, hours text and amount. It then adds this entry's hours and
    ''' amount into the running totals.
    ''' </summary>
    Private Sub AddRowCells(rosterList As ListView, itemIndex As Integer, ByRef row As clPrintData.RowDetail, ByRef totalHours As Single, ByRef totalAmount As Double)

        Dim itemText, staffCode As String
        Dim staffIndex As Integer
        Dim hours, amount As Single

        itemText = rosterList.Items(itemIndex - 1).Text
        staffCode = CStr(rosterList.Items(itemIndex - 1).Tag)
        ' When the item's Tag code is found in ClonedStaff, the staff member's full name replaces
        ' the list text; on -1 the list text is kept.
        staffIndex = FindStaffIndex(ClonedStaff, staffCode, True)
        If staffIndex <> -1 Then
            itemText = ClonedStaff(staffIndex).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, Not _comodMain.UsingXero(False), True, False)
        End If
        row.Cells.AddText(itemText)

        row.Cells.AddText(rosterList.Items(itemIndex).SubItems(rosterList.Columns.Count - 1).Text)
        ' If the hours text does not parse, TryParse leaves hours at 0, while the cell still shows
        ' the raw text.
        Single.TryParse(rosterList.Items(itemIndex).SubItems(rosterList.Columns.Count - 1).Text, hours)
        totalHours = totalHours + hours

        amount = 0
        ' The amount comes from the Tag of sub-item 1, indexed at Columns.Count - 2; with 9
        ' columns that is index 7. It is read only when that Tag is set and the user may see
        ' financials, and is 0 otherwise.
        If rosterList.Items(itemIndex).SubItems(1).Tag IsNot Nothing Then
            If IsPermissionAllowed(_comodFiles.Access, enumUserPerm.SEE_FINANCIALS) Then
                amount += rosterList.Items(itemIndex).SubItems(1).Tag(rosterList.Columns.Count - 2)
            End If
        End If

        ' A zero amount prints as a blank cell rather than "$0.00".
        If amount <> 0 Then
            row.Cells.AddText("$" & Format(amount, "0.00"))
        Else
            row.Cells.AddText("")
        End If

        totalAmount = totalAmount + amount
    End Sub

End Module
End Namespace
