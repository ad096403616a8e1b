' Builds the sales-and-wages report data for a report form derived from frmRGBaseReport. GetData
' loads SportalTable and folds each source row's figure columns into a summary row in that same
' table, either one found by a row filter or a newly added one. It then derives a percentage from
' two of the summed columns and sets up the grid's totals, averages, grouping and private columns.
' SalesProfitWord supplies the suffix of the sales column name, so GetData and CreateWageTable
' agree on that column only by both calling it.
Namespace WelroDex
Partial Public Class frmRGSalesAndWages
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Returns the same SportalTable instance held in the field, after summary rows have been added
    ''' to it and one column possibly removed.
    ''' </summary>
    Public Overrides Function GetData() As DataTable
        Dim bGotUnpaid As Boolean
        Dim cols As List(Of String)
        Dim dtTemp As DataTable
        Dim nProgress As Integer
        Dim nTotalRows As Integer
        Dim oRow As Object
        Dim row As Object
        Dim sFilter As String
        Dim amount As Object
        Dim Dollar As Object
        Dim Value As Single
        Dim drTarget As DataRow
        Dim sCol As String
        Dim sColName As String
        Dim rows() As DataRow
        Dim clmHeads As clGRidActions.ClColumnProperties

        bGotUnpaid = False
        ' SportalTable is replaced on every call, and everything below reads and writes this
        ' field.
        SportalTable = GetDramerexData_V2()

        'some Cols to add together
        cols = (New String() {CStr(GetStringValue(580370)) & SalesProfitWord(), _
                              CStr(GetStringValue(580344)), _
                              CStr(GetStringValue(580724)), _
                              CStr(GetStringValue(580764)), _
                              Global.StringTable.StringTable.GetMessageText(580812), _
                              CStr(GetStringValue(580854)), _
                              CStr(GetStringValue(580386))}).ToList()

        ' The loops walk this copy while rows are added to SportalTable, because adding rows to a
        ' table while enumerating its own Rows throws an InvalidOperationException.
        dtTemp = SportalTable.Copy()

        ' DBNull is turned into an empty string in the copy only, and the scan stops at the first
        ' non-empty value. bGotUnpaid later decides whether that column is kept and grouped.
        For Each oRow In dtTemp.Rows
            If IsDBNull(oRow(GetStringValue(44968))) Then
                oRow(GetStringValue(44968)) = ""
            End If
            If oRow(GetStringValue(44968)) <> "" Then
                bGotUnpaid = True
                Exit For
            End If
        Next

        nProgress = 0
        nTotalRows = dtTemp.Rows.Count

        ' Each source row is added into one summary row, and progress is reported once per row.
        For Each row In dtTemp.Rows
            nProgress += 1
            ShowProgress(nProgress, nTotalRows, Global.StringTable.StringTable.GetMessageText(551822))

            sFilter = ""
            sFilter = Global.StringTable.StringTable.GetMessageText(580890)

            ' Daily and weekly filters format the row's date with a fixed format, while other
            ' modes concatenate the raw value into the filter.
            If RdDaily.Checked Or rdWeekly.Checked Then
                sFilter = sFilter & Global.StringTable.StringTable.GetMessageText(580972) & Format(CDate(row(GetStringValue(495742))), Global.StringTable.StringTable.GetMessageText(12760)) & CStr(GetStringValue(32296))
            Else
                sFilter &= GetStringValue(581006) + row(GetStringValue(495742)) + GetStringValue(32296)
            End If

            ' Select searches the live table, so a summary row added for an earlier source row is
            ' found and reused by later rows with the same key.
            rows = SportalTable.Select(sFilter)

            drTarget = Nothing
            ' A new row is zeroed in every summed column so the += below starts from 0 rather than
            ' DBNull.
            If rows.Length = 0 Then
                drTarget = SportalTable.NewRow()
                For Each sCol In cols
                    drTarget(sCol) = 0
                Next
            Else
                drTarget = rows(0)
            End If

            For Each sColName In cols
                ' DBNull in the source counts as 0. For example, a target of 100 plus a source of
                ' 50 gives 150.
                drTarget(sColName) += If(IsDBNull(row(sColName)), 0, row(sColName))
            Next

            amount = drTarget(CStr(GetStringValue(580370)) & SalesProfitWord())
            Dollar = drTarget(CStr(GetStringValue(580344)))

            Value = 0
            ' With amount 2000 and Dollar 300, Value is 300*100/2000 = 15. When amount is zero or
            ' negative, Value stays 0 and no division happens. Value then overwrites whatever was
            ' summed into column 580386, which is also in cols.
            If amount > 0 Then
                Value = CSng((Dollar * 100) / amount)
            End If

            drTarget(CStr(GetStringValue(43298))) = GetStringValue(509670)
            drTarget(CStr(GetStringValue(46654))) = GetStringValue(581040)
            drTarget(CStr(GetStringValue(44968))) = GetStringValue(509670)
            drTarget(CStr(GetStringValue(580386))) = Value
            ' The summary row's key column takes its value from a different column of the source
            ' row.
            drTarget(CStr(GetStringValue(495742))) = row(GetStringValue(581066))

            ' Only a newly created row is added here; a matched row has already been updated in
            ' place.
            If rows.Length = 0 Then
                SportalTable.Rows.Add(drTarget)
            End If
        Next

        ShowTotalsAtTop = True

        ' The column is removed only after the loop, because the loop writes to it on every
        ' summary row.
        If Not bGotUnpaid Then
            SportalTable.Columns.Remove(CStr(GetStringValue(44968)))
        End If

        ShrinkToFit = True
        ' Two columns repeat on overflow, plus one more when the bGotUnpaid column is kept.
        ColumnsToRepeatOnOverflow = 2 + If(bGotUnpaid, 1, 0)

        ' Existing grid column settings are cleared before the columns are added again below.
        ResetColumnsAction(GridActions)
        SetGroupsName(_ReportGroup, "")

        ' The first four figure columns are totalled in the grid, and the last three, including
        ' the derived percentage, are averaged instead.
        With GridActions.addColumn(CStr(GetStringValue(580370)) & SalesProfitWord(), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            .ColumnFormat = CStr(GetStringValue(552036))
        End With

        With GridActions.addColumn(CStr(GetStringValue(580344)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            .ColumnFormat = CStr(GetStringValue(552036))
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(580724), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            .ColumnFormat = Global.StringTable.StringTable.GetMessageText(496520)
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(580764), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Total
            .ColumnFormat = Global.StringTable.StringTable.GetMessageText(496520)
        End With

        With GridActions.addColumn(CStr(GetStringValue(580812)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Average
            .ColumnFormat = Global.StringTable.StringTable.GetMessageText(34454)
        End With

        With GridActions.addColumn(CStr(GetStringValue(580854)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Average
            .ColumnFormat = Global.StringTable.StringTable.GetMessageText(34454)
        End With

        With GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(580386), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            .NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Average
            .ColumnFormat = CStr(GetStringValue(34454))
        End With

        ' This column is the first grouping level, with a page break between groups.
        clmHeads = GridActions.addColumn(Global.StringTable.StringTable.GetMessageText(46654), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        clmHeads.PageBreak = True
        SetGroupBy(clmHeads, True)

        ' The second grouping level is added only when its column was kept in the table.
        If bGotUnpaid Then
            clmHeads = GridActions.addColumn(CStr(GetStringValue(44968)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            clmHeads.PageBreak = False
            SetGroupBy(clmHeads, True)
        End If

        SetIsPrivate(GridActions.addColumn(CStr(GetStringValue(43298)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing), True)

        GridActions.ShowGrandTotal = True

        SetShowGroups(GetReportGroup(Me), True)
        SetFilterRow(GetReportGroup(Me), True)

        ' Called with no sender or arguments so the report title reflects the newly loaded data.
        TitleValuesChanged(Nothing, Nothing)

        Return SportalTable
    End Function

    Public Sub RecalcWagePercentage()
    End Sub

    ''' <summary>
    ''' Picks one of two name suffixes according to SiteSettings.UseSales. Every place that builds
    ''' the sales column name appends this, so changing the setting renames the column everywhere.
    ''' </summary>
    Public Function SalesProfitWord() As String
        If _comodFiles.SiteSettings.UseSales Then
            Return CStr(GetStringValue(191182))
        End If
        Return CStr(GetStringValue(581082))
    End Function

    ''' <summary>
    ''' Builds an empty table with four untyped key columns followed by seven numeric figure
    ''' columns. It also stores the sales column name in SalesColumnName as a side effect.
    ''' </summary>
    Private Function CreateWageTable() As DataTable
        Dim dtReturn As New DataTable

        With dtReturn.Columns
            .Add(CStr(GetStringValue(43298)))
            .Add(Global.StringTable.StringTable.GetMessageText(46654))
            .Add(CStr(GetStringValue(44968)))
            .Add(Global.StringTable.StringTable.GetMessageText(495742))

            SalesColumnName = CStr(GetStringValue(580370)) & SalesProfitWord()

            ' Figure columns are Single with a default of 0, so a new row starts at 0 rather than
            ' DBNull.
            .Add(SalesColumnName, GetType(Single)).DefaultValue = 0
            .Add(CStr(GetStringValue(580344)), GetType(Single)).DefaultValue = 0
            .Add(Global.StringTable.StringTable.GetMessageText(580386), GetType(Single)).DefaultValue = 0
            .Add(CStr(GetStringValue(580724)), GetType(Single)).DefaultValue = 0
            .Add(Global.StringTable.StringTable.GetMessageText(580764), GetType(Single)).DefaultValue = 0
            .Add(CStr(GetStringValue(580812)), GetType(Single)).DefaultValue = 0
            .Add(CStr(GetStringValue(580854)), GetType(Single)).DefaultValue = 0
        End With

        Return dtReturn
    End Function

End Class
End Namespace
