' Builds a printable copy of the sales grid and opens it in a report form. ExtSend titles one
' print section from the site name and roster dates, copies the grid's column captions into a bold
' heading row, then copies each visible data row's cell text as a detail row. Column styles are
' applied only after all rows exist, and later style calls override earlier ones for the same
' column. When the budget wage total is positive, it goes into the page footer. Whether a capture
' is in progress decides which print form receives the data.
Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Exits without printing when no roster is loaded.
    ''' </summary>
    Sub ExtSend(ByVal frm As System.Windows.Forms.Form)
        If mRoster Is Nothing Then Exit Sub

        Dim fPrint As New clPrintData
        Dim oPrintData As New clPrintData
        Dim oSubmitted As New clSubmitted
        Dim sCol As clPrintData.SectionDetail
        Dim sHead As clPrintData.HeadingRowDetail
        Dim iCol As Integer
        Dim iTotalCols As Integer
        Dim iRow As Integer
        Dim oRow As clPrintData.RowDetail

        ' A fortnightly roster ends 13 days after RosterDate and a weekly one ends 6 days after,
        ' so both ranges include the start day. Template rosters get no date range at all.
        sCol = fPrint.Sections.Add(_comodFiles.GarviDex.Sites(0).FullSiteName & " Roster for " & IIf(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight", "") &
                                   If(App.RosterHelpers.RosterType = enumRosterType.TEMPLATE, "", " for week commencing " & Format(App.RosterHelpers.RosterDate, "dd-MMM-yyyy") _
                                                & " to " & If(_comodFiles.GarviDex.FortnightlyRoster, Format(App.RosterHelpers.RosterDate.AddDays(13), "dd-MMM-yyyy"), Format(App.RosterHelpers.RosterDate.AddDays(6), "dd-MMM-yyyy"))),
                              12, 30)

        'add row heading
        sHead = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold, False)

        ' This is the last column index, so the loop covers every column, fixed ones included.
        iTotalCols = grdSales.Cols.Count - 1

        For iCol = 0 To iTotalCols
            sHead.Cells.AddText(grdSales.Cols(iCol).Caption, enumTextAlignment.NotSet, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
        Next iCol

        sCol.HeadingRows.Add(sHead)

        Dim sStr As String

        ' Starts after the fixed header rows so the captions are not printed again as data.
        For iRow = grdSales.Rows.Fixed To grdSales.Rows.Count - 1
            'add rowdetail
            oRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)

            ' Hidden rows are left out entirely, so the print matches what the grid shows.
            If grdSales.Rows(iRow).Visible Then
                For iCol = 0 To grdSales.Cols.Count - 1
                    sStr = ""
                    ' Nothing and DBNull cells become empty text, so each row keeps the same cell
                    ' count as the heading.
                    If grdSales.Rows(iRow).Item(iCol) IsNot Nothing AndAlso Not IsDBNull(grdSales.Rows(iRow).Item(iCol)) Then
                        sStr = grdSales.Rows(iRow).Item(iCol).ToString.Replace(SPACER, "")
                    End If
                    oRow.Cells.AddText(sStr, enumTextAlignment.NotSet, clPrintData.enumBorders.All, clPrintData.enumBorders.All, False, Nothing)
                Next iCol

                sCol.Rows.Add(oRow)
            End If
        Next iRow

        'apply the column styles
        sCol.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 12, FontStyle.Bold, clPrintData.enumBorders.All)

        ' If Cols.Fixed is 0, this loop restyles column 0 and overrides the left-aligned bold
        ' style set just above.
        For iCol = grdSales.Cols.Fixed To grdSales.Cols.Count - 1
            sCol.ApplyColumnStyle(iCol, enumTextAlignment.MiddleRight, 10, FontStyle.Regular, clPrintData.enumBorders.All)
        Next iCol

        ' Runs after the loop, so the last column ends up bold rather than regular.
        sCol.ApplyColumnStyle(grdSales.Cols.Count - 1, enumTextAlignment.MiddleRight, 10, FontStyle.Bold, clPrintData.enumBorders.All)

        ' Rounds to two places, so 1234.567 prints as 1234.57. A zero or negative total leaves the
        ' footer unset.
        If Me.TotalBudgetWages > 0 Then
            fPrint.PageFooter = REPORT_TRADEMARK & CStr(Math.Round(Me.TotalBudgetWages, 2))
            fPrint.PageFooterFontSize = 20
        End If

        ' Both forms get the same arguments; only the form type changes.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            OpenReportNew(New PayrollPrinting.PrintOptionsForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, SALES_TXT & ".hrp", SALES_TXT,
                                          SALES_TXT & " for Week Beginning: " & Format(App.RosterHelpers.RosterDate, "dd-MMM-yyyy"),
                                           fPrint, _comodFiles.GarviDex.FortnightlyRoster, False, Nothing, Nothing, "", Nothing, False, False, "", False, False, False, False, Nothing, False, "", "", False, enumRosterType.NORMAL_ROSTER), Me)
        Else
            OpenReportNew(New RosterPrinting.RosterPrintForm(App.RosterHelpers.HeaderTitle, App.RosterHelpers.HeaderSubtitle, SALES_TXT & ".hrp", SALES_TXT,
                                              SALES_TXT & " for Week Beginning: " & Format(App.RosterHelpers.RosterDate, "dd-MMM-yyyy"),
                                              fPrint, _comodFiles.GarviDex.FortnightlyRoster, False, Nothing, Nothing, "", Nothing, False, False, "", False, False, False, False, Nothing, False, "", "", False, enumRosterType.NORMAL_ROSTER), Me)
        End If

    End Sub

End Class
End Namespace
