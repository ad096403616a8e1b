' Narrows the site grid through a chain of filters and colours its rows from timesheet status
' lookups. ApplyFilter first makes every data row visible again, then each enabled filter (text,
' state, batch, report group, timesheet date) tests only rows that are still visible, so the
' result is the intersection of all active filters. Each pass also rewrites the tick column from
' that filter's toggle checkbox. LoadStatusLists acts only when the settings mark this location as
' the payroll bureau of a centralised bureau: it gathers site names, fetches original and payroll
' statuses for one end date, and passes both to HighlightSiteRows for each site.
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.Cloud.Session

Namespace WelroDex
    Partial Public Class frmRGSiteListSelection
        Inherits System.Windows.Forms.Form

        Public Sub ApplyFilter(Optional ByVal Sender As System.Object = Nothing, Optional ByVal Eventargs As System.Object = Nothing)
            Dim Filter As String
            Dim site As String
            Dim R As Integer
            Dim i As Integer
            Dim j As Integer
            Dim State As String
            Dim Batch As String
            Dim RptGroup As String
            Dim listStates As List(Of String)
            Dim listBatches As List(Of String)
            Dim listSites As List(Of String)

            ' Returns at once while _isFiltering is set; this method never changes the flag
            ' itself.
            If _isFiltering Then
                Return
            End If

            'Filter the site List
            Filter = CStr(GetTxtFilter(Me).Text).ToLower()
            ' The clear button and selected-site control are switched off for the pass; nothing in
            ' this method turns them back on.
            GetBtnClear(Me).Visible = False
            GetSelectedSiteData(Me).Enabled = False
            ' Redraw stays off so the many visibility changes paint once, when it is set back to
            ' True at the end.
            grdSiteList.Redraw = False

            ' Reset pass: every row below the fixed header rows becomes visible and loses its
            ' style, so filtering starts from the full list rather than from the previous result.
            For R = grdSiteList.Rows.Fixed To grdSiteList.Rows.Count - 1
                grdSiteList.Rows(R).Visible = True
                grdSiteList.Rows(R).Style = Nothing
            Next

            ' The text filter below ANDs with the current visibility, so whatever Showsubsites
            ' leaves hidden stays hidden.
            Showsubsites(CType(GetChkReportAsSubsites(Me), CheckBox).Checked)

            For R = grdSiteList.Rows.Fixed To grdSiteList.Rows.Count - 1
                site = grdSiteList(R, StringTable.StringTable.GetMessageText(320590)).ToString().ToLower()
                ' Case-insensitive substring match, and an empty filter keeps the row; for
                ' example, filter "ab" keeps a site named "Cabot".
                grdSiteList.Rows(R).Visible = (Filter = "" OrElse site.Contains(Filter)) AndAlso grdSiteList.Rows(R).Visible
                If grdSiteList.Rows(R).Visible Then
                    ' A visible row is ticked only when the toggle is both checked and shown; with
                    ' two Booleans, And gives the same result as AndAlso.
                    grdSiteList(R, StringTable.StringTable.GetMessageText(320574)) = CType(GetChkToggle(Me), CheckBox).Checked And CType(GetChkToggle(Me), CheckBox).Visible
                Else
                    grdSiteList(R, StringTable.StringTable.GetMessageText(320574)) = False
                End If
            Next

            'Filter by state
            If CType(GetUcStates(Me), uctGroupCheck)(False) Then
                listStates = New List(Of String)
                ' Collects the lower-cased Tag of each checked item; with nothing checked,
                ' Contains always fails and every remaining row is hidden.
                For i = 0 To _lvwstates.CheckedItems.Count - 1
                    State = CStr(_lvwstates.CheckedItems(i).Tag)
                    listStates.Add(State.ToLower())
                Next

                For R = grdSiteList.Rows.Fixed To grdSiteList.Rows.Count - 1
                    If grdSiteList.Rows(R).Visible Then
                        site = grdSiteList(R, StringTable.StringTable.GetMessageText(371502)).ToString().ToLower()
                        ' An exact match after lower-casing, unlike the substring test of the text
                        ' filter.
                        grdSiteList.Rows(R).Visible = listStates.Contains(site) AndAlso grdSiteList.Rows(R).Visible
                        grdSiteList(R, StringTable.StringTable.GetMessageText(320574)) = CType(GetChkStatesToggle(Me), CheckBox).Checked And CType(GetChkStatesToggle(Me), CheckBox).Visible
                    Else
                        grdSiteList(R, StringTable.StringTable.GetMessageText(320574)) = False
                    End If
                Next
            End If

            'Filter by batch
            If CType(GetUcGBBatches(Me), uctGroupCheck)(False) Then
                listBatches = New List(Of String)
                For i = 0 To _lvwbatches.CheckedItems.Count - 1
                    ' Batches match on the item Text, whereas states use the Tag.
                    Batch = _lvwbatches.CheckedItems(i).Text
                    listBatches.Add(Batch.ToLower())
                Next

                For R = grdSiteList.Rows.Fixed To grdSiteList.Rows.Count - 1
                    If grdSiteList.Rows(R).Visible Then
                        site = grdSiteList(R, StringTable.StringTable.GetMessageText(533750)).ToString().ToLower()
                        ' No AND with the old visibility is needed, because only rows that are
                        ' still visible reach this branch.
                        grdSiteList.Rows(R).Visible = listBatches.Contains(site)
                        grdSiteList(R, StringTable.StringTable.GetMessageText(320574)) = chkToggleAllBatches.Checked And chkToggleAllBatches.Visible AndAlso grdSiteList.Rows(R).Visible
                    Else
                        grdSiteList(R, StringTable.StringTable.GetMessageText(320574)) = False
                    End If
                Next
            End If

            'Filter by report group
            If ucSportalGroups(False) Then
                listSites = New List(Of String)
                For i = 0 To _lvReportGroups.CheckedItems.Count - 1
                    RptGroup = _lvReportGroups.CheckedItems(i).Text
                    ' A group counts only if _groupLabels holds its lower-cased name and
                    ' _groupSites holds its name as typed. A site in several groups is added more
                    ' than once, which Contains does not mind.
                    If _groupLabels.ContainsKey(RptGroup.ToLower()) AndAlso _groupSites.ContainsKey(RptGroup) Then
                        For j = 0 To _groupSites(RptGroup).Count - 1
                            listSites.Add(_groupSites(RptGroup)(j).ToLower())
                        Next
                    End If
                Next

                For R = grdSiteList.Rows.Fixed To grdSiteList.Rows.Count - 1
                    If grdSiteList.Rows(R).Visible Then
                        site = grdSiteList(R, StringTable.StringTable.GetMessageText(528106)).ToString().ToLower()
                        grdSiteList.Rows(R).Visible = listSites.Contains(site)
                        ' Rows still visible here are ticked only when the toggle is checked and
                        ' shown, and every hidden row is unticked.
                        grdSiteList(R, StringTable.StringTable.GetMessageText(320574)) = chkToggleReportGroups.Checked AndAlso chkToggleReportGroups.Visible AndAlso grdSiteList.Rows(R).Visible
                    Else
                        grdSiteList(R, StringTable.StringTable.GetMessageText(320574)) = False
                    End If
                Next
            End If

            'Filter by timesheet date
            If CType(GetUcbyTsControl(Me), uctGroupCheck)(False) Then
                ' Runs after every other filter and before redraw is restored.
                FilterByTSDate()
            End If

            grdSiteList.Redraw = True
            ' The timer is switched on after each complete pass.
            GetFilterTimer().Enabled = True
        End Sub

        Private Sub LoadStatusLists(ByVal Appvars As clGarviDexSettings, ByVal BackEndSearch As Boolean)
            Dim TSDate As Date
            Dim orig_ts_sites As List(Of String)
            Dim payroll_ts_sites As List(Of String)

            Dim statuses_orig As TimesheetStatusList = Nothing
            Dim prioSite As String
            Dim currSite As String
            Dim rowc As Integer

            Dim ts_status_payr As TimesheetStatusList = Nothing
            Dim siteName As String

            ' The picker value is formatted with a format string from the string table and then
            ' parsed back with CDate, so TSDate keeps only what that format keeps.
            TSDate = CDate(Format(GetDtTsEndDate(Me).Value, StringTable.StringTable.GetMessageText(17108)))
            orig_ts_sites = New List(Of String)
            payroll_ts_sites = New List(Of String)

            ' First pass: both lists stay empty unless the bureau flags are both True, and the
            ' site matching modSession.Username is skipped.
            For rowc = 0 To Appvars.Sites.Count - 1
                currSite = Appvars.Sites(rowc).SiteName
                If Appvars.CentralisedPayrollBureau Then
                    If Appvars.ThisLocationIsPayrollBureau Then
                        If currSite <> modSession.Username Then
                            prioSite = currSite
                            ' A set SeparatePayrollForMainSite replaces the site in the original
                            ' list. For example, site B pointing to A puts A in the original list
                            ' and both A and B in the payroll list.
                            If Appvars.Sites(rowc).SeparatePayrollForMainSite <> "" Then
                                prioSite = Appvars.Sites(rowc).SeparatePayrollForMainSite
                                ' The named main site must exist in Sites; otherwise a critical
                                ' message is shown and the method returns before any status query.
                                If FindSiteIndex(Appvars.Sites, prioSite) = -1 Then
                                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(361894) & prioSite & StringTable.StringTable.GetMessageText(362084) & currSite & StringTable.StringTable.GetMessageText(362112), MsgBoxStyle.Critical, Nothing)
                                    Return
                                End If
                            End If
                            ' The Contains checks keep each list free of duplicates when several
                            ' sites share one main site.
                            If Not orig_ts_sites.Contains(prioSite) Then
                                orig_ts_sites.Add(prioSite)
                            End If
                            If Not payroll_ts_sites.Contains(prioSite) Then
                                payroll_ts_sites.Add(prioSite)
                            End If
                            If Not payroll_ts_sites.Contains(currSite) Then
                                payroll_ts_sites.Add(currSite)
                            End If
                        End If
                    End If
                End If
            Next

            ' Both status lists start as Nothing and go through these calls. The original query
            ' passes False where the payroll query passes BackEndSearch, and a False result from
            ' either stops the method before any highlighting.
            If ListStatus(Me, orig_ts_sites, TimesheetType.ORIGINAL, TSDate, statuses_orig, False) = False Then
                Return
            End If

            If ListStatus(Me, payroll_ts_sites, TimesheetType.PAYROLL, TSDate, ts_status_payr, BackEndSearch) = False Then
                Return
            End If

            ' The second pass repeats the first pass's conditions, so only those same sites are
            ' highlighted, each with both status lists.
            For rowc = 0 To Appvars.Sites.Count - 1
                siteName = Appvars.Sites(rowc).SiteName
                If Appvars.CentralisedPayrollBureau Then
                    If Appvars.ThisLocationIsPayrollBureau Then
                        If siteName <> modSession.Username Then
                            HighlightSiteRows(siteName, statuses_orig, ts_status_payr)
                        End If
                    End If
                End If
            Next
        End Sub
    End Class
End Namespace
