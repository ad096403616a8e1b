' Turns a costing grid into print data with one section: a title, a heading row built from the
' captions of the visible columns, one detail row per visible grid row, then column styles chosen
' by column name and bold styling for group node rows. Only the grid's non-fixed rows and columns
' are read. The roster type, roster date, the fortnightly setting and the department filter list
' decide the title and several sizes.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class uctBudget
    Inherits System.Windows.Forms.UserControl

#Region "Print Costing"

    ''' <summary>
    ''' The caller gets back the filled clPrintData. Its single section holds one heading row, and
    ''' its detail rows appear in the same order as the visible grid rows.
    ''' </summary>
    Private Function CreatePrintData(ByVal grdCosting As C1FlexGrid) As clPrintData

        Dim oPrintData As New clPrintData
        Dim oSection As clPrintData.SectionDetail
        Dim sTitle As String
        Dim oHeaderRow As clPrintData.HeadingRowDetail
        Dim sHeading As String
        Dim oRowDetail As clPrintData.RowDetail

        ' The title starts empty, so the date-range title below is used only when the roster is
        ' not a template. A template title is made of localized text and the department filter.
        sTitle = ""
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.TEMPLATE Then
            sTitle = GetLocalizedText(521788) & App.RosterHelpers.DepartmentFilter
        End If

        If msDepartmentFilter.Count = 0 Then
            If sTitle = "" Then
                ' The end date is the roster date plus 6 days, or plus 13 for a fortnightly
                ' roster. A roster starting on the 1st therefore shows the 1st to the 7th, or the
                ' 1st to the 14th.
                sTitle = GetLocalizedText(521806) & Format(App.RosterHelpers.RosterDate, CStr(GetLocalizedText(218742))) & StringTable.StringTable.GetMessageText(63582) & Format(App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), CStr(GetLocalizedText(226154)))
            End If

            'Add the main heading
            oSection = oPrintData.Sections.Add(sTitle, If(_comodFiles.GarviDex.FortnightlyRoster, 10, 20), 20)
        Else
            sHeading = ""
            ' Joins every filtered department into one heading. The separator goes in only before
            ' the second and later names, so A, B and C give "A", separator, "B", separator, "C".
            ' The joined heading is placed directly in front of the title.
            Dim iCount As Integer = msDepartmentFilter.Count - 1
            For iRow As Integer = 0 To iCount
                If sHeading <> "" Then
                    sHeading = sHeading & GetLocalizedText(16830)
                End If
                sHeading = sHeading & msDepartmentFilter(iRow)
            Next iRow

            If sTitle = "" Then
                sTitle = GetLocalizedText(521806) & Format(App.RosterHelpers.RosterDate, CStr(GetLocalizedText(218742))) & StringTable.StringTable.GetMessageText(63582) & Format(App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), CStr(GetLocalizedText(226154)))
            End If

            'Add the main heading
            oSection = oPrintData.Sections.Add(sHeading & sTitle, If(_comodFiles.GarviDex.FortnightlyRoster, 10, 20), 20)
        End If

        'Add the column headings
        oHeaderRow = New clPrintData.HeadingRowDetail(40, modPrint.enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)
        ' Starting at Cols.Fixed skips the grid's fixed columns. Hidden columns get no heading
        ' cell.
        For iCol As Integer = grdCosting.Cols.Fixed To grdCosting.Cols.Count - 1
            If grdCosting.Cols(iCol).Visible Then
                ' In timesheet mode, a column whose caption matches the column just before it in
                ' the grid is added with True as the extra AddText argument.
                If Not IsRadioChecked(GetTimesheetRadio(Me)) Then
                    oHeaderRow.Cells.AddText(grdCosting.Cols(iCol).Caption)
                ElseIf iCol > 0 AndAlso iCol < grdCosting.Cols.Count Then
                    If grdCosting.Cols(iCol).Caption = grdCosting.Cols(iCol - 1).Caption Then
                        oHeaderRow.Cells.AddText(grdCosting.Cols(iCol).Caption, , , , True)
                    Else
                        oHeaderRow.Cells.AddText(grdCosting.Cols(iCol).Caption)
                    End If
                Else
                    oHeaderRow.Cells.AddText(grdCosting.Cols(iCol).Caption)
                End If
            End If
        Next iCol
        oSection.HeadingRows.Add(oHeaderRow)

        'Work out the detail rows
        For iRow As Integer = grdCosting.Rows.Fixed To grdCosting.Rows.Count - 1
            ' A RowDetail is created for each row, but only visible rows are added to the section.
            oRowDetail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
            If grdCosting.Rows(iRow).Visible Then
                For iCol As Integer = grdCosting.Cols.Fixed To grdCosting.Cols.Count - 1
                    If Not grdCosting.Cols(iCol).Visible Then Continue For
                    ' Null and DBNull cells print as empty text. Otherwise the first column-name
                    ' match picks the format: one localized pattern, the raw ToString, or the
                    ' general pattern.
                    If IsDBNull(grdCosting(iRow, iCol)) OrElse grdCosting(iRow, iCol) Is Nothing Then
                        oRowDetail.Cells.AddText("")
                    ElseIf grdCosting.Cols(iCol).Name.Contains(CStr(GetLocalizedText(573026))) Then
                        oRowDetail.Cells.AddText(Format(grdCosting(iRow, iCol), CStr(GetLocalizedText(17134))))
                    ElseIf grdCosting.Cols(iCol).Name.Contains(StringTable.StringTable.GetMessageText(29224)) OrElse grdCosting.Cols(iCol).Name.Contains(StringTable.StringTable.GetMessageText(319360)) Then
                        oRowDetail.Cells.AddText(grdCosting(iRow, iCol).ToString())
                    Else
                        oRowDetail.Cells.AddText(Format(grdCosting(iRow, iCol), CStr(GetLocalizedText(552036))))
                    End If
                Next iCol
                oSection.Rows.Add(oRowDetail)
            End If
        Next iRow

        'Style the columns
        For iCol As Integer = grdCosting.Cols.Fixed To grdCosting.Cols.Count - 1
            ' The column style is chosen by the first matching name test. Columns that match none
            ' of the tests and sit before index 2 keep their default style.
            If grdCosting.Cols(iCol).Name.Contains(CStr(GetLocalizedText(247056))) OrElse grdCosting.Cols(iCol).Name.Contains(CStr(GetLocalizedText(181262))) Then
                oSection.ApplyColumnStyle(iCol, modPrint.enumTextAlignment.MiddleRight, 10, FontStyle.Bold, clPrintData.enumBorders.LEFT)
            ElseIf grdCosting.Cols(iCol).Name.Contains(CStr(GetLocalizedText(29224))) Then
                oSection.ApplyColumnStyle(iCol, modPrint.enumTextAlignment.MiddleLeft, If(_comodFiles.GarviDex.FortnightlyRoster, 10, 14), FontStyle.Bold)
            ElseIf grdCosting.Cols(iCol).Name.Contains(StringTable.StringTable.GetMessageText(319360)) Then
                oSection.ApplyColumnStyle(iCol, modPrint.enumTextAlignment.MiddleLeft, If(_comodFiles.GarviDex.FortnightlyRoster, 10, 14), FontStyle.Regular)
            ElseIf iCol >= 2 Then
                oSection.ApplyColumnStyle(iCol, modPrint.enumTextAlignment.MiddleRight, If(_comodFiles.GarviDex.FortnightlyRoster, 10, 14), FontStyle.Regular, clPrintData.enumBorders.LEFT)
            End If
        Next iCol

        'Style the group rows
        Dim iPrintRow As Integer = 0
        For iRow As Integer = grdCosting.Rows.Fixed To grdCosting.Rows.Count - 1
            If Not grdCosting.Rows(iRow).Visible Then Continue For
            If grdCosting.Rows(iRow).IsNode Then
                ' Section rows start at zero and hold only visible rows, so the count of visible
                ' rows before this one gives its section row index.
                oSection.ApplyRowStyle(iPrintRow, modPrint.enumTextAlignment.MiddleRight, If(_comodFiles.GarviDex.FortnightlyRoster, 10, 14), FontStyle.Bold, clPrintData.enumBorders.LEFT)
            End If
            ' The counter counts every visible row, node or not, so it stays in step with the rows
            ' added to the section.
            iPrintRow += 1
        Next iRow

        ' The heading row, detail rows and styles have all been applied to the section by this
        ' point.
        Return oPrintData

    End Function

#End Region

End Class
End Namespace
