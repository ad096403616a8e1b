' Adds two routines to a rostered-hours form: one builds the column layout of the hours table, and
' one formats, totals and flags the report grid. MakeDataTable fills HoursDataTable with columns
' for the date range chosen in SRPeriodSel. It interleaves an "R<n>." column after each group of
' days and records each group's dates in DataTableColumnHeadingsForSideTotals. DoTotals works on
' ReportGrid, looking up columns named by the same date format (message 1037056), so the grid must
' already carry those date columns when it runs.
Imports System.ServiceModel.OperationContractAttribute
Imports System.Web
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports WelroDex.ObsaTo
Imports C1.Win.C1FlexGrid
Imports System.Deployment.Application
Imports C1.Win.C1Schedule
Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Public Class clsFormWrappers


    Partial Public Class frmRGRosterHoursRENNEVEL
        Inherits frmRGRosteredHours

        ''' <summary>
        ''' Adds grid styles, rewrites the date headings, colours cells whose running hour totals
        ''' pass a limit, then writes a marker into row 1 under each date found in _dates.
        ''' </summary>
        Public Sub DoTotals()
            Dim dtPeriodCount As Int64
            Dim sFirstDate As String
            Dim iHeadingCol As Integer
            Dim iRow As Integer
            Dim fRunningTotal As Single
            Dim iCol As Integer
            Dim sColumnName As String
            Dim sColumnNumber As String
            Dim sRowHeading As String
            Dim oCellValue As Object
            Dim fLimit As Single
            Dim iDay As Int64
            Dim dteCurrentDate As Date
            Dim sCurrentDate As String
            Dim iDateCol As Integer

            ' Each style is created only if missing, so repeated calls reuse the existing styles;
            ' any exception here is ignored and totalling still runs.
            With ReportGrid
                Try
                    If .Rows.Count > 1 Then
                        .Rows.Fixed = 1
                    End If
                    .Rows.Fixed = 2
                    ' Style 32746 is reset first because the over-limit and orange styles below
                    ' are built on it.
                    .Styles(CStr(GetIndexedValue(32746))).BackColor = Color.White
                    .Styles(CStr(GetIndexedValue(32746))).ForeColor = Color.Black

                    If Not .Styles.Contains(CStr(GetIndexedValue(749874))) Then
                        Dim csFixedBold As CellStyle = .Styles.Add(StringTable.StringTable.GetMessageText(749874), .Styles.Fixed)
                        csFixedBold.Font = New Font(csFixedBold.Font, FontStyle.Bold)
                    End If

                    If Not .Styles.Contains(StringTable.StringTable.GetMessageText(1037016)) Then
                        Dim csAlternateBold As CellStyle = .Styles.Add(CStr(GetIndexedValue(1037016)), .Styles.Alternate)
                        csAlternateBold.Font = New Font(csAlternateBold.Font, FontStyle.Bold)
                    End If

                    If Not .Styles.Contains(CStr(GetIndexedValue(1037040))) Then
                        Dim csOverLimit As CellStyle = .Styles.Add(StringTable.StringTable.GetMessageText(1037040), StringTable.StringTable.GetMessageText(32746))
                        csOverLimit.BackColor = Color.Red
                        csOverLimit.ForeColor = Color.White
                    End If

                    If Not .Styles.Contains(CStr(GetIndexedValue(666260))) Then
                        .Styles.Add(CStr(GetIndexedValue(666260)), CStr(GetIndexedValue(32746))).BackColor = Color.Orange
                    End If

                    If Not .Styles.Contains(CStr(GetIndexedValue(1037048))) Then
                        .Styles.Add(StringTable.StringTable.GetMessageText(1037048), .Styles.Fixed).TextAlign = TextAlignEnum.CenterTop
                    End If

                    .Styles.Fixed.TextAlign = TextAlignEnum.CenterTop
                Catch ex As Exception
                End Try
            End With

            ' Adding one makes the day count inclusive, so a start and end on the same day give 1.
            dtPeriodCount = DateDiff(DateInterval.Day, SRPeriodSel.dtpStart.Value.Date, SRPeriodSel.dtpEnd.Value.Date) + 1

            ReportGrid.Rows(0).StyleNew.WordWrap = True

            sFirstDate = SRPeriodSel.dtpStart.Value.Date.ToString(StringTable.StringTable.GetMessageText(1037056))

            ' From the first date column to the last grid column, a method named by indexed value
            ' 25204 is called late-bound on each heading value with two arguments, and its result
            ' replaces the heading; AutoSizeRows then fits the wrapped headings.
            For iHeadingCol = ReportGrid.Cols(sFirstDate).Index To ReportGrid.Cols.Count - 1
                ReportGrid(0, iHeadingCol) = CallByName(ReportGrid(0, iHeadingCol), CStr(GetIndexedValue(25204)), CallType.Method, StringTable.StringTable.GetMessageText(4832), GetIndexedValue(12150))
            Next

            ReportGrid.AutoSizeRows()

            ' Rows start below the fixed rows, so heading rows are never totalled; only columns
            ' whose name starts with the prefix from value 247056 count, and the number after the
            ' first space decides grouping.
            For iRow = ReportGrid.Rows.Fixed To ReportGrid.Rows.Count - 1
                fRunningTotal = 0
                For iCol = 0 To ReportGrid.Cols.Count - 1
                    sColumnName = ReportGrid.Cols(iCol).Name
                    If sColumnName.StartsWith(CStr(GetIndexedValue(247056))) Then
                        sColumnNumber = sColumnName.Split(" "c)(1)
                        sRowHeading = CStr(ReportGrid(iRow, StringTable.StringTable.GetMessageText(441094)))
                        oCellValue = ReportGrid(iRow, sColumnName)
                        fLimit = 38
                        ' Header rows use a limit of 38 and reset every column, so each cell is
                        ' judged alone; other rows use 76 and reset only at odd column numbers,
                        ' pairing 1 with 2, 3 with 4, and so on.
                        If sRowHeading = _headerText Then
                            fRunningTotal = 0
                        Else
                            fLimit = 76
                            If CInt(sColumnNumber) Mod 2 <> 0 Then
                                fRunningTotal = 0
                            End If
                        End If

                        fRunningTotal = CSng(fRunningTotal + oCellValue)
                        ' Example for a non-header row: column 1 holds 40 and column 2 holds 40,
                        ' giving 40 and then 80; 80 > 76, so column 2 and the column named by
                        ' value 579404 in that row both get the over-limit style.
                        If fRunningTotal > fLimit Then
                            ReportGrid.SetCellStyle(iRow, iCol, StringTable.StringTable.GetMessageText(1037040))
                            ReportGrid.SetCellStyle(iRow, ReportGrid.Cols(CStr(GetIndexedValue(579404))).Index, CStr(GetIndexedValue(1037040)))
                        End If
                    End If
                Next
            Next

            ' The loop may reach dates past the last grid column; the Contains check skips any
            ' date with no matching column.
            For iDay = 0 To dtPeriodCount
                dteCurrentDate = SRPeriodSel.dtpStart.Value.Date.AddDays(iDay)
                sCurrentDate = dteCurrentDate.ToString(StringTable.StringTable.GetMessageText(1037056))
                If ReportGrid.Cols.Contains(sCurrentDate) Then
                    iDateCol = ReportGrid.Cols(sCurrentDate).Index
                    ' The column name is parsed back to a date so it can be compared with the
                    ' entries in _dates.
                    If _dates.Contains(CDate(sCurrentDate)) Then
                        ReportGrid(1, iDateCol) = GetIndexedValue(749874)
                    Else
                        ReportGrid(1, iDateCol) = ""
                    End If
                    ReportGrid.AutoSizeCol(iDateCol)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds HoursDataTable and the side-total map from scratch on each call, so earlier
        ''' columns and groups are discarded.
        ''' </summary>
        Public Overrides Sub MakeDataTable(Optional ByVal WeekEndson As String = "Sun")
            Dim dtReallyMakeTheDataTable As System.Data.DataTable
            Dim bPeriodClosed As Boolean

            Dim ColHeadsForThisDay As List(Of String)
            Dim dtPeriodCount As Int64
            Dim dtPeriods As Int64
            Dim dteCurrentDate As Date
            Dim sCurrentDate As String
            Dim rowspan As String
            Dim sLastRowspan As String

            Dim ColCounter As Integer

            Dim r3ColHeadsForThisDay As List(Of String)
            Dim dcTotal As System.Data.DataColumn

            HoursDataTable = New System.Data.DataTable()
            DataTableColumnHeadingsForSideTotals = New SortedList(Of String, List(Of String))

            dtReallyMakeTheDataTable = HoursDataTable

            dtReallyMakeTheDataTable.Columns.Add("Day Description")
            dtReallyMakeTheDataTable.Columns.Add(StringTable.StringTable.GetMessageText(26730))
            dtReallyMakeTheDataTable.Columns.Add(StringTable.StringTable.GetMessageText(272256))
            dtReallyMakeTheDataTable.Columns.Add(StringTable.StringTable.GetMessageText(44968))

            ColCounter = 1
            bPeriodClosed = False

            ColHeadsForThisDay = New List(Of String)()

            ' This is a plain difference, not a count; the loop below runs while dtPeriods <=
            ' dtPeriodCount, so the end date is still included.
            dtPeriodCount = DateDiff(DateInterval.Day, SRPeriodSel.dtpStart.Value.Date, SRPeriodSel.dtpEnd.Value.Date)
            dtPeriods = 0

            While dtPeriods <= dtPeriodCount
                bPeriodClosed = False

                dteCurrentDate = SRPeriodSel.dtpStart.Value.Date.AddDays(dtPeriods)
                sCurrentDate = dteCurrentDate.ToString(CStr(GetIndexedValue(1037056)))

                dtReallyMakeTheDataTable.Columns.Add(sCurrentDate, Type.GetType("System.String"))

                ' With rdTimes checked, each date gets a second column named from the date plus a
                ' message suffix.
                If Me.rdTimes.Checked Then
                    dtReallyMakeTheDataTable.Columns.Add(sCurrentDate & StringTable.StringTable.GetMessageText(578030))
                End If

                ColHeadsForThisDay.Add(sCurrentDate)

                ' A group closes on any date whose formatted text begins with WeekEndson. Example:
                ' seven days where the fifth formats as "Sun…" put "R1." after day five, mapped to
                ' those five dates; the last two days form the trailing group.
                If sCurrentDate.StartsWith(WeekEndson) Then
                    rowspan = "R" + ColCounter.ToString + "."
                    HoursDataTable.Columns.Add(rowspan, Type.GetType("System.String"))
                    ColCounter = ColCounter + 1
                    bPeriodClosed = True
                    '____________________________________________
                    r3ColHeadsForThisDay = New List(Of String)()
                    ' A copy is stored because ColHeadsForThisDay is cleared right after and
                    ' reused for the next group.
                    r3ColHeadsForThisDay.AddRange(ColHeadsForThisDay)
                    '____________________________________________
                    DataTableColumnHeadingsForSideTotals.Add(rowspan, r3ColHeadsForThisDay)
                    ColHeadsForThisDay.Clear()
                End If

                dtPeriods = dtPeriods + 1
            End While

            ' If the range did not end on a WeekEndson day, the leftover dates become the final
            ' "R<n>." group; a range ending exactly on that day adds no empty group.
            If Not bPeriodClosed Then
                sLastRowspan = "R" + ColCounter.ToString + "."
                HoursDataTable.Columns.Add(sLastRowspan, Type.GetType("System.String"))
                ColCounter = ColCounter + 1
                bPeriodClosed = True
                DataTableColumnHeadingsForSideTotals.Add(sLastRowspan, ColHeadsForThisDay)
            End If

            ' The total column gets a default of 0 before its type is set to string, so new rows
            ' start with a total.
            dcTotal = dtReallyMakeTheDataTable.Columns.Add(CStr(GetIndexedValue(579680)))
            dcTotal.DefaultValue = 0
            dcTotal.DataType = Type.GetType("System.String")

            dtReallyMakeTheDataTable.Columns.Add(StringTable.StringTable.GetMessageText(67442))
            dtReallyMakeTheDataTable.Columns.Add(CStr(GetIndexedValue(43298)))

            ' Only the local alias is cleared; HoursDataTable still holds the built table.
            dtReallyMakeTheDataTable = Nothing
        End Sub
    End Class


End Class
End Namespace
