Imports C1.Win.C1Report
Imports Renci.SshNet.Sftp
Imports Renci.SshNet
Imports Renci.SshNet.Common
Imports WelroDex.Cloud.Session
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0
Namespace WelroDex
Partial Public Class frmMultiSiteTimeSheets
    Inherits Form

    Public Sub LoadStaffList()
        cmbStaffList.SelectedIndex = -1
    End Sub

    Public Sub LoadStaffCombo(mstaff As clStaff, stfapi As ObsaTo.Core.StaffList)
        Dim dt As DataTable
        Dim row As DataRow

        mstaff = modAPIStaffv2_0.ConvertToclStaffForPrinting(stfapi)
        dt = CType(cmbStaffList.DataSource, DataTable)

        ' Reuses the bound table when there is one, so rows build up across calls; a new table is
        ' made only on first load.
        If dt Is Nothing Then
            dt = New DataTable
            dt.Columns.Add("Code")
            dt.Columns.Add("Name")
        End If

        For Each entry As clStaff.Entry In mstaff
            ' A row is added only when no existing row matches this code, so repeated loads keep
            ' one row per code.
            If dt.Select(Global.StringTable.StringTable.GetMessageText(495898) & entry.Code.Replace(Global.StringTable.StringTable.GetMessageText(32296), Global.StringTable.StringTable.GetMessageText(32344)) & Global.StringTable.StringTable.GetMessageText(32296)).Length = 0 Then
                row = dt.NewRow()
                row("Code") = entry.Code
                row("Name") = entry.FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)
                dt.Rows.Add(row)
            End If
        Next

        With cmbStaffList
            'set the datasource so "Name" appears in the view
            .DataSource = dt
            Try
                .DisplayMember = "Name"
                .ValueMember = "Code"
            Catch exx As Exception
            End Try
        End With
        ' Clears the selection, since binding a data source selects the first item.
        cmbStaffList.SelectedIndex = -1
    End Sub

    Public Sub getClockDatesRange()

    End Sub

    Public Function BuildKey(Sitename As String, Staffname As String, DateItem As Date) As String
        ' Joins site, staff and long-form date with " # ".
        Dim Key As String = Sitename + " # " + Staffname + " # " + Format(DateItem, "dddd, dd MMMM yyyy")

        Return Key

    End Function

    Public Sub GetTimeSheets(SiteCode As String, mstaff As clStaff, stfApi As ObsaTo.Core.StaffList, WhichGarviDex As clGarviDexSettings)
        Dim i As Integer
        Dim pStartDate As Date
        Dim pEndDate As Date
        Dim dates As List(Of String)
        Dim reportDates As List(Of String)
        Dim index As Integer
        Dim reportIdx As Integer
        Dim consultantcode As String
        Dim Timesheets As List(Of String)
        Dim Report_Startdate As Date
        Dim myTimesheet As clSubmitted
        Dim ts As ObsaTo.Core.Timesheet
        Dim siteName As String

        ' Format then CDate drops the time of day, so comparisons are on whole days.
        pStartDate = CDate(Format(dtpStartDate.Value, "dd MMMM yyyy"))
        dates = _comodMain.GetRosterFileDates(Nothing, pStartDate, False, False, True, True, CType(0, modSession.enumStatus), True, False, Nothing)
        pEndDate = CDate(Format(dtpEndDate.Value, "dd MMMM yyyy"))
        ' The extra day makes the whole end date fall inside the range.
        pEndDate = DateAdd(DateInterval.Day, 1, pEndDate)
        reportDates = New List(Of String)

        For index = 0 To dates.Count - 1
            ' Keeps roster dates from 14 days before start to 14 days after the extended end: with
            ' end on day 7, the upper bound is day 22.
            If System.DateTime.Compare(CDate(dates(index)), DateAdd(DateInterval.Day, -14, pStartDate)) >= 0 And System.DateTime.Compare(CDate(dates(index)), DateAdd(DateInterval.Day, 14, pEndDate)) <= 0 Then
                reportDates.Add(Format(CDate(dates(index)), Global.StringTable.StringTable.GetMessageText(12760)))
            End If
            reportDates.Sort()
        Next

        mstaff = modAPIStaffv2_0.ConvertToclStaffForPrinting(stfApi)
        Report_Startdate = Now
        siteName = Global.App.RosterHelpers.DefaultSiteName

        If Not _comodSerialise.ReadDepartments(Nothing, False, False, True) Then
            Exit Sub
        End If

        ' Resets the end date, dropping the extra day added above.
        pStartDate = CDate(Format(dtpStartDate.Value, "dd MMMM yyyy"))
        pEndDate = CDate(Format(dtpEndDate.Value, "dd MMMM yyyy"))
        Timesheets = New List(Of String)
        Timesheets.AddRange(_comodMain.GetTimesheetFileList(False))
        reportDates.Clear()

        For i = 0 To Timesheets.Count - 1
            ' Text before the first dot is read as a date; names that are not dates are skipped.
            consultantcode = Timesheets(i).Split("."c)(0)
            If IsDate(consultantcode) Then
                If System.DateTime.Compare(CDate(consultantcode), DateAdd(DateInterval.Day, -14, pStartDate)) >= 0 And System.DateTime.Compare(CDate(consultantcode), DateAdd(DateInterval.Day, 14, pEndDate)) <= 0 Then
                    reportDates.Add(consultantcode)
                End If
                reportDates.Sort()
            End If
        Next

        For reportIdx = 0 To reportDates.Count - 1
            Report_Startdate = CDate(reportDates(reportIdx))
            myTimesheet = New clSubmitted
            ts = Nothing
            _comodSerialise.StandAloneReadTimesheet(Nothing, modSession.Username, Report_Startdate, Nothing, ts, myTimesheet, False, False, True)
            myTimesheet = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(Report_Startdate, ts, False, Nothing)
            ' Everything is grouped under the signed-in account, whatever site code was passed in.
            SiteCode = modSession.Username

            If Not _submissionsByKey.Keys.Contains(SiteCode) Then
                _submissionsByKey.Add(SiteCode, New List(Of clSubmitted))
            End If
            _submissionsByKey(SiteCode).Add(myTimesheet)

            ' The site name is stored once per key; later timesheets keep the first one.
            If Not _settingsByKey.Keys.Contains(SiteCode) Then
                _settingsByKey.Add(SiteCode, siteName)
            End If
        Next

        ExecuteDeferredAction()
    End Sub

End Class
End Namespace
