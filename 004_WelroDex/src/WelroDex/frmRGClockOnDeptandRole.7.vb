' Fills the report's DataTable by loading clock times, roster data or timesheet data for each
' selected site, then attaches each site's daily notes to rows whose start and end times cover the
' note's timestamp. GetData first builds the table and clones GarviDex and Access, then clones
' them back before returning. After the data pass it defines the grid columns and replaces the
' table with a sorted copy. It ends by calling TitleValuesChanged, which builds ReportTitle from
' the base report name, the selected source radio and the period dates.
#If Not LITE Then
Namespace WelroDex
Partial Public Class frmRGClockOnDeptandRole
    Inherits frmRGBaseReport

    ' Repeats the fields of frmRGClockOnDeptandRole.vb (lines 183-204), the copies that are built.
#If False Then
    Private _dataUtils As Utils
    Public SRSites As frmRGSiteListSelection
    Public SrPeriodSel As frmRGDateRangeOrPeriodSelection
    Public SRStaffSel As frmRGStaffSelection
    Public ReportDataTable As DataTable
    Public NotesbySite As SortedList(Of String, SortedList(Of Date, SortedList(Of String, String)))
    Public NotesPerSplit As Boolean
#End If


    Public Overrides Function GetData() As DataTable
        Dim Username As String
        Dim lGarviDex As clGarviDexSettings
        Dim lAccess As clAccess
        Dim l_i As Integer
        Dim StartDate As Date
        Dim EndDate As Date
        Dim ldte_date As Date
        Dim l_rostersites As Integer
        Dim l_sitefiles As clsSiteFiles
        Dim l_nsidx As Integer
        Dim l_didx As Integer
        Dim ldte_pdate As Date
        Dim l_notes As SortedList(Of String, String)
        Dim l_kidx As Integer
        Dim l_key As String
        Dim ldte_thisdate As Date
        Dim l_query As String
        Dim l_rows() As DataRow
        Dim l_sidx As Integer
        Dim ldte_closestart As Date
        Dim ldte_closeend As Date
        Dim l_staff As SortedList(Of String, List(Of String))
        Dim l_site As String
        Dim l_notesite As String
        Dim l_note As String
        Dim l_periodrows() As DataRow
        Dim l_colsite As clGRidActions.ClColumnProperties
        Dim l_colstaff As clGRidActions.ClColumnProperties
        Dim l_coltotal As clGRidActions.ClColumnProperties

        ' Runs before anything else, so the loaders and the note pass below all work on
        ' ReportDataTable as this call builds it.
        Call MakeDatatable()

        Username = Cloud.Session.modSession.Username

        ' The snapshots taken here are cloned back near the end, so whatever the per-site calls do
        ' to GarviDex and Access does not carry past a completed run.
        lGarviDex = Clone(GarviDex)
        lAccess = Clone(Access)

        ShowTotalsAtTop = True

        Try
            ' Leave roles are only needed for roster or paid-split output. The catch rethrows
            ' unchanged, so a failure stops GetData before any site is read.
            If GetRosterRadio(Me).Checked Or GetPaidSplitsRadio(Me).Checked Then
                Call LoadLeaveRolesForSites()
            End If
        Catch ex As Exception
            Throw
        End Try

        ' An empty staff selection admits every site; otherwise only sites present as keys in it
        ' are loaded.
        l_staff = SRStaffSel.SelectedStaff

        ' Rebuilt on each run and keyed site, then note timestamp, then note key, with the note
        ' text as the value.
        NotesbySite = New SortedList(Of String, SortedList(Of Date, SortedList(Of String, String)))

        ' Only the date part is kept, so a picked value of 14:30 on a day becomes midnight of that
        ' day.
        ldte_date = SrPeriodSel.dtpStart.Value
        StartDate = ldte_date.Date

        ldte_date = SrPeriodSel.dtpEnd.Value
        EndDate = ldte_date.Date

        ' SRSites(False) serves as the site count here and in the progress call, so 3 sites give
        ' indices 0 to 2 and progress from 1 of 3 to 3 of 3.
        l_rostersites = (SRSites(False) - 1)

        For l_i = 0 To l_rostersites
            ' Sites are taken by position, so SelectedSitesList(True) must hold as many entries as
            ' the count above.
            l_site = SRSites.SelectedSitesList(True).Keys(l_i)

            ShowProgress(l_i + 1, SRSites(False), StringTable.StringTable.GetMessageText(551822))

            If l_staff.Count = 0 OrElse l_staff.ContainsKey(l_site) Then

                l_sitefiles = CompilerShims.RosterHelpers.GetSiteFiles(Me, l_site, GarviDex, Access)

                ' Notes are fetched once per site key; a site seen again keeps its first set.
                If Not NotesbySite.ContainsKey(l_site) Then
                    NotesbySite.Add(l_site, l_sitefiles.Site_DailyNotesByDate(StartDate, EndDate, NotesPerSplit))
                End If

                ' Clock times and roster are tested explicitly. Every other choice, including paid
                ' splits, loads from timesheets.
                If GetClockTimesRadio(Me).Checked Then
                    Call InvokeClockTimesLoad(Me, l_site, l_sitefiles)
                ElseIf GetRosterRadio(Me).Checked Then
                    Call GetDataFromRosters(l_site, l_sitefiles)
                Else
                    Call GetDataFromTimeSheets(l_site, l_sitefiles)
                End If

                CompilerShims.RosterHelpers.UnlockForm(Nothing, Username, True, False)
            End If
        Next

        ''''''''''NOTES NOTES NOTES NOTES NOTES

        'Loop through each note and attach it to the row whose times cover the note's date, removing what has been used.
        If NotesbySite.Count > 0 Then
            ' All three note loops run backwards because entries are removed inside them, and
            ' walking from the end keeps the indices of unvisited entries valid.
            For l_nsidx = NotesbySite.Count - 1 To 0 Step -1
                l_notesite = NotesbySite.Keys(l_nsidx)

                For l_didx = NotesbySite(l_notesite).Count - 1 To 0 Step -1
                    ldte_pdate = NotesbySite(l_notesite).Keys(l_didx)

                    l_notes = NotesbySite(l_notesite)(ldte_pdate)

                    For l_kidx = l_notes.Keys.Count - 1 To 0 Step -1
                        l_key = l_notes.Keys(l_kidx)
                        ' Blank notes are skipped and never removed, so their date and site
                        ' entries survive the pruning below.
                        l_note = Trim(l_notes(l_key))

                        If l_note <> "" Then
                            ldte_thisdate = ldte_pdate.Date

                            ' The key is SQL-escaped and quoted before it goes into the Select
                            ' filter, together with the note's date in the resource format.
                            l_query = StringTable.StringTable.GetMessageText(554512) & QuoteString(_dataUtils, _dataUtils.EscapeSql(l_key))
                            l_query = l_query & StringTable.StringTable.GetMessageText(554540) & QuoteString(_dataUtils, ldte_thisdate.ToString(CStr(GetResourceString(12760))))

                            ' Candidate rows come back in the order of the resource sort
                            ' expression, and the first row whose window covers the note takes it.
                            l_rows = ReportDataTable.Select(l_query, CStr(GetResourceString(554572)))

                            If l_rows.Length > 0 Then
                                l_rows.CopyToDataTable()

                                For l_sidx = 0 To l_rows.Length - 1
                                    ' When a row's start or end is null, the bound defaults to
                                    ' midnight of the note's date.
                                    ldte_closestart = ldte_thisdate
                                    ldte_closeend = ldte_thisdate

                                    If Not IsDBNull(l_rows(l_sidx)(StringTable.StringTable.GetMessageText(131636))) Then
                                        ldte_closestart = CDate(l_rows(l_sidx)(CStr(GetResourceString(131636))))
                                    End If

                                    If Not IsDBNull(l_rows(l_sidx)(CStr(GetResourceString(553352)))) Then
                                        ldte_closeend = CDate(l_rows(l_sidx)(CStr(GetResourceString(553352))))
                                    End If

                                    ' An end earlier than the start is collapsed onto the start,
                                    ' leaving a window of start minus 10 to start plus 10 minutes.
                                    If ldte_closeend < ldte_closestart Then
                                        ldte_closeend = ldte_closestart
                                    End If

                                    ' Example: for a row running 09:00 to 17:00, a note at 17:08
                                    ' matches because it is before 17:10. A note at 08:45 fails
                                    ' because it is before 08:50. With both times null the window
                                    ' is 23:50 the previous day to 00:10.
                                    If ldte_pdate >= ldte_closestart.AddMinutes(-10) AndAlso ldte_pdate <= ldte_closeend.AddMinutes(10) Then
                                        If NotesPerSplit Then
                                            ' With per-split notes, a marker string inside the
                                            ' note is replaced by the note's timestamp in the
                                            ' resource format.
                                            l_note = Replace(l_note, CStr(GetResourceString(554628)), ldte_pdate.ToString(CStr(GetResourceString(67500))))
                                        End If

                                        ' A new note goes in front of any existing note text,
                                        ' joined by a separator message text.
                                        If IsDBNull(l_rows(l_sidx)(CStr(GetResourceString(553378)))) Then
                                            l_rows(l_sidx)(StringTable.StringTable.GetMessageText(553378)) = l_note
                                        Else
                                            l_rows(l_sidx)(StringTable.StringTable.GetMessageText(553378)) = l_note & StringTable.StringTable.GetMessageText(12150) & l_rows(l_sidx)(StringTable.StringTable.GetMessageText(553378))
                                        End If

                                        ' Removing the key and leaving the row loop attaches each
                                        ' note to at most one row. Removing it inside the backward
                                        ' key loop leaves the remaining lower indices valid.
                                        l_notes.Remove(l_key)
                                        Exit For
                                    End If
                                Next
                            Else
                                l_query = CStr(GetResourceString(554512)) & QuoteString(_dataUtils, _dataUtils.EscapeSql(l_key))
                                l_rows = ReportDataTable.Select(l_query)
                            End If
                        End If
                    Next

                    ' Emptied dates and then emptied sites are pruned, so NotesbySite ends holding
                    ' only unmatched or blank notes.
                    If l_notes.Count = 0 Then
                        NotesbySite(l_notesite).Remove(ldte_pdate)
                    End If
                Next

                If NotesbySite(l_notesite).Count = 0 Then
                    NotesbySite.Remove(l_notesite)
                End If
            Next
        End If

        ForceReEnableControls(Nothing)

        ' The site column both breaks pages and groups rows. The staff column below groups rows
        ' without a page break.
        l_colsite = GridActions.addColumn(StringTable.StringTable.GetMessageText(319492), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        l_colsite.Visible = True
        SetColumnPageBreak(l_colsite, True)
        SetColumnGroupBy(l_colsite, True)

        l_colstaff = GridActions.addColumn(StringTable.StringTable.GetMessageText(272256), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        l_colstaff.Visible = True
        SetColumnPageBreak(l_colstaff, False)
        SetColumnGroupBy(l_colstaff, True)

        GridActions.addColumn(StringTable.StringTable.GetMessageText(131624), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).Visible = True

        ' These two columns are marked private rather than visible.
        GridActions.addColumn(CStr(GetResourceString(67442)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        GridActions.addColumn(StringTable.StringTable.GetMessageText(43298), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).IsPrivate = True

        ' This column is totalled per group, and ShowGrandTotal below adds an overall total.
        l_coltotal = GridActions.addColumn(CStr(GetResourceString(247246)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
        l_coltotal.Visible = True
        SetColumnNumericAction(l_coltotal, clGRidActions.ClColumnProperties.ecolNumericActions.Total)
        l_coltotal.ColumnFormat = CStr(GetResourceString(496520))

        GridActions.addColumn(StringTable.StringTable.GetMessageText(131624), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = CStr(GetResourceString(88970))

        GridActions.addColumn(StringTable.StringTable.GetMessageText(131636), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = StringTable.StringTable.GetMessageText(554662)

        GridActions.addColumn(CStr(GetResourceString(553352)), True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing).ColumnFormat = CStr(GetResourceString(554662))

        GridActions.ShowGrandTotal = True

        ' An empty filter selects every row, sorted by the resource sort expression. With no rows
        ' the existing table is kept, since CopyToDataTable throws on an empty sequence.
        l_periodrows = ReportDataTable.Select("", CStr(GetResourceString(554682)))

        If l_periodrows.Length > 0 Then
            ReportDataTable = l_periodrows.CopyToDataTable()
        End If

        CompilerShims.RosterHelpers.UnlockForm(Nothing, Username, True, False)

        GarviDex = Clone(lGarviDex)
        Access = Clone(lAccess)

        ' Refreshes ReportTitle so it matches the mode and period just used.
        Call TitleValuesChanged(Nothing, Nothing)

        Return ReportDataTable

    End Function


    ''' <summary>
    ''' Has an event-handler signature and is also called directly with Nothing arguments. It builds
    ''' the title as base name, a separator text, the mode text, a label, the start date, a second
    ''' label and the end date. The mode text comes from the clock, roster or paid-split radio, with
    ''' a fallback message text when none of them is checked.
    ''' </summary>
    Public Sub TitleValuesChanged(Sender As Object, e As EventArgs)
        Dim hmonwork As String
        Dim l_startdate As String
        Dim l_enddatestring As String
        Dim l_EndDate As Date

        hmonwork = BaseReportName

        ' This one Date variable holds the start value first and then the end value, and both
        ' dates use the same format text.
        l_EndDate = SrPeriodSel.dtpStart.Value
        l_startdate = l_EndDate.ToString(StringTable.StringTable.GetMessageText(17108))

        l_EndDate = SrPeriodSel.dtpEnd.Value
        l_enddatestring = l_EndDate.ToString(CStr(GetResourceString(17108)))

        hmonwork = hmonwork & StringTable.StringTable.GetMessageText(554788)

        If GetClockTimesRadio(Me).Checked Then
            hmonwork = hmonwork & CStr(GetResourceString(226374))
        ElseIf GetRosterRadio(Me).Checked Then
            hmonwork = hmonwork & CStr(GetResourceString(217932))
        ElseIf GetPaidSplitsRadio(Me).Checked Then
            hmonwork = hmonwork & CStr(GetResourceString(176192))
        Else
            hmonwork &= StringTable.StringTable.GetMessageText(554812)
        End If

        hmonwork = hmonwork & CStr(GetResourceString(550102)) & l_startdate & CStr(GetResourceString(125730)) & l_enddatestring

        ReportTitle = hmonwork

    End Sub


End Class
End Namespace
#End If
