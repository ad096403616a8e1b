' Builds HR charts from the shared staff table for the period chosen in the start and end date
' pickers. ShowEntryExit counts entries and exits per month. ShowGenderCounts takes the rows
' returned by GetActiveStaff and counts them under the names ticked in grdsites. Each report hands
' its sorted counts to a new frmgraph, which is added as a tab in tcReports. Both reports read
' _staffTable and the pickers, so the table must be loaded and the dates set first; FromToDatesstr
' supplies the period text for the chart footers.
Namespace WelroDex
Partial Public Class hrstatistics
    Inherits Form

    Public Function FromToDatesstr() As String
        ' Puts each picker value, in short date format, inside single quotes and joins them with
        ' AND.
        Return "'" & dtpStartDate.Value.ToString("d") & "' AND '" & dtpEndDate.Value.ToString("d") & "'"
    End Function

    Sub ShowEntryExit()
        Dim rows As DataTable
        Dim dateRecorded, dateLeft As Date
        Dim gender, key As String
        Dim hasEntryRecord As Boolean
        Dim hasExitRecord As Boolean
        Dim reportDate As Date
        Dim employeeId As String
        Dim myF As frmgraph
        Dim myDataTable As DataTable
        Dim srow As Integer
        Dim lastRow As Integer

        Dim GenderList As SortedList(Of String, clGenderCount)

        GenderList = New SortedList(Of String, clGenderCount)

        reportDate = dtpEndDate.Value

        rows = _staffTable
        ' With no staff table loaded the method returns before any chart form is created.
        If rows Is Nothing Then Exit Sub

        gender = ""
        key = ""
        hasEntryRecord = False
        hasExitRecord = False

        myDataTable = rows
        lastRow = myDataTable.Rows.Count - 1

        ' start at row 1 because row 0 is future employee record.
        For srow = 1 To lastRow

            With myDataTable.Rows(srow)

                employeeId = CStr(.Item("employeeid"))
                gender = ""
                key = ""
                hasEntryRecord = False
                hasExitRecord = False

                ' check if the entry date is between start and end date.
                If IsDBNull(.Item("dateofentry")) Then
                    hasEntryRecord = False
                Else
                    dateRecorded = CDate(.Item("dateofentry"))
                    ' Full Date values are compared inclusively, so a row dated exactly on either
                    ' picker value counts, and any time part of the picker values takes part.
                    hasEntryRecord = DateTime.Compare(dateRecorded, dtpStartDate.Value) >= 0 And DateTime.Compare(dateRecorded, dtpEndDate.Value) <= 0
                End If

                ' check if the exit date is between start and end date.
                If IsDBNull(.Item("dateofexit")) Then
                    hasExitRecord = False
                Else
                    dateLeft = CDate(.Item("dateofexit"))
                    hasExitRecord = DateTime.Compare(dateLeft, dtpStartDate.Value) >= 0 And DateTime.Compare(dateLeft, dtpEndDate.Value) <= 0
                End If

                If hasEntryRecord Then

                    ' The yyyy-MM key makes the SortedList order months chronologically as plain
                    ' strings. A row whose entry and exit fall in the same month adds one to both
                    ' Entrys and Exits under one key.
                    key = Format(dateRecorded, "yyyy-MM")
                    gender = "Entrys"

                    ' A month's counter is created the first time any entry or exit lands in it,
                    ' so months with no activity never appear in the chart.
                    If Not GenderList.Keys.Contains(key) Then
                        GenderList.Add(key, New clGenderCount)
                    End If

                    GenderList(key)(gender) += 1

                End If

                If hasExitRecord Then

                    key = Format(dateLeft, "yyyy-MM")
                    gender = "Exits"

                    If Not GenderList.Keys.Contains(key) Then
                        GenderList.Add(key, New clGenderCount)
                    End If

                    GenderList(key)(gender) += 1

                End If

            End With
        Next

        myDataTable = Nothing

AddForm: myF = New frmgraph

        myF.DataList = GenderList
        myF.Name = "frmEntryExit"

        ' The footer reuses the quoted range from FromToDatesstr.
        myF.Footertext = "Statistics For Period " & FromToDatesstr()
        myF.Text = "Gender Relationship To Entrys & Exits reported " & dtpEndDate.Value.ToString("d")
        myF.WhichReport = frmgraph.eReportList.EntryAndExit

        ' The bar style is set only for this report; ShowGenderCounts leaves the chart style as
        ' frmgraph sets it.
        myF.ChartStyle = C1.Win.C1Chart.Chart2DTypeEnum.Bar
        _utils.AddFormToTab(tcReports, myF, True, False, "Entrys & Exits")

    End Sub


    Function GetFilteredEntryExit() As DataTable
        Dim sStartdate, sendDate As String
        Dim Selsql As String
        Dim dr() As DataRow

        ' get table back from query

        GetFilteredEntryExit = Nothing

