' A wizard report form that gathers day and department notes from timesheets across the chosen
' sites into one table, with one row per site code and day. LoadSteps builds the site, period and
' filter steps and wires the site controls so the period selector follows them. ValidTabInfo
' checks each step before the wizard moves on. GetData rebuilds the table, swaps the global
' settings for site settings while it reads each site's timesheets, and passes every non-blank
' note to AddNote, which merges notes for the same site and day. SetReportParams then sets up the
' grid to group by site and timesheet start.
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmRGTimesheetNotes

    ' The report's identity, its ID and its name.
    Private NotInheritable Class Define
        Friend NotInheritable Class ReportName
            Friend Const TimesheetNotesList As String = "Timesheet Notes"
        End Class
    End Class

    ''' <summary>
    ''' The ID and the title both use the same constant, and the Load handler copies them into
    ''' ReportID and ReportTitle.
    ''' </summary>
    Private ThisReportID As String = Define.ReportName.TimesheetNotesList
    Private ReportName As String = Define.ReportName.TimesheetNotesList
    Private Util As New Utils
    Private PeriodSelect As frmRGDateRangeOrPeriodSelection
    Private SiteSelect As New frmRGSiteListSelection
    Private StaffSorted As New SortedList(Of String, clStaff)
    Private dtReportData As New DataTable
    Private FirstColumn As Boolean = True
    Private DeptList As New List(Of String)
    Private c1RowBackColour As Color = Color.LightSkyBlue
    Private c1SectionBackColourOdd As Color = Color.LightGreen
    Private c1SectionBackColourEven As Color = Color.PaleVioletRed

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub TsNotesEx_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading stays True while the ID, title and skin are applied.
        Me.Loading = True
        ReportID = ThisReportID
        ReportTitle = Me.ReportName

        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

        Me.Loading = False
    End Sub

    Public Overrides Sub LoadSteps()
        ' Each AddStep returns the index of the new step, and that index is what
        ' AddCollectorToStep and the later steps attach to.
        Dim [Step] As Integer = -1

        'Add the collector for the Selection of sites
        [Step] = AddStep(My.Resources.By_End_Date, "", 0, Nothing)
        AddCollectorToStep([Step], SiteSelect, DockStyle.Fill)

        [Step] = AddStep(My.Resources.frmRGTimesheetNotes_LoadSteps__2, "", 1, Nothing)

        PeriodSelect = New frmRGDateRangeOrPeriodSelection(frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet, Nothing, False)
        PeriodSelect.Dock = DockStyle.Fill
        PeriodSelect.SinglePeriodSelect = True

        ' The period source follows the incomplete-timesheets checkbox: Submitted when it is
        ' ticked, Timesheet when it is not. LoadPeriod and SingleTS_Click apply the same rule.
        If Me.chkIncludeIncompleteTS.Checked Then
            PeriodSelect(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted
        Else
            PeriodSelect(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
        End If

        ' At a payroll bureau in a centralised setup only the date range is offered; everywhere
        ' else both the period list and the date range are shown.
        If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            PeriodSelect.ShowPeriodSel = False
            PeriodSelect.ShowDateSel = True
        Else
            PeriodSelect.ShowPeriodSel = True
            PeriodSelect.ShowDateSel = True
        End If
        AddCollectorToStep([Step], PeriodSelect, DockStyle.Fill)

        [Step] = AddStep(My.Resources.Filter_By_Tab_c_Selection, "", 2, tpTsDisplay)

        ' Site selection changes re-run LoadPeriod, so the period list is shown or hidden as the
        ' number of chosen sites changes.
        AddHandler _ReportGroup.GroupsChanged, AddressOf c1GridLoaded
        AddHandler SiteSelect.GridSelectionChanged, AddressOf LoadPeriod

        If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
            'Set the datetimepicker value changed event method here.
            RemoveHandler SiteSelect.dtTsEndDate.ValueChanged, AddressOf CentralTSDateChange
            AddHandler SiteSelect.dtTsEndDate.ValueChanged, AddressOf CentralTSDateChange
        End If

    End Sub

    ''' <summary>
    ''' Copies the site control's timesheet end date into the date range and sets the start 13 days
    ''' earlier, giving a 14-day inclusive range; for example, an end of the 14th gives a start of
    ''' the 1st. Nothing changes while SiteSelect.ucbyTS(False) is False.
    ''' </summary>
    Public Sub CentralTSDateChange(ByVal Sender As Object, ByVal e As System.EventArgs)

        'If the timesheet check box is selected then set the end date of the date 
        'range selection control to the value of the date on the Site selection control.
        If SiteSelect.ucbyTS(False) Then
            PeriodSelect.dtpEnd.Value = SiteSelect.dtTsEndDate.Value
            PeriodSelect.dtpStart.Value = PeriodSelect.dtpEnd.Value.AddDays(-13)
        End If

    End Sub

    ''' <summary>
    ''' SiteSelect(False) is used as the selected site count. The period list is only offered when
    ''' exactly one site is chosen, and never at a payroll bureau in a centralised setup (LoadSteps).
    ''' </summary>
    Public Sub LoadPeriod()
        If SiteSelect(False) = 1 Then
            PeriodSelect.ShowPeriodSel = Not (_comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau)
            PeriodSelect.SiteList = SiteSelect.SelectedSitesGarviDexList

            If Me.chkIncludeIncompleteTS.Checked Then
                ' The early exit runs only when the source actually changes to Submitted; if it is
                ' already Submitted, the check at the next If leaves it as it is.
                If PeriodSelect(False) <> frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted Then
                    PeriodSelect(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted
                    Exit Sub
                End If
            End If

            If Not Me.chkIncludeIncompleteTS.Checked Then
                PeriodSelect(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
            End If
        Else
            PeriodSelect.ShowPeriodSel = False
        End If
    End Sub

    Public Sub c1GridLoaded() Handles MyBase.GridLoaded

    End Sub

    ''' <summary>
    ''' Tab 0 needs at least one site, and tab 1 needs start on or before end. The return value
    ''' comes only from whether any message was collected, because CanSave is recomputed from
    ''' Targets.Count after the Select.
    ''' </summary>
    Public Overrides Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Dim msg As String = ""
        Dim CanSave As Boolean = True

        Dim Targets As New List(Of String)
        Select Case TabIndex
            Case 0
                If SiteSelect(False) = 0 Then
                    Targets.Add("Please select at least one site.")
                    CanSave = False
                End If
            Case 1
                CanSave = PeriodSelect.dtpStart.Value <= PeriodSelect.dtpEnd.Value
                If Not CanSave Then
                    Targets.Add("The start date must not be after the end date.")
                    CanSave = False
                End If
        End Select

        CanSave = (Targets.Count = 0)

        For Each Target As String In Targets
            ' Each message goes on its own line, and all of them appear in one exclamation dialog.
            msg &= Target & vbCrLf
        Next

        If msg <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.Exclamation, Nothing)
        End If
        Return CanSave
    End Function

    ''' <summary>
    ''' Replaces the table rather than clearing it, so each GetData run starts empty. Site, Notes
    ''' and siteCode have no type given, so DataTable makes them String columns.
    ''' </summary>
    Public Sub MakeDataTable()
        dtReportData = New DataTable

        With dtReportData
            .Columns.Add("Site")
            .Columns.Add("TsDate", GetType(Date))
            .Columns.Add(My.Resources.frmRGTimesheetNotes_ReportData_ForDate, GetType(Date))
            .Columns.Add(My.Resources.frmRGTimesheetNotes_ReportData_Notes)
            .Columns.Add("siteCode")
        End With
    End Sub

    Public Overrides Function GetData() As DataTable
        'Collect the data from the DB.
        'Add the data to the given datatable.

        Dim SiteEndDate As Date
        Dim Sdate As Date
        Dim Fdate As Date

        Dim ctr As Integer
        Dim SiteKey As String
        Dim SiteIndex As Integer
        Dim SiteName As String
        Dim Site As clsSiteFiles

        Dim PeriodStart As Date
        Dim PeriodFinish As Date
        Dim ByWeek As Boolean

        Dim SubmitData As clSubmitted
        Dim tList As List(Of Timesheet)
        Dim ts As Timesheet
        Dim TsIdx As Integer

        Dim DayIdx As Integer
        Dim MaxDayIdx As Integer

        Dim DeptNoteIdx As Integer
        Dim MaxDeptNoteIdx As Integer
        Dim NoteIdx As Integer
        Dim MaxNoteIdx As Integer

        Dim LSNote As String
        Dim DeptNote As String

        'Define the object to hold changed values, if required.
        Dim vGarviDexSettings As clGarviDexSettings

        MakeDataTable()

        ' The end date is formatted with the location date format and read back with CDate, so
        ' only what that format keeps survives into SiteEndDate.
        SiteEndDate = CDate(Format(SiteSelect.dtTsEndDate.Value, My.Resources.Location_Date_Format2))
        ' Sdate is 13 days before the end date and Fdate is 7 days after Sdate; for example, an
        ' end of the 14th gives Sdate the 1st and Fdate the 8th.
        Sdate = SiteEndDate.AddDays(-13)
        Fdate = Sdate.AddDays(7)

        ' The global settings are swapped for site settings for the whole loop and put back from
        ' this clone after it. Anything reading _comodFiles.GarviDex in between sees SiteSettings,
        ' so the restore must stay after the last site is read.
        Dim SiteSettings As clGarviDexSettings = CompilerShims.RosterHelpers.BuildSiteSettings()
        vGarviDexSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        _comodFiles.GarviDex = SiteSettings

        ' SiteSelect(False) gives the loop count, and each pass takes the key at the same position
        ' in SelectedSitesList(False).
        For ctr = 0 To SiteSelect(False) - 1

            ShowProgress(ctr + 1, SiteSelect(False), "DEb")
            SiteKey = SiteSelect.SelectedSitesList(False).Keys(ctr)

            SiteIndex = _comodFiles.GarviDex.Sites.IndexOf(SiteKey)
            ' Skips a selected site whose key is not in the Sites list of the settings now in
            ' _comodFiles.GarviDex.
            If SiteIndex = -1 Then Continue For

            SiteName = _comodFiles.GarviDex.Sites(SiteIndex).SiteName

            Site = CompilerShims.RosterHelpers.GetSiteFiles(Me, SiteName, _comodFiles.GarviDex, _comodFiles.Access)

            PeriodStart = CDate(IIf(_comodFiles.GarviDex.FortnightlyTimesheet AndAlso Not _comodFiles.GarviDex.Sites(SiteIndex).ProcessWeekly, Sdate, Fdate))

            'Is the site processed by week.
            ByWeek = Not _comodFiles.GarviDex.FortnightlyTimesheet
            ' A site is read week by week when the global setting is not fortnightly or the site
            ' itself is set to process weekly.
            If _comodFiles.GarviDex.Sites(SiteIndex).ProcessWeekly Then
                ByWeek = True
            End If

            SubmitData = New clSubmitted
            ts = Nothing

            PeriodFinish = PeriodStart.AddDays(13)
            If ByWeek Then
                PeriodFinish = PeriodStart.AddDays(6)
            End If

            ' The timesheet list is fetched for the dates on the period selection control. The
            ' most-recent-only and incomplete-timesheet checkboxes are passed through unchanged.
            PeriodStart = PeriodSelect.dtpStart.Value
            PeriodFinish = PeriodSelect.dtpEnd.Value
            tList = Site.Site_ListOfTimeSheets(Me, PeriodStart, PeriodFinish, Me.chkMostRecentOnly.Checked, False, Me.chkIncludeIncompleteTS.Checked)
            ' A site with no list, or an empty one, adds no rows.
            If tList Is Nothing Then Continue For
            If tList.Count = 0 Then Continue For

            For TsIdx = 0 To tList.Count - 1
                ts = tList(TsIdx)
                If ts Is Nothing Then Continue For

                SubmitData = ConvertToclSubmittedForPrinting(ts.StartDate, ts, False, Nothing)

                ' Sdate now holds this timesheet's start and becomes each note's TsDate; ForDate
                ' is that start plus DayIdx.
                Sdate = ts.StartDate
                ' The day loop covers 7 days (indexes 0 to 6) for weekly sites and 14 days (0 to
                ' 13) otherwise.
                MaxDayIdx = CInt(IIf(ByWeek, 6, 13))

                For DayIdx = 0 To MaxDayIdx
                    ' At a payroll bureau, department notes are prefixed "Department: ". If there
                    ' are no department notes for that day index, the loop falls back to the plain
                    ' day note.
                    If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        ' The Count check stops the loop from indexing past the department-note
                        ' days when that list is shorter than the day loop.
                        If SubmitData.rawDeptNotes IsNot Nothing AndAlso SubmitData.rawDeptNotes.Count > DayIdx Then
                            MaxDeptNoteIdx = SubmitData.rawDeptNotes(DayIdx).Count - 1
                            For DeptNoteIdx = 0 To MaxDeptNoteIdx
                                If SubmitData.rawDeptNotes(DayIdx)(DeptNoteIdx).Notes IsNot Nothing Then
                                    'A note for that department exists.
                                    LSNote = SubmitData.rawDeptNotes(DayIdx)(DeptNoteIdx).Notes.Trim()
                                    If LSNote <> "" Then
                                        AddNote(Site.SiteCode, Site.SiteName(), Sdate, Sdate.AddDays(DayIdx), _
                                         SubmitData.rawDeptNotes(DayIdx)(DeptNoteIdx).Department & ": " & LSNote)
                                    End If
                                End If
                            Next
                        ElseIf SubmitData.DayNotes(DayIdx) IsNot Nothing Then
                            If SubmitData.DayNotes(DayIdx).Trim() <> "" Then
                                AddNote(Site.SiteCode, Site.SiteName(), Sdate, Sdate.AddDays(DayIdx), _
                                        SubmitData.DayNotes(DayIdx).Trim())
                            End If
                        End If
                    ElseIf _comodFiles.GarviDex.EndOfDayByDepartment Then
                        If SubmitData.rawDeptNotes IsNot Nothing Then
                            If SubmitData.rawDeptNotes.Count > DayIdx Then
                                MaxNoteIdx = SubmitData.rawDeptNotes(DayIdx).Count - 1
                                For NoteIdx = 0 To MaxNoteIdx
                                    If SubmitData.rawDeptNotes(DayIdx)(NoteIdx).Notes IsNot Nothing Then
                                        DeptNote = SubmitData.rawDeptNotes(DayIdx)(NoteIdx).Notes.Trim()
                                        If DeptNote <> "" Then
                                            AddNote(Site.SiteCode, Site.SiteName(), Sdate, Sdate.AddDays(DayIdx), DeptNote)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    ElseIf SubmitData.DayNotes(DayIdx) IsNot Nothing Then
                        'Check for nothing in the string.
                        If SubmitData.DayNotes(DayIdx).Trim() <> "" Then
                            AddNote(Site.SiteCode, Site.SiteName(), Sdate, Sdate.AddDays(DayIdx), _
                                    SubmitData.DayNotes(DayIdx).Trim())
                        End If
                    End If
                Next
            Next
        Next

        _comodLockForm.ForceReEnableControls(Nothing)
        ' Puts back the global settings cloned before the site loop.
        _comodFiles.GarviDex = vGarviDexSettings

        ' The grid columns are set up after the table is filled, so they match the columns built
        ' by MakeDataTable.
        SetReportParams()

        Return dtReportData
    End Function


    Public Sub SetReportParams()
        Dim col As clGRidActions.ClColumnProperties

        With Me.GridActions

            ' Site is grouped and starts a new page, so each site prints on its own pages.
            col = .addColumn("Site", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            col.PageBreak = True
            col.GroupBy = True

            ' Within each site, rows are grouped by timesheet start date without a page break.
            col = .addColumn("TsDate", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            col.PageBreak = False
            col.GroupBy = True

            col = .addColumn(My.Resources.frmRGTimesheetNotes_ReportData_ForDate, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            col.PageBreak = False
            col.GroupBy = False

            ' The Notes column wraps at a width of 450, so merged notes spread over several lines
            ' stay readable.
            col = .addColumn(My.Resources.frmRGTimesheetNotes_ReportData_Notes, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            col.GroupBy = False
            col.WordWrap = True
            col.WordWrapColWidth = 450

            ' siteCode is hidden and private; it is in the table because AddNote uses it to find a
            ' site's existing row.
            col = .addColumn("siteCode", True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
            col.Visible = False
            col.IsPrivate = True
        End With
    End Sub

    ''' <summary>
    ''' Looks for a row with the same site code and date. If none exists it adds a row with an empty
    ''' Notes value, so the append test below always compares a string. Site, dates and code are
    ''' then written again each time, so TsDate ends up as the start of the last timesheet that
    ''' added a note for that day.
    ''' </summary>
    Public Sub AddNote(ByVal SiteCode As String, ByVal Sitename As String, ByVal TsDate As Date,
                       ByVal ForDate As Date, ByVal Note As String)
        Dim i As String
        Dim NewDataRow As DataRow

        'Find the row for the site and date.
        i = "siteCode = '" & Util.Squote(SiteCode)
        i &= "' AND ForDate = '" & Format(ForDate, My.Resources.Location_Date_Format2) & "'"

        If dtReportData.Select(i).Length = 0 Then
            NewDataRow = dtReportData.NewRow
            NewDataRow(My.Resources.frmRGTimesheetNotes_ReportData_Notes) = ""
            dtReportData.Rows.Add(NewDataRow)
        Else
            NewDataRow = dtReportData.Select(i)(0)
        End If

        NewDataRow.Item("Site") = Sitename
        NewDataRow(My.Resources.frmRGTimesheetNotes_ReportData_ForDate) = ForDate
        NewDataRow("TsDate") = TsDate

        ' A second note for the same site and day is added on a new line; for example, "Late
        ' start" then "Left early" gives "Late start" + CRLF + "Left early" in one row.
        If NewDataRow(My.Resources.frmRGTimesheetNotes_ReportData_Notes) <> "" Then
            NewDataRow(My.Resources.frmRGTimesheetNotes_ReportData_Notes) &= vbCrLf & Note
        Else
            NewDataRow(My.Resources.frmRGTimesheetNotes_ReportData_Notes) = Note
        End If

        NewDataRow("siteCode") = SiteCode

    End Sub

    ''' <summary>
    ''' Builds the title as the base name, the "for" resource, then start and end in the location
    ''' date format, joined by " : ". When incomplete timesheets are included, " (with incomplete
    ''' timesheets)" is added at the end.
    ''' </summary>
    Public Sub TitleValuesChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

        Dim StrReportName As String
        Dim TitleDate As Date
        Dim StrStartDate As String
        Dim StrEndDate As String

        StrReportName = BaseReportName

        TitleDate = PeriodSelect.dtpStart.Value
        StrStartDate = TitleDate.ToString(My.Resources.Location_Date_Format2)
        TitleDate = PeriodSelect.dtpEnd.Value
        StrEndDate = TitleDate.ToString(My.Resources.Location_Date_Format2)

        StrReportName &= My.Resources._for & StrStartDate & " : " & StrEndDate & If(Me.chkIncludeIncompleteTS.Checked, " (with incomplete timesheets)", "")

        ReportTitle = StrReportName

    End Sub

    Private Sub frmRGTimesheetNotes_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

    End Sub

    ''' <summary>
    ''' Sets the period source from the incomplete-timesheets checkbox, using the same rule as
    ''' LoadSteps.
    ''' </summary>
    Private Sub SingleTS_Click(sender As Object, e As EventArgs)
        If Me.chkIncludeIncompleteTS.Checked Then
            PeriodSelect(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Submitted
        Else
            PeriodSelect(False) = frmRGDateRangeOrPeriodSelection.ePeriodSource.Timesheet
        End If
    End Sub
End Class
End Namespace
