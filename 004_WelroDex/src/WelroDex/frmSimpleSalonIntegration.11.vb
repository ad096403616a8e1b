' Builds a roster view for the week starting at dtRosterstartDate across the chosen Simple Salon
' sites, and shows it as a grouped tree in grdExternalRoster. Each enabled, non-master site is
' fetched for one week, or two if its settings say fortnightly, using that site's own GarviDex
' settings. Successful roster lists and errors are kept apart, keyed by site code. The successful
' rosters are then flattened into a DataTable with one row per site company set, operator and day.
' Each shift's start and end time is appended to that row's text.
Namespace WelroDex
    Partial Public Class frmSimpleSalonIntegration
        Inherits Form

        Public Sub ShowSSRosterForDate()
            Dim SiteList As List(Of SimpleSalonAPI.SimpleSalonSiteInfo) = BridaToSync.RosterSync2.LoadSiteInfos(AccessibleSites, False, False)
            Dim SDate As Date = dtRosterstartDate.Value
            ' This end date is only a starting value; the week loop sets EDate again from each
            ' normalised week start before it is used.
            Dim EDate As Date = SDate.AddDays(6)

            ' The master site found here is checked against the site picked in cboRosterSiteList
            ' before the site list is trusted as the set of branches to fetch.
            Dim MasterSI As SimpleSalonAPI.SimpleSalonSiteInfo = BridaToSync.RosterSync2.FindMasterSite(SiteList)
            Dim MastSiteCode As String = CStr(cboRosterSiteList.SelectedValue)

            Dim SiteCode As String = MastSiteCode

            Dim Util As Utils = New Utils

            ' PPList starts as a JSON round trip of SiteList, so the loop below works on objects
            ' rebuilt from that text.
            Dim PPList As List(Of SimpleSalonAPI.SimpleSalonSiteInfo) = JsonHelpers.JsonHelper.FROMJS(Of List(Of SimpleSalonAPI.SimpleSalonSiteInfo))(JsonHelpers.JsonHelper.JS(SiteList))

            Dim Roster As Object
            Dim RosterList As System.Collections.Generic.SortedList(Of String, List(Of SimpleSalonAPI.SSRosterList))
            Dim RosterErrors As System.Collections.Generic.SortedList(Of String, List(Of SimpleSalonAPI.SSError))

            Dim dt As DataTable

            Dim AS_SI As SimpleSalonAPI.SimpleSalonSiteInfo
            Dim SI As SimpleSalonAPI.SimpleSalonSiteInfo

            Dim SiteIndex As Integer
            Dim WeekCnt As Integer
            Dim prog As Integer
            Dim opID As Integer
            Dim CompanyID As Integer
            Dim opList As List(Of SimpleSalonAPI.SSRosterList)
            Dim opListSiteName As String
            Dim RList As SimpleSalonAPI.SSRosterList
            Dim RI As Integer
            Dim OI As Integer
            Dim RosIdx As Integer

            Dim rwSearch As String
            Dim DRs() As DataRow
            Dim RImport As DataRow

            Dim OpName As String
            Dim OpCode As String
            Dim StartTime As Date
            Dim RStart As Date
            Dim REnd As Date
            Dim RDate As Date

            Dim LS As clGarviDexSettings
            Dim CloneCloud As clGarviDexSettings

            Dim Staff As ObsaTo.Core.StaffList

            Dim Op_Roster As SimpleSalonAPI.Roster

            ' When no master site exists, or the chosen site is not that master, PPList is
            ' replaced by a list loaded for the chosen site alone. The allocation on the next line
            ' is overwritten at once.
            If MasterSI Is Nothing OrElse MasterSI.SiteCode <> MastSiteCode Then
                PPList = New List(Of SimpleSalonAPI.SimpleSalonSiteInfo)
                PPList = BridaToSync.RosterSync2.LoadSiteInfos(New List(Of String) From {MastSiteCode}, True, False)
            End If

            ' SortedList keys keep the later display pass in site-code order, not in fetch order.
            RosterList = New System.Collections.Generic.SortedList(Of String, List(Of SimpleSalonAPI.SSRosterList))
            RosterErrors = New System.Collections.Generic.SortedList(Of String, List(Of SimpleSalonAPI.SSError))

            ' The bar's Maximum is reset on every pass, and Value ends at PPList.Count on the last
            ' site. DoEvents lets the form repaint between slow remote calls.
            For SiteIndex = 0 To PPList.Count - 1
                pbload.Maximum = PPList.Count
                pbload.Value = SiteIndex + 1
                Application.DoEvents()

                ' Master and disabled entries are skipped. If PPList was narrowed to the chosen
                ' site, that site is fetched only when it is not flagged master and is enabled.
                If Not PPList(SiteIndex).IsMasterSite AndAlso PPList(SiteIndex).Enabled Then
                    SiteCode = PPList(SiteIndex).SiteCode
                    AS_SI = PPList(SiteIndex)

                    ' The label shows a zero-based index against Count - 1. With three sites, the
                    ' last one reads as 2 of 2.
                    lblprogress.Text = StringResources2.StringTable.GetMessageText(670784) & SiteIndex.ToString & CStr(GetIndexedValue(17368)) & (PPList.Count - 1).ToString & CStr(GetIndexedValue(4832)) & AS_SI.SiteName
                    Application.DoEvents()

                    LS = ReadGarvidexData(SiteCode)

                    ' The shared GarviDex settings are swapped for this branch's settings while its
                    ' weeks are fetched. They are put back after the week loop, so the next site
                    ' starts from the same saved settings.
                    CloneCloud = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
                    _comodFiles.GarviDex = LS

                    StartTime = SDate

                    ' The loop runs once, or twice when the site's settings set FortnightlyRoster.
                    ' In the second pass the start is normalised again and moved on 7 days, and
                    ' each EDate is start plus 6, so the two passes cover consecutive seven-day
                    ' windows.
                    For WeekCnt = 0 To If(LS.FortnightlyRoster, 1, 0)
                        StartTime = CDate(_comodMain.GetClockFileName(StartTime, False))
                        If WeekCnt = 1 Then
                            StartTime = StartTime.AddDays(7)
                        End If
                        EDate = StartTime.AddDays(6)
                        ' getSSRosterList returns either a roster list or an error object.
                        ' Anything else matches neither test below and is dropped.
                        Roster = New SimpleSalonAPI(AS_SI, LS).getSSRosterList(StartTime, EDate, False)
                        If TypeOf Roster Is SimpleSalonAPI.SSRosterList Then
                            ' Rosters are pruned to the site's company IDs before being stored.
                            PruneList(Roster, AS_SI.CompanyIDs)
                        End If

                        ' The type is tested again after pruning, so only a roster list that is
                        ' still a roster list is filed under this site code.
                        If TypeOf Roster Is SimpleSalonAPI.SSRosterList Then
                            If Not RosterList.ContainsKey(SiteCode) Then
                                RosterList.Add(SiteCode, New List(Of SimpleSalonAPI.SSRosterList))
                            End If
                            RosterList(SiteCode).Add(Roster)
                        ElseIf TypeOf Roster Is SimpleSalonAPI.SSError Then
                            If Not RosterErrors.ContainsKey(SiteCode) Then
                                RosterErrors.Add(SiteCode, New List(Of SimpleSalonAPI.SSError))
                            End If
                            RosterErrors(SiteCode).Add(Roster)
                        End If
                    Next

                    ' The saved copy of the shared settings is put back before the next site is
                    ' read.
                    _comodFiles.GarviDex = CloneCloud
                End If
            Next

            dt = New DataTable
            With dt
                .Columns.Add(StringResources2.StringTable.GetMessageText(46654))
                .Columns.Add(CStr(GetIndexedValue(272234)))
                .Columns.Add(StringResources2.StringTable.GetMessageText(670482))
                .Columns.Add(CStr(GetIndexedValue(226426)), GetType(String))
                .Columns.Add(CStr(GetIndexedValue(46634)))
                .Columns.Add(StringResources2.StringTable.GetMessageText(665058))
                .Columns.Add(CStr(GetIndexedValue(67442)))
                .Columns.Add(CStr(GetIndexedValue(670506)))
                .Columns.Add(StringResources2.StringTable.GetMessageText(670530))
            End With

            ' Sites are visited in sorted key order. Only sites with at least one successful fetch
            ' have a key here; sites that only errored do not appear in the table.
            For RI = 0 To RosterList.Keys.Count - 1
                opListSiteName = RosterList.Keys(RI)
                ' A site code not found in PPList gives a negative index and its rosters are
                ' skipped, though its staff list has already been read.
                prog = BridaToSync.RosterSync2.IndexOfSiteCode(PPList, opListSiteName)
                Staff = ExternalInterfaces.BridatoData.ReadStaffForSite(opListSiteName)
                If prog >= 0 Then
                    SI = PPList(prog)
                    opList = RosterList(opListSiteName)
                    For OI = 0 To opList.Count - 1
                        RList = opList(OI)
                        ' Only successful lists add rows.
                        If RList.success Then
                            For RosIdx = 0 To RList.rosters.Count - 1
                                Op_Roster = RList.rosters(RosIdx)
                                opID = Op_Roster.operator_id
                                CompanyID = Op_Roster.company_id
                                RStart = Op_Roster.StrictLocal_time_start
                                REnd = Op_Roster.StrictLocal_time_end

                                ' Both code and name start as the same placeholder text. They keep
                                ' it when the operator has no mapping.
                                OpCode = CStr(GetIndexedValue(670550))
                                OpName = CStr(GetIndexedValue(670550))
                                RDate = RStart.Date

                                ' An empty result from BridaToCode means the company and operator
                                ' pair is unmapped. The mapped code is then used to look up the
                                ' staff display name from this site's staff list.
                                If SI.OperatorMappings.BridaToCode(CStr(CompanyID), CStr(opID)) <> "" Then
                                    OpCode = SI.OperatorMappings.BridaToCode(CStr(CompanyID), CStr(opID))
                                    OpName = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(opListSiteName, Staff, True, False, OpCode, False, False, False, False, "", False, False)
                                End If

                                ' The filter matches on the site's company IDs, the quoted
                                ' operator id and the quoted day. Because of this, several shifts
                                ' for one operator on one day land in one row rather than several.
                                rwSearch = CStr(GetIndexedValue(670572)) & Util.MakeSel(SI.CompanyIDs)
                                rwSearch = rwSearch & CStr(GetIndexedValue(670602)) & Util.Squote(CStr(opID))
                                rwSearch = rwSearch & CStr(GetIndexedValue(670642)) & Util.Squote(RDate.ToString(CStr(GetIndexedValue(12760))))

                                DRs = dt.Select(rwSearch)
                                ' A new row is added only when no row matches. Otherwise the first
                                ' matching row gets the extra shift.
                                If DRs.Length = 0 Then
                                    RImport = dt.NewRow
                                    RImport(StringResources2.StringTable.GetMessageText(46634)) = opListSiteName
                                    RImport(StringResources2.StringTable.GetMessageText(46654)) = SI.SiteName
                                    RImport(CStr(GetIndexedValue(665058))) = BridaToSync.RosterSync2.JoinWithSeparator(SI.CompanyIDs)
                                    RImport(StringResources2.StringTable.GetMessageText(67442)) = OpCode
                                    RImport(CStr(GetIndexedValue(670506))) = opID
                                    RImport(StringResources2.StringTable.GetMessageText(272234)) = OpName
                                    RImport(CStr(GetIndexedValue(670482))) = RDate
                                    RImport(StringResources2.StringTable.GetMessageText(226426)) = ""
                                    dt.Rows.Add(RImport)
                                Else
                                    RImport = DRs(0)
                                End If

                                ' The separator is added only when text is already present. The
                                ' first shift has no leading separator, and a second shift follows
                                ' the first as start–end, separator, start–end.
                                If RImport(StringResources2.StringTable.GetMessageText(597858)) <> "" Then
                                    RImport(CStr(GetIndexedValue(597858))) &= CStr(GetIndexedValue(21468))
                                End If
                                RImport(CStr(GetIndexedValue(597858))) &= RStart.ToString(CStr(GetIndexedValue(670682)))
                                RImport(CStr(GetIndexedValue(597858))) &= CStr(GetIndexedValue(5448)) & REnd.ToString(CStr(GetIndexedValue(670682)))
                            Next
                        End If
                    Next
                    ' The site's list reference is cleared once its rows are built.
                    opList = Nothing
                End If
            Next

            Me.grdExternalRoster.Cols.Fixed = 0

            ' CopyToDataTable throws on an empty set of rows, so the sort copy is made only when
            ' rows exist.
            If dt.Rows.Count > 0 Then
                ' Select with an empty filter and a sort expression returns every row in sorted
                ' order, copied into a new table that replaces dt.
                dt = dt.Select("", CStr(GetIndexedValue(670700))).CopyToDataTable()
            End If

            Me.grdExternalRoster.DataSource = dt

            With Me.grdExternalRoster
                ' The date column gets a display format, and the site code, company, operator code
                ' and id columns are hidden. They stay in the table for lookups but do not show.
                .Cols(StringResources2.StringTable.GetMessageText(670482)).Format = CStr(GetIndexedValue(670762))
                .Cols(CStr(GetIndexedValue(46634))).Visible = False
                .Cols(CStr(GetIndexedValue(665058))).Visible = False
                .Cols(CStr(GetIndexedValue(67442))).Visible = False
                .Cols(CStr(GetIndexedValue(670506))).Visible = False
                .AutoSizeCols()
                ' The tree is drawn in column 0. Subtotal with no aggregate inserts group header
                ' rows for columns 0 and 1 at tree levels 0 and 1. Show(2) expands the tree down
                ' to the data rows.
                .Tree.Column = 0
                .Cols.Frozen = 6
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Free
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Complete
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 0, 0, 0, CStr(GetIndexedValue(90944)))
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.None, 1, 1, 1, StringResources2.StringTable.GetMessageText(90944))
                ' Columns are sized again after the subtotal rows are inserted, since those rows
                ' change the cell contents.
                .AutoSizeCols()
                .Tree.Show(2)
            End With
        End Sub

        ''' <summary>
        ''' The click only calls SaveDomeInfoFirst.
        ''' </summary>
        Private Sub SaveSimpleSalonDome_Click(sender As Object, e As EventArgs)
            SaveDomeInfoFirst()
        End Sub
    End Class
End Namespace