ResetSQLString:
        sStartdate = Format(dtpStartDate.Value, "d")
        sendDate = Format(dtpEndDate.Value, "d")

        Selsql = ""
        Selsql &= " ("
        ' Strict comparisons leave out rows dated exactly on either picker day. The two groups are
        ' joined by OR, so a row matches on either an in-range entry or an in-range exit.
        Selsql = Selsql & "dateofentry > " & _utils.Squote(sStartdate)
        Selsql = Selsql & " AND dateofentry < " & _utils.Squote(sendDate)
        Selsql &= ")"
        Selsql = Selsql & " OR (dateofexit > " & _utils.Squote(sStartdate)
        Selsql = Selsql & " AND dateofexit < " & _utils.Squote(sendDate)
        Selsql = Selsql & ") "

        Selsql = If(Selsql, "")

CreateTable:
        dr = _staffTable.Select(Selsql)

        ' CopyToDataTable throws on an empty set of rows, so the function returns Nothing when the
        ' filter matches nothing.
        If dr.Length > 0 Then

            GetFilteredEntryExit = dr.CopyToDataTable()

        End If

    End Function
    Function GetActiveStaff() As DataTable
        Dim Selsql As String
        Dim firstDate As String
        Dim lastExitDate As String
        Dim dr() As DataRow


        ' create sql to get all necessary entrys.
        GetActiveStaff = Nothing


        ' need to know if person is a managed employee
ResetSQLString:
        firstDate = Format(dtpStartDate.Value, "d")
        lastExitDate = Format(dtpEndDate.Value, "d")

        Selsql = ""
        Selsql = Selsql & " ("
        ' A row counts as active when it is managed, entered before the end date, and either left
        ' after the start date or has no exit date.
        Selsql = Selsql & "managed = true AND dateofentry < " & _utils.Squote(lastExitDate)
        Selsql &= ") "
        Selsql = Selsql & " AND ("
        Selsql = Selsql & "dateofexit > " & _utils.Squote(firstDate)
        Selsql = Selsql & " OR dateofexit IS NULL"
        Selsql &= ")"

CreateTable:
        dr = _staffTable.Select(Selsql)
        ' As in GetFilteredEntryExit, no match gives Nothing rather than an empty table.
        If dr.Length > 0 Then
            GetActiveStaff = dr.CopyToDataTable()
        End If

    End Function

    Sub ShowGenderCounts()
        ' populate list with counts as youll need to split number into male and female

        Dim statDataList As SortedList(Of String, clGenderCount)

        Dim myF As frmgraph
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim x As Integer
        Dim Mygender As String
        Dim curgr As clGenderCount
        Dim r As DataRow
        Dim sex, id As String
        Dim rowmax As Integer
        Dim ActiveStaff As DataTable
        Dim unknownKey As String
        Dim currentCount As Integer

        statDataList = New SortedList(Of String, clGenderCount)

        ' The Unknown bucket is added first. SortedList.Add throws on a duplicate key, so a ticked
        ' grid name equal to Unknown, or ticked twice, stops the report.
        unknownKey = "Unknown"
        statDataList.Add(unknownKey, New clGenderCount)

        grid = grdsites
        rowmax = grid.Rows.Count - 1

        ' go through each selected site and add a counter for it
        For x = 1 To rowmax

            ' Grid rows from 1 are read. Only rows whose column 0 converts to True add a zeroed
            ' counter, keyed by the text in column 1.
            If CBool(grid(x, 0)) Then

                Mygender = CStr(grid(x, 1))

                curgr = New clGenderCount
                curgr.Males = 0
                curgr.Females = 0
                curgr.Unknown = 0
                statDataList.Add(Mygender, curgr)
            End If
        Next

        grid = Nothing

        ' Report all employees on the staff
        ActiveStaff = GetActiveStaff()

FindActiveOnly:
        ' When GetActiveStaff finds no rows, no chart is shown.
        If ActiveStaff Is Nothing Then Exit Sub

        For Each r In ActiveStaff.Rows

            sex = CStr(r.Item("sexID"))
            id = CStr(r.Item("uposition"))

            ' Rows whose sexID is not one of the ticked keys are skipped. A matching row adds one
            ' under its uposition in its own bucket and also in the Unknown bucket, so Unknown
            ' holds the per-position total of all matched rows.
            If statDataList.ContainsKey(sex) Then
                currentCount = statDataList(sex)(id)
                statDataList(sex)(id) += 1
                statDataList(unknownKey)(id) += 1
            End If
        Next


        ' now show chart.
        myF = New frmgraph
        myF.Name = "frmGenderGraph"

        myF.Footertext = "Statistics For Period " & FromToDatesstr()
        myF.Text = "Gender and Employment Position Relationship " & dtpEndDate.Value.ToString("d")
        myF.WhichReport = frmgraph.eReportList.GenderReport
        myF.DataList = statDataList

        _utils.AddFormToTab(tcReports, myF, True, False, "Graph By Gender")

    End Sub

    Private Sub OnChartPaint(ByVal sender As Object, ByVal e As PaintEventArgs)

    End Sub
    Private Sub OnLoadEnableChartPaint(ByVal sender As Object, ByVal e As EventArgs)
        EnableChartPaint(True)
    End Sub
    ''' <summary>
    ''' The second call runs last, so EnableChartPaint ends with False.
    ''' </summary>
    Private Sub OnPaintToggleChart(ByVal sender As Object, ByVal e As EventArgs)
        EnableChartPaint(True)
        EnableChartPaint(False)
    End Sub

End Class
End Namespace
