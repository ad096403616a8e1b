' Builds the sales and wages report: a grouped SQL query over timesheet data for the selected
' sites and date range is run, and a copy of the result is bound to a flex grid with a header row
' and a filter row. MakeHistoryTable calls MakeLists first, which resets the shared site key,
' series and site property lists from the current site selection, so the query's site filter
' matches the selection. ShowReport drives the sequence, disabling the form while it loads and
' re-enabling it afterwards, and it does nothing while the Loading flag is set.
Namespace WelroDex
Partial Public Class frmRGSalesAndWagesGraphs
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Maps each selected site key to a random value chosen in MakeLists; it is cleared and
    ''' refilled every time the query is built.
    ''' </summary>
    Dim SiteIDPropertyList As SortedList(Of String, String)

    Overrides Function ShowReport() As Boolean
        ShowReport = False

        'The loading flag stops the code hitting this twice 
        'The first time will be for the filter row and report type changes
        'The second (inevitable) time will actually show the report with the current options
        If Loading Then Exit Function

        ShowProgress(True)
        EnableMe(False)

        Cursor = Cursors.WaitCursor

        ' The grid is given a copy, kept separate from the _reportTable instance that
        ' MakeHistoryTable stores.
        Dim SalesAndWages As DataTable = MakeHistoryTable().Copy()
        SetDataTable()

        SelectionFilterChanged = False

        Try
            DirectCast(ReportGroupControl, FlexGroupControl).FilterRow = True

            'Ensure the styles are as we want
            With DirectCast(ReportGroupControl, FlexGroupControl).Grid
                ' Removing before adding means repeated ShowReport calls leave one handler
                ' attached instead of stacking duplicates.
                RemoveHandler .BeforeEdit, AddressOf HandleEdit
                AddHandler .BeforeEdit, AddressOf HandleEdit

                RemoveHandler .AfterResizeColumn, AddressOf ColResized
                AddHandler .AfterResizeColumn, AddressOf ColResized

                .DataSource = Nothing

                .VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue

                ' Because FilterRow was set True just above, this gives two fixed rows, the header
                ' plus the filter row.
                .Rows.Fixed = 1 + If(DirectCast(ReportGroupControl, FlexGroupControl).FilterRow, 1, 0)
                .Cols.Fixed = 1

                ' Cutting the counts back to the fixed rows and columns clears the previous report
                ' before the new data is bound.
                .Rows.Count = .Rows.Fixed
                .Cols.Count = .Cols.Fixed

                'Now load the data
                Try
                    ' A binding exception is swallowed, so the sizing, styling and customisation
                    ' steps still run.
                    .DataSource = SalesAndWages
                Catch ex As Exception
                End Try

                .AutoSizeCols()

                .Styles.Alternate.BackColor = clsSkin2.AdjustColor(Color.FromArgb(_comodFiles.Colours.Standard.AlternateRowBackColour), -0.05)

                ApplyReportGridActions()

                ' A pending custom report is applied once and its ID is cleared whether or not it
                ' succeeds, so the next call does not apply it again.
                If LoadCustomReportID <> "" Then
                    Try
                        cmbCustomReports.SelectedValue = LoadCustomReportID
                        ' Remove is enabled only when an entry past index 0 is selected.
                        btnRemoveCustom.Enabled = cmbCustomReports.SelectedIndex > 0
                        ApplyCustomisation(LoadCustomReportID)
                        LoadCustomReportID = ""
                    Catch ex As Exception
                        LoadCustomReportID = ""
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
                    End Try
                End If
            End With
        Catch ex As Exception
            ReportGrid.EndUpdate()
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

        ' These steps run after both success and error, so the cursor and form are always restored
        ' and the function still returns True.
        Cursor = Cursors.Default

        ShowProgress(False)
        DoPageBreakCheckBoxes()
        LoadContextMenu()
        EnableMe(True)

        ShowReport = True
    End Function

    Function SalesProfitWord() As String
        ' Picks one of two string table messages, depending on the site's UseSales setting.
        Return If(_comodFiles.SiteSettings.UseSales, CStr(StringTable.StringTable.GetMessageText(191182)), CStr(StringTable.StringTable.GetMessageText(581082)))
    End Function

    Function MakeHistoryTable() As DataTable

        Dim SQL As String

        Dim IDSelClause As String = ""

        Dim DateFrom As Date
        Dim DateToo As Date
        Dim DateFromText As String
        Dim DateTooText As String
        Dim Result As DataTable

        MakeLists()

        ' Relies on MakeLists having just refilled _selectedSiteKeys.
        IDSelClause = _imageUtils.MakeSel(_selectedSiteKeys)

        SQL = ""

        'We will group everything by the chosen period
        DateFrom = _dateRangeSelection.dtpStart.Value
        ' The time part is dropped, so the inclusive bounds on ReportDate cover whole days.
        DateFromText = Format(DateFrom.Date, "dd MMM yyyy")
        DateToo = _dateRangeSelection.dtpEnd.Value
        DateTooText = Format(DateToo.Date, "dd MMM yyyy")

        'This fetches a tally of all the timesheets with sales/ WT for the date / month.
        SQL = "with " & vbCrLf
        SQL += "Wages as " & vbCrLf

        ' The same period column must be used in the SELECT, the GROUP BY and the ORDER BY, so
        ' each of the three steps checks the same radio buttons.
        If RdDaily.Checked Then
            SQL += "(SELECT [ReportDate]," & vbCrLf
        ElseIf rdWeekly.Checked Then
            SQL += "(SELECT [WeekEnding]," & vbCrLf
        ElseIf rdMonthly.Checked Then
            SQL += "(SELECT [Month]," & vbCrLf
        End If

        SQL += "sum(tblTimeSheetHeader.Total) as Hours, " & vbCrLf
        ' Total per row is wages plus taxi plus expenses minus overnights; for example, 100 + 10 +
        ' 15 - 5 gives 120.
        SQL += "sum(tblTimeSheetHeader.Wages + tblTimeSheetHeader.Taxi - tblTimeSheetHeader.Overnights + tblTimeSheetHeader.Expenses) as Total , " & vbCrLf
        SQL += "tblTimeSheetHeader.SiteID, tblTimeSheetHeader.CostCentre" & vbCrLf
        SQL += "FROM         tblTimeSheetHeader   inner join tblTimeSheetDeptWages on " & vbCrLf
        SQL += "tblTimeSheetHeader.tblTimeSheetHeaderID = tblTimeSheetDeptWages.tblTimeSheetHeaderID" & vbCrLf
        SQL += "inner Join tblST_Employees on" & vbCrLf
        SQL += "tblTimeSheetHeader.STEmployeeID = tblST_Employees.STEmployeeID" & vbCrLf
        SQL += " WHERE 1 = 1" & vbCrLf

        SQL += " AND [ReportDate] >= " & _imageUtils.Squote(DateFromText)
        SQL += " AND [ReportDate] <= " & _imageUtils.Squote(DateTooText)
        ' The site list is placed inside the parentheses, which the next line closes.
        SQL += " AND tblTimeSheetHeader.SiteID in (" & IDSelClause

        SQL += ") " & vbCrLf & " GROUP BY " & vbCrLf

        'Now lets see the calculations now.
        If RdDaily.Checked Then
            SQL += "[ReportDate]"
        ElseIf rdWeekly.Checked Then
            SQL += "[WeekEnding]"
        ElseIf rdMonthly.Checked Then
            SQL += "[Month]"
        End If

        ' Closes the CTE; ordering by site, then cost centre, then period keeps each site's rows
        ' together and in time order.
        SQL += ", tblTimeSheetHeader.SiteID, tblTimeSheetHeader.CostCentre)" & vbCrLf & "select * from Wages order by SiteID, CostCentre, "

        If RdDaily.Checked Then
            SQL += "[ReportDate]"
        ElseIf rdWeekly.Checked Then
            SQL += "[WeekEnding]"
        ElseIf rdMonthly.Checked Then
            SQL += "[Month]"
        End If

        Result = modSportal.Get_SportalTable(SQL)
        _reportTable = Result
        Return _reportTable

    End Function

    Sub MakeLists()

        Dim Sitekey As String
        Dim R As Random
        Dim i As Integer
        Dim SiteCount As Integer

        _seriesValues.Clear()
        _selectedSiteKeys.Clear()
        SiteIDPropertyList.Clear()

        R = New Random()

        ' This is the last index, so the loop visits each selected site; an empty selection gives
        ' -1 and the loop is skipped.
        SiteCount = _siteSelection.SelectedSitesList.Count - 1

        For i = 0 To SiteCount
            Sitekey = ""
            ' R.Next(1 << 24) returns 0 to 16777215, and a new value is drawn while IsColorDark
            ' rejects it.
            Sitekey = String.Format("{0}", R.Next(1 << 24))
            Do While IsColorDark(Sitekey)
                Sitekey = String.Format("{0}", R.Next(1 << 24))
            Loop
            ' Keys and Values are read at the same index i, so each key stays paired with its site
            ' name.
            SiteIDPropertyList.Add(_siteSelection.SelectedSitesList.Keys.Item(i), Sitekey)
            _selectedSiteKeys.Add(_siteSelection.SelectedSitesList.Keys.Item(i))
            _seriesValues.Add(_siteSelection.SelectedSitesList.Keys.Item(i), _siteSelection.SelectedSitesList.Values.Item(i).FullSiteName)
        Next

    End Sub

End Class
End Namespace
