' Builds three chart reports for the HR statistics form, and each follows the same path. It first
' seeds a sorted dictionary with zero counts, either from the sites ticked in grdsites or from
' fixed age bands. It then tallies the rows returned by GetActiveStaff into that dictionary.
' Finally it hands the dictionary to a new frmgraph through DataList and adds that form as a tab
' in tcReports. When GetActiveStaff returns Nothing, each method exits before any chart is
' created, so no tab appears.
Imports System.Data.OleDb
Imports C1.Win.C1FlexGrid
Imports System.data.SqlClient
Imports C1.Win.C1Chart

Namespace WelroDex
Partial Public Class hrstatistics
    Inherits System.Windows.Forms.Form

#Region "Ethnic, Absences, Training, bonuses, callouts, 2ndinc, overhead, unemployment, costsummary, totalcosts, monthlystats, rosterhours"
    ''' <summary>
    ''' Produces one series, keyed by a resource label, whose entries are the ticked site names,
    ''' each with the number of active staff at that site.
    ''' </summary>
    Public Sub ShowLocationCounts()
        Dim datalist As SortedList(Of String, SortedList)
        Dim value As String
        Dim x1list As SortedList
        Dim frmgraph As frmgraph
        Dim row As Integer
        Dim rowCountLessOne As Integer
        Dim locationName As String
        Dim staffLocation As String
        Dim totalsdt As DataTable

        datalist = New SortedList(Of String, SortedList)
        value = StringResources2.StringTable.GetMessageText(518570)
        'Load all Location names into the DataList
        With grdsites
            x1list = New SortedList
            rowCountLessOne = .Rows.Count - 1
            For row = 1 To rowCountLessOne
                If CBool(.Item(row, 0)) Then
                    locationName = CStr(.Item(row, 1))
                    x1list.Add(locationName, 0)
                End If
            Next
        End With
        datalist.Add(value, x1list)

        totalsdt = GetActiveStaff()
        'If no data then return
        If totalsdt Is Nothing Then Exit Sub
        ' Staff whose location is not one of the ticked sites are dropped, so unticking a site
        ' removes those staff from the chart entirely.
        For Each staffRow As DataRow In totalsdt.Rows
            staffLocation = CStr(staffRow(StringResources2.StringTable.GetMessageText(46654)))
            If datalist(value).ContainsKey(staffLocation) Then
                datalist(value)(staffLocation) += 1
            End If
        Next

        'Create the graph data
        frmgraph = New frmgraph
        frmgraph.Name = StringResources2.StringTable.GetMessageText(518394)
        frmgraph.Footertext = "Ethnic Report of Employees Rostered between " & FromToDatesstr()
        frmgraph.Text = StringResources2.StringTable.GetMessageText(518592) & dtpEndDate.Value.ToString(StringResources2.StringTable.GetMessageText(67538))
        ' Location report showing number of employees in each location.
        frmgraph.WhichReport = frmgraph.eReportList.LocationReport
        frmgraph.DataList = datalist
        _utils.AddFormToTab(tcReports, frmgraph, True, False, StringResources2.StringTable.GetMessageText(518644))
    End Sub

    ''' <summary>
    ''' Produces a totals series plus one series per ticked site, each mapping every leave name to a
    ''' count of active staff, so every site and the totals share the same categories.
    ''' </summary>
    Public Sub ShowEmploymentBasis()
        Dim rrows As Integer
        Dim value As String
        Dim secondvalue As String
        Dim datalist As SortedList(Of String, SortedList)
        Dim row2data As SortedList
        Dim totalsList As SortedList
        Dim frmgraph As frmgraph
        Dim row As Integer
        Dim totalsdt As DataTable
        Dim rowCountLessOne As Integer
        Dim leavelist As List(Of String)
        Dim leaveIndex As Integer
        Dim columnIndex As Integer
        Dim staffLocation As String
        Dim leaveName As String

        datalist = New SortedList(Of String, SortedList)
        leavelist = New List(Of String)
        ' The categories come from _staffTable, not from the GetActiveStaff result. The Contains
        ' check keeps the names distinct, because SortedList.Add rejects a duplicate key.
        With _staffTable
            For Each leaveRow As Object In .Rows
                If Not leavelist.Contains(CStr(leaveRow("LeaveName"))) Then
                    leavelist.Add(CStr(leaveRow("LeaveName")))
                End If
            Next
        End With

        value = StringResources2.StringTable.GetMessageText(518570)
        totalsList = New SortedList
        rrows = leavelist.Count - 1
        For leaveIndex = 0 To rrows
            totalsList.Add(leavelist(leaveIndex), 0)
        Next
        datalist.Add(value, totalsList)

        ' A ticked site whose name equals the totals label would collide with the totals key and
        ' make Add throw.
        With grdsites
            rowCountLessOne = .Rows.Count - 1
            For row = 1 To rowCountLessOne
                If CBool(.Item(row, 0)) Then
                    secondvalue = CStr(.Item(row, 1))
                    row2data = New SortedList
                    For columnIndex = 0 To leavelist.Count - 1
                        row2data.Add(leavelist(columnIndex), 0)
                    Next
                    datalist.Add(secondvalue, row2data)
                End If
            Next
        End With

        totalsdt = GetActiveStaff()
        'If no data then return
        If totalsdt Is Nothing Then Exit Sub
        ' Each matched staff row increments both its site's series and the totals series, so the
        ' totals are the sum over the ticked sites only; staff at unticked sites are counted in
        ' neither.
        For Each staffRow As DataRow In totalsdt.Rows
            staffLocation = CStr(staffRow(StringResources2.StringTable.GetMessageText(46654)))
            leaveName = CStr(staffRow("LeaveName"))
            If datalist.ContainsKey(staffLocation) Then
                datalist(staffLocation)(leaveName) += 1
                datalist(value)(leaveName) += 1
            End If
        Next

        'Create the graph data
        frmgraph = New frmgraph
        frmgraph.Name = StringResources2.StringTable.GetMessageText(518394)
        frmgraph.Footertext = "Ethnic Report of Employees Rostered between " & FromToDatesstr()
        frmgraph.Text = StringResources2.StringTable.GetMessageText(518684) & dtpEndDate.Value.ToString(StringResources2.StringTable.GetMessageText(67538))
        frmgraph.WhichReport = frmgraph.eReportList.EmploymentBasisReport
        frmgraph.DataList = datalist
        _utils.AddFormToTab(tcReports, frmgraph, True, False, StringResources2.StringTable.GetMessageText(518748))
    End Sub

    ''' <summary>
    ''' Counts active staff by age band and gender, with age taken at the end date in dtpEndDate.
    ''' </summary>
    Public Sub ShowAges()
        Dim datalist As SortedList(Of String, hrModule.clGenderCount)
        Dim value As String
        Dim Year As String
        Dim bands As List(Of String)
        Dim birthdate As DateTime
        Dim toDate As Date
        Dim band As Integer
        Dim totalsdt As DataTable
        Dim row As Integer
        Dim bandString As String
        Dim startAge As Integer
        Dim gender As String
        Dim AgesChart As frmgraph

        datalist = New SortedList(Of String, hrModule.clGenderCount)
        value = ""
        bands = New List(Of String)
        Year = StringResources2.StringTable.GetMessageText(518798)
        ' Builds eight labelled bands: 15 to 19 through 45 to 49 in steps of five, then a last
        ' open band from 50 to 149, all formatted with the same resource format string. The bands
        ' list keeps this order so that a computed index maps to its label, while datalist is
        ' keyed by the labels.
        For startAge = 15 To 50 Step 5
            If startAge = 50 Then
                value = startAge.ToString(StringResources2.StringTable.GetMessageText(80660)) & StringResources2.StringTable.GetMessageText(25248) & (startAge + 99).ToString(StringResources2.StringTable.GetMessageText(80660))
            Else
                value = startAge.ToString(StringResources2.StringTable.GetMessageText(80660)) & StringResources2.StringTable.GetMessageText(25248) & (startAge + 4).ToString(StringResources2.StringTable.GetMessageText(80660))
            End If
            datalist.Add(value, New hrModule.clGenderCount)
            bands.Add(value)
        Next
        ' One more entry is appended after the age bands for staff with no birth date. It sits at
        ' index bands.Count - 1, which the clamping below never reaches.
        bands.Add(Year)
        datalist.Add(Year, New hrModule.clGenderCount)

        totalsdt = GetActiveStaff()
        'If no data then return
        If totalsdt Is Nothing Then Exit Sub
        toDate = dtpEndDate.Value
        With totalsdt
            For row = 0 To .Rows.Count - 1
                value = CStr(.Rows(row)(StringResources2.StringTable.GetMessageText(518814)))
                gender = CStr(.Rows(row)(StringResources2.StringTable.GetMessageText(320722)))
                ' A null birth date sends the row to the extra entry instead of to an age band.
                If IsDBNull(.Rows(row)(StringResources2.StringTable.GetMessageText(513696))) Then
                    band = bands.Count - 1
                Else
                    birthdate = CDate(.Rows(row)(StringResources2.StringTable.GetMessageText(513696)))
                    ' Age is the completed years up to the period's end date, floored to
                    ' a 5-year step and shifted so that index 0 is the band starting at 15. For
                    ' example, age 37 gives 7 - 3 = 4, which is the band starting at 35; age 12
                    ' gives -1.
                    Dim ageYears As Integer = CInt(DateDiff(DateInterval.Year, birthdate, toDate))
                    ' DateDiff counts calendar-year boundaries, so a year is taken off when the
                    ' birthday in the end year falls after the end date. For example, someone
                    ' whose thirtieth birthday is one day after the end date gets 30 from DateDiff
                    ' and 29 after this line.
                    If birthdate.AddYears(ageYears).Date > toDate.Date Then ageYears -= 1
                    band = CInt(Int(CInt(Int(ageYears / 5) * 5) / 5) - 3)
                    ' Anyone under 15 is counted in the 15 to 19 band, as is a birth date after
                    ' the end date. For example, an age of -3 gives Int(-0.6) = -1, then -1 - 3 =
                    ' -4, which is raised to 0.
                    If band < 0 Then
                        band = 0
                    End If
                    ' Capping at bands.Count - 2 puts everyone aged 50 or over into the 50 to 149
                    ' band; for example, age 62 gives 12 - 3 = 9, capped to 7. It also keeps
                    ' computed ages away from the no-birth-date entry.
                    If band > bands.Count - 2 Then
                        band = bands.Count - 2
                    End If
                End If
                bandString = bands(band)
                ' The row's gender value is used as the index into that band's clGenderCount, and
                ' the value there is increased by one.
                datalist(bandString)(gender) += 1
            Next
        End With

        'Create the graph data
        AgesChart = New frmgraph
        AgesChart.DataList = datalist
        AgesChart.Footertext = StringResources2.StringTable.GetMessageText(518834) & FromToDatesstr()
        AgesChart.Name = StringResources2.StringTable.GetMessageText(518902)
        AgesChart.Text = StringResources2.StringTable.GetMessageText(518930) & dtpEndDate.Value.ToString(StringResources2.StringTable.GetMessageText(67538))
        AgesChart.WhichReport = frmgraph.eReportList.AgeBands
        ' Only this report sets a chart style, asking frmgraph for bars; the other two reports
        ' leave ChartStyle unset.
        AgesChart.ChartStyle = Chart2DTypeEnum.Bar
        _utils.AddFormToTab(tcReports, AgesChart, True, False, StringResources2.StringTable.GetMessageText(519030))

    End Sub

#End Region
End Class
End Namespace
