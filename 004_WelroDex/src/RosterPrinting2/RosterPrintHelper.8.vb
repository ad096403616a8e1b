' Turns a roster into printable table data by building it in an off-screen DataGridView and then
' copying the visible grid into a clPrintData section. App.RosterHelpers.BuildRosterGrid fills the
' grid first. For fortnightly rosters, two weekly total columns are then added and summed, and
' WriteRatioCell and ShowRosterPeriod fill derived cells inside each 11-row group. A column-order
' list maps each printed position to a grid column, so each weekly total prints after its seven
' days. Headings, visible rows and column styles are then written into one section, and the
' finished print data is handed back through pObjPrintRoster.
Imports WelroDex
Imports WelroDex.Cloud.Session

Namespace RosterPrinting2
Partial Module RosterPrintHelper

   Public Function PrepareRosterPrintData(ByVal pObjMessageOwner As System.Windows.Forms.Form, _
                                          ByVal pObjStaff As WelroDex.clStaff, _
                                          ByVal pObjRoster As WelroDex.clRoster, _
                                          ByVal printDateAsName As Boolean, _
                                          ByVal printTimesheetAlso As Boolean, _
                                          ByRef pObjPrintRoster As WelroDex.clPrintData, _
                                          ByRef pObjPrintTimesheet As WelroDex.clPrintData, _
                                          ByVal pObjRosterSubmitted As WelroDex.clSubmitted, _
                                          ByVal selectedRosterType As WelroDex.modEnums.enumRosterType, _
                                          ByVal saveAndExit As Boolean, _
                                          ByVal printWidth As Single, _
                                          Optional ByVal pObjParent As System.Windows.Forms.Form = Nothing, _
                                          Optional ByVal startDateString As String = "", _
                                          Optional ByVal filename As String = "", _
                                          Optional ByRef GRErrStop As String = "", _
                                          Optional ByRef errMsg As String = "") _
                                          As Boolean

      Dim objPrintData As WelroDex.clPrintData
      Dim objRoster As WelroDex.clRoster
      Dim objApiRoster As SolriNia.Core.Roster
      Dim objTimesheetData As WelroDex.clPrintData
      Dim objSectionDetail As WelroDex.clPrintData.SectionDetail
      Dim objHeadingRow As WelroDex.clPrintData.HeadingRowDetail
      Dim objRowDetail As WelroDex.clPrintData.RowDetail

      Dim dtmStartDate As Date
      Dim dgvTemp As DataGridView
      Dim objWeek1Column As DataGridViewColumn
      Dim objWeek2Column As DataGridViewColumn
      Dim blnSplitSales As Boolean

      Dim intRow0 As Integer
      Dim intRow1 As Integer
      Dim intRow2 As Integer
      Dim intRow3 As Integer
      Dim intRow4 As Integer
      Dim intRow5 As Integer
      Dim intRow6 As Integer
      Dim intRow7 As Integer
      Dim intRow9 As Integer
      Dim intRow10 As Integer
      Dim intRowsPerGroup As Integer
      Dim intRowOffset As Integer

      Dim intWeek1TotalCol As Integer
      Dim intWeek2TotalCol As Integer
      Dim sglWeek1Hours As Single
      Dim sglWeek2Hours As Single

      Dim arrDepartments As List(Of String)
      Dim lstColumnOrder As List(Of Integer)

      Dim intRowCount As Integer
      Dim intRow As Integer
      Dim intDay As Integer
      Dim strValue As String
      Dim intLastCol As Integer
      Dim intCol As Integer
      Dim intLastDayCol As Integer
      Dim intColIndex As Integer
      Dim intHeadCol As Integer
      Dim intRowIndex As Integer
      Dim intCellIndex As Integer
      Dim strCellText As String
      Dim intStyleCol As Integer

      objPrintData = New WelroDex.clPrintData()
      ' startDateString must be a string CDate can parse, because this date is both the grid's
      ' anchor for BuildRosterGrid and the start of the range shown in the section title.
      dtmStartDate = CDate(startDateString)
      objRoster = New WelroDex.clRoster()
      objApiRoster = New SolriNia.Core.Roster()
      objTimesheetData = New WelroDex.clPrintData()

      dgvTemp = New DataGridView()
      ' The grid is never shown, so the handler is attached only so that FormattedValue, which the
      ' print loop reads later, reflects FormatBudgetCell. It is detached again before the grid is
      ' disposed.
      AddHandler dgvTemp.CellFormatting, AddressOf FormatBudgetCell

      ' Each block of the grid is 11 rows, and the same value is passed to BuildRosterGrid so both
      ' sides agree on group size. It is also used below to find the row offset of the group that
      ' follows the department groups.
      intRowsPerGroup = 11
      blnSplitSales = _comodFiles.SiteSettings.SiteLevelSalesByDepartment OrElse (_comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre)

      ' These are row positions inside one 11-row group. Ratio cells are written into rows 0 and 1
      ' from rows 6/9 and 7/10, and ShowRosterPeriod fills rows 2 and 3 from rows 0/4 and 1/5.
      intRow0 = 0
      intRow1 = 1
      intRow2 = 2
      intRow3 = 3
      intRow4 = 4
      intRow5 = 5
      intRow6 = 6
      intRow7 = 7
      intRow9 = 9
      intRow10 = 10

      ' ClonedStaff is module-level state, and BuildRosterGrid reads the staff from it.
      ClonedStaff = pObjStaff

      App.RosterHelpers.BuildRosterGrid(modSession.Username, pObjMessageOwner, dtmStartDate, dgvTemp, pObjRoster, blnSplitSales, ClonedStaff, pObjRosterSubmitted, intRowsPerGroup, selectedRosterType, saveAndExit)

      ' Fortnightly grids come back with columns 0 to 14, so the two added total columns land at
      ' indices 15 and 16. This is why intWeek1TotalCol and intWeek2TotalCol are hard-coded below.
      If _comodFiles.GarviDex.FortnightlyRoster Then

         objWeek1Column = New DataGridViewColumn()
         objWeek1Column.HeaderText = StringTable.GetMessageText(522296)
         objWeek1Column.ReadOnly = True
         ' DisplayIndex only affects on-screen order, so it has no effect on the printed order.
         ' The printed order is built separately in lstColumnOrder.
         objWeek1Column.DisplayIndex = 7
         objWeek1Column.Name = StringTable.GetMessageText(522324)
         With objWeek1Column
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Format = ""
            .CellTemplate = New DataGridViewTextBoxCell()
            .CellTemplate.Style.Format = ""
            .Width = 80
            .Tag = 15
         End With
         dgvTemp.Columns.Add(objWeek1Column)

         objWeek2Column = New DataGridViewColumn()
         objWeek2Column.HeaderText = StringTable.GetMessageText(522338)
         objWeek2Column.ReadOnly = True
         objWeek2Column.DisplayIndex = 15
         objWeek2Column.Name = StringTable.GetMessageText(522366)
         With objWeek2Column
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Format = ""
            .CellTemplate = New DataGridViewTextBoxCell()
            .CellTemplate.Style.Format = ""
            .Width = 80
            .Tag = 16
         End With
         dgvTemp.Columns.Add(objWeek2Column)

         intWeek1TotalCol = 15
         intWeek2TotalCol = 16

         intRowCount = dgvTemp.Rows.Count - 1

         For intRow = 0 To intRowCount

            sglWeek1Hours = 0
            sglWeek2Hours = 0

            ' Day columns 0 to 6 are week 1 and 7 to 13 are week 2. Blank cells are skipped, and
            ' text that CDbl cannot convert is silently left out of the sum. For example, week-1
            ' values "8", "", "7.5" give a total of 15.5.
            For intDay = 0 To 13

               strValue = CStr(dgvTemp.Rows(intRow).Cells(intDay).Value)

               If strValue <> "" Then
                  If intDay < 7 Then
                     Try
                        sglWeek1Hours += CDbl(strValue)
                     Catch ex As Exception
                     End Try
                  Else
                     Try
                        sglWeek2Hours += CDbl(strValue)
                     Catch ex As Exception
                     End Try
                  End If
               End If

            Next

            ' A zero total is shown as an empty cell rather than a formatted zero.
            dgvTemp.Rows(intRow).Cells(intWeek1TotalCol).Value = IIf(sglWeek1Hours = 0, "", Format(sglWeek1Hours, StringTable.GetMessageText(17134)))
            dgvTemp.Rows(intRow).Cells(intWeek2TotalCol).Value = IIf(sglWeek2Hours = 0, "", Format(sglWeek2Hours, StringTable.GetMessageText(17134)))

         Next

         ' The derived rows of the first group (offset 0) are filled for both new total columns.
         ' Ratios are written first so that ShowRosterPeriod sees rows 0 and 1 already populated.
         WriteRatioCell(pObjMessageOwner, 0, intRow0, intRow6, intRow9, intWeek1TotalCol, dgvTemp)
         WriteRatioCell(pObjMessageOwner, 0, intRow1, intRow7, intRow10, intWeek1TotalCol, dgvTemp)
         ShowRosterPeriod(pObjMessageOwner, 0, intRow2, intRow0, intRow4, intWeek1TotalCol, dgvTemp, blnSplitSales)
         ShowRosterPeriod(pObjMessageOwner, 0, intRow3, intRow1, intRow5, intWeek1TotalCol, dgvTemp, blnSplitSales)

         WriteRatioCell(pObjMessageOwner, 0, intRow0, intRow6, intRow9, intWeek2TotalCol, dgvTemp)
         WriteRatioCell(pObjMessageOwner, 0, intRow1, intRow7, intRow10, intWeek2TotalCol, dgvTemp)
         ShowRosterPeriod(pObjMessageOwner, 0, intRow2, intRow0, intRow4, intWeek2TotalCol, dgvTemp, blnSplitSales)
         ShowRosterPeriod(pObjMessageOwner, 0, intRow3, intRow1, intRow5, intWeek2TotalCol, dgvTemp, blnSplitSales)

      End If

      arrDepartments = New List(Of String)

      If _comodFiles.GarviDex.UseCostCentres AndAlso _comodFiles.GarviDex.ForceSalesByCostCentre Then
         arrDepartments = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.CostCentres)
      Else
         arrDepartments = _comodMain.Clone(Of List(Of String))(_comodFiles.GarviDex.GetAllDepartmentNames())
      End If

      intRowOffset = 0

      ' When sales are split by department at site level, the site-wide group sits after one
      ' 11-row group per department. For example, 3 departments give an offset of 33, so the ratio
      ' loop below targets rows 33/34.
      If _comodFiles.SiteSettings.SiteLevelSalesByDepartment Then
         intRowOffset = intRowsPerGroup * arrDepartments.Count
      End If

      ' The last column is 16 in fortnightly mode, which includes both total columns, or 7 in
      ' weekly mode.
      intLastCol = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 16, 7))

      For intCol = 0 To intLastCol
         WriteRatioCell(pObjMessageOwner, intRowOffset, intRow0, intRow6, intRow9, intCol, dgvTemp)
         WriteRatioCell(pObjMessageOwner, intRowOffset, intRow1, intRow7, intRow10, intCol, dgvTemp)
      Next

      lstColumnOrder = New List(Of Integer)

      ' Printed order, fortnightly: 0-6, week-1 total (15), 7-13, week-2 total (16), then 14,
      ' giving 17 entries for the 17 grid columns. In weekly mode it is simply 0-7, giving 8
      ' entries.
      intLastDayCol = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))

      For intColIndex = 0 To intLastDayCol

         If _comodFiles.GarviDex.FortnightlyRoster Then
            If intColIndex = 7 Then
               lstColumnOrder.Add(dgvTemp.Columns(StringTable.GetMessageText(522324)).Index)
               lstColumnOrder.Add(dgvTemp.Columns(intColIndex).Index)
            ElseIf intColIndex = 14 Then
               lstColumnOrder.Add(dgvTemp.Columns(StringTable.GetMessageText(522366)).Index)
               lstColumnOrder.Add(dgvTemp.Columns(intColIndex).Index)
            Else
               lstColumnOrder.Add(dgvTemp.Columns(intColIndex).Index)
            End If
         Else
            lstColumnOrder.Add(dgvTemp.Columns(intColIndex).Index)
         End If

      Next

      ' The title is the site name, a label, and a weekly or fortnightly caption. For non-template
      ' rosters a date range is added, from the start date to start+13 days (fortnightly) or
      ' start+6 days (weekly).
      objSectionDetail = objPrintData.Sections.Add(_comodFiles.GarviDex.Sites(0).FullSiteName & StringTable.GetMessageText(522380) & _
                                                   IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.GetMessageText(125882), StringTable.GetMessageText(125904)) & _
                                                   If(selectedRosterType = modEnums.enumRosterType.TEMPLATE, "", _
                                                      StringTable.GetMessageText(125916) & Format(dtmStartDate, StringTable.GetMessageText(226916)) & StringTable.GetMessageText(63582) & _
                                                      If(_comodFiles.GarviDex.FortnightlyRoster, _
                                                         Format(dtmStartDate.AddDays(13), StringTable.GetMessageText(226916)), _
                                                         Format(dtmStartDate.AddDays(6), StringTable.GetMessageText(226916)))), 12, 30)

      objHeadingRow = New WelroDex.clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

      ' This leading blank heading sits above the row-header column, so each printed row has one
      ' more cell than the grid has columns.
      objHeadingRow.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)

      For intHeadCol = 0 To dgvTemp.Columns.Count - 1
         ' lstColumnOrder must hold one entry per grid column, or this indexing runs past its end.
         objHeadingRow.Cells.AddText(dgvTemp.Columns(lstColumnOrder(intHeadCol)).HeaderText, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
      Next

      objSectionDetail.HeadingRows.Add(objHeadingRow)

      For intRowIndex = 0 To dgvTemp.Rows.Count - 1

         objRowDetail = New WelroDex.clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

         ' Hidden rows are left out of the section entirely, while every visible row prints all
         ' columns.
         If dgvTemp.Rows(intRowIndex).Visible Then

            objRowDetail.Cells.AddText(CStr(dgvTemp.Rows(intRowIndex).HeaderCell.Value), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)

            For intCellIndex = 0 To dgvTemp.Columns.Count - 1

               ' Cells whose formatted text equals message 5324, or is blank, print empty. Every
               ' other formatted value must parse as a Single, because it is re-formatted with the
               ' shared numeric format before printing.
               If dgvTemp.Rows(intRowIndex).Cells(lstColumnOrder(intCellIndex)).FormattedValue = StringTable.GetMessageText(5324) OrElse _
                  dgvTemp.Rows(intRowIndex).Cells(lstColumnOrder(intCellIndex)).FormattedValue = "" Then
                  objRowDetail.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
               Else
                  strCellText = CStr(dgvTemp.Rows(intRowIndex).Cells(lstColumnOrder(intCellIndex)).FormattedValue)
                  strCellText = Format(CSng(strCellText), StringTable.GetMessageText(17134))
                  objRowDetail.Cells.AddText(strCellText, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
               End If

            Next

            objSectionDetail.Rows.Add(objRowDetail)

         End If

      Next

      ' Printed column 0 is the row-header text, left-aligned and bold.
      objSectionDetail.ApplyColumnStyle(0, modPrint.enumTextAlignment.MiddleLeft, 12, FontStyle.Bold, clPrintData.enumBorders.NotSet)

      For intStyleCol = 1 To dgvTemp.Columns.Count - 1
         ' Printed columns 1 to Count-1 hold values, right-aligned in a regular 10-point font.
         objSectionDetail.ApplyColumnStyle(intStyleCol, modPrint.enumTextAlignment.MiddleRight, 10, FontStyle.Regular, clPrintData.enumBorders.NotSet)
      Next

      ' Printed column indices run to Columns.Count because of the extra header column, so this
      ' styles the last printed column in bold.
      objSectionDetail.ApplyColumnStyle(dgvTemp.Columns.Count, modPrint.enumTextAlignment.MiddleRight, 10, FontStyle.Bold, clPrintData.enumBorders.NotSet)

      If printWidth > 0 Then
         ' The width is appended rounded to two places, so 210.456 becomes 210.46. No footer is
         ' set when printWidth is zero or negative.
         objPrintData.PageFooter = StringTable.GetMessageText(522414) & Math.Round(printWidth, 2)
         objPrintData.PageFooterFontSize = 20
      End If

      pObjPrintRoster = objPrintData

      ' The handler is detached before Dispose so the module-level FormatBudgetCell no longer
      ' holds this grid's event.
      RemoveHandler dgvTemp.CellFormatting, AddressOf FormatBudgetCell
      dgvTemp.Dispose()

      ' The method returns True once it reaches the end; failures inside the conversions it calls
      ' are not turned into a False result.
      Return True

   End Function

End Module

End Namespace
