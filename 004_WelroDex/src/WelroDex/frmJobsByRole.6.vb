' Fills the staff picker and gathers submitted timesheets for the chosen date range into shared
' collections. LoadStaffCombo adds one row per distinct staff code to the combo's data table and
' then clears the selection. GetTimeSheets reads departments first. It then keeps timesheet files
' dated within fourteen days either side of the picker range, loads and converts each one, and
' appends it to SubmittedBySite, recording SiteNames and every distinct column name. A helper
' decides whether a staff entry is hidden from non-admin users.
Imports ObsaTo
Imports ObsaTo.Core
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.Win.C1SuperTooltip
Imports C1.C1Zip
Imports C1.Win.C1Chart
Imports System.Web.Script.Serialization
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI.WebControls

Namespace WelroDex
Partial Public Class frmJobsByRole
    Inherits Form

    '==SUBMITTED
    '==SUBMITTED

    Public Sub LoadStaffList()
        cmbStaffList.SelectedIndex = -1
    End Sub

    Public Sub LoadStaffCombo(mstaff As clStaff, stfapi As Core.StaffList)

        ' When only the API list is supplied it is converted, so both kinds of input go through
        ' one loop.
        If mstaff Is Nothing Then
            mstaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(stfapi)
        End If

        Dim cbo As ComboBox = Nothing
        Dim dt As DataTable
        Dim str As clStaff.Entry
        Dim dr As DataRow

        cbo = cmbStaffList
        ' Reusing the table already bound means repeated calls add to the existing rows rather
        ' than replacing them.
        dt = cbo.DataSource
        If dt Is Nothing Then
            dt = New DataTable
            dt.Columns.Add(gblCodeLine)
            dt.Columns.Add(gblUsernameLine)
        End If

        For Each str In mstaff
            ' A code already in the table is skipped, so calling again with overlapping staff adds
            ' no duplicate rows.
            If dt.Select(gblCodeLine & "='" & str.Code & "'").Length = 0 Then
                dr = dt.NewRow
                dr(gblCodeLine) = str.Code
                ' The first FullName argument is the inverse of the local ShowSurnameLast option.
                dr(gblUsernameLine) = str.FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)
                dt.Rows.Add(dr)
            End If
        Next

        cbo.DataSource = dt
        ' Any exception from setting DisplayMember or ValueMember is swallowed, leaving the table
        ' bound.
        Try
            cbo.DisplayMember = gblUsernameLine
            cbo.ValueMember = gblCodeLine
        Catch ex As System.Exception
        End Try

        cbo = Nothing
        ' Reset after binding, since assigning a data source can select the first row.
        cmbStaffList.SelectedIndex = -1

    End Sub

    Public Sub getClockDatesRange()



    End Sub

    Public Function BuildKey(ByVal Sitename As String, ByVal Staffname As String, ByVal DateItem As Date) As String

        ' The date is written as eight digits, year then month then day, so keys for one site and
        ' staff sort by date.
        Return Sitename & "_" & Staffname & "_" & Format(DateItem, "yyyyMMdd")

    End Function

    Public Sub GetTimeSheets(ByVal SiteCode As String, ByVal mstaff As clStaff, ByVal stfApi As Core.StaffList, ByVal WhichGarviDex As clGarviDexSettings)

        Dim mStShts As List(Of String)
        Dim dtPeriodEnd As Date
        Dim dtPeriodStart As Date
        Dim mclSubmitted As clSubmitted
        Dim mTimesheet As Core.Timesheet
        Dim mDate As Date
        Dim sSiteName As String
        Dim sFileDate As String
        Dim iCounter As Integer
        Dim iCount As Integer
        Dim iCounter2 As Integer
        Dim iCnt As Integer

        dtPeriodStart = dtpStartDate.Value.Date
        Dim dtPeriodStarts As List(Of String) = _comodMain.GetRosterFileDates(Nothing, dtPeriodStart, False, False, True, True, Nothing, True, False, Nothing)
        dtPeriodEnd = dtpEndDate.Value.Date
        ' Moving the end a day forward lets the whole last selected day fall inside the range.
        dtPeriodEnd = DateAdd(DateInterval.Day, 1, dtPeriodEnd)
        Dim shts As New List(Of String)

        For iCounter = 0 To dtPeriodStarts.Count - 1
            If CDate(dtPeriodStarts(iCounter)) >= DateAdd(DateInterval.Day, -14, dtPeriodStart) And CDate(dtPeriodStarts(iCounter)) <= DateAdd(DateInterval.Day, 14, dtPeriodEnd) Then
                shts.Add(Format(CDate(dtPeriodStarts(iCounter)), ""))
            End If
            shts.Sort()
        Next

        mstaff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(stfApi)
        mDate = Now
        sSiteName = App.RosterHelpers.DefaultSiteName

        If shts.Count = 0 Then
            mDate = mDate
        End If

        ' If departments cannot be read, the method stops before any shared collection is touched.
        If Not _comodSerialise.ReadDepartments(Nothing, False, False, True) Then Exit Sub

        dtPeriodStart = dtpStartDate.Value.Date
        dtPeriodEnd = dtpEndDate.Value.Date
        mStShts = New List(Of String)
        mStShts.AddRange(_comodMain.GetTimesheetFileList(True))
        shts.Clear()

        For iCount = 0 To mStShts.Count - 1
            ' The text before the first full stop of each file name is taken as its date, and
            ' names that do not parse as a date are ignored.
            sFileDate = mStShts(iCount).Split("."c)(0)
            If IsDate(sFileDate) Then
                ' For a range from the 15th to the 20th of a 30-day month, files dated from the
                ' 1st of that month to the 4th of the next are kept.
                If CDate(sFileDate) >= DateAdd(DateInterval.Day, -14, dtPeriodStart) And CDate(sFileDate) <= DateAdd(DateInterval.Day, 14, dtPeriodEnd) Then
                    shts.Add(sFileDate)
                End If
                shts.Sort()
            End If
        Next

        For iCounter2 = 0 To shts.Count - 1
            mDate = CDate(shts(iCounter2))
            mclSubmitted = New clSubmitted
            mTimesheet = Nothing
            ' mTimesheet is filled by reference, and the clSubmitted passed alongside is then
            ' replaced by the converted result.
            _comodSerialise.StandAloneReadTimesheet(Nothing, Cloud.Session.modSession.Username, mDate, Nothing, mTimesheet, mclSubmitted, False, False, True)
            mclSubmitted = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(mDate, mTimesheet, False, Nothing)
            SiteCode = Cloud.Session.modSession.Username

            ' A key gets its list the first time it is seen, and later timesheets are appended, so
            ' these collections keep growing across calls.
            If Not SubmittedBySite.Keys.Contains(SiteCode) Then
                SubmittedBySite.Add(SiteCode, New List(Of clSubmitted))
            End If
            SubmittedBySite(SiteCode).Add(mclSubmitted)

            If Not SiteNames.Keys.Contains(SiteCode) Then
                SiteNames.Add(SiteCode, sSiteName)
            End If

            ' Each column name is added once, in order of first appearance.
            For iCnt = 0 To mclSubmitted.Columns.Count - 1
                If Not ColumnNames.Contains(mclSubmitted.Columns(iCnt).Name) Then
                    ColumnNames.Add(mclSubmitted.Columns(iCnt).Name)
                End If
            Next
        Next

        StartupHelpers.StartupTasks.RunStartupTask()

    End Sub

    ''' <summary>
    ''' The columns of the staff combo's table: the staff code it returns and the name it shows.
    ''' </summary>
    Private Const gblCodeLine As String = "Code"
    Private Const gblUsernameLine As String = "FullName"

    ''' <summary>
    ''' Full stops are taken out of a code before it is used in a row filter.
    ''' </summary>
    Private Const g_chFullStop As Char = "."c

    ''' <summary>
    ''' True when the staff member is hidden from users without admin rights: a central override
    ''' that is set decides, otherwise the site's own flag for the staff code.
    ''' </summary>
    Private Shared Function IsHiddenFromNonAdmin(ByVal staffExt As clStaffExt, ByVal entry As clStaff.Entry) As Boolean
        ' A set central override decides, even when the site's flag says otherwise.
        If entry.CentralOverrideHideFromNonAdminUsersSet Then Return entry.CentralOverrideHideFromNonAdminUsersValue
        If staffExt Is Nothing Then Return False
        For Each item As clStaffExt.Entry In staffExt.Items
            ' The first matching code decides, and a staff code with no matching entry counts as
            ' not hidden.
            If item.Code = entry.Code Then Return item.hideFromNonAdminUsers
        Next
        Return False
    End Function
End Class

End Namespace
