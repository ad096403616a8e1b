' Auto-matches staff rows in grdBridaToStaff to rows in grdSSStaff by name and site.
' PerformAutoMatch_2 groups the visible left-grid rows by a site key. For each unmatched,
' non-terminated row it tries a name match, then a surname plus first-name fallback. On a single
' hit it copies operator and company ids onto the left row and writes the staff code back onto the
' right row. Changed rows are recorded in _pendingMatchRows and _breakRows, and
' ApplyStaffGridFiltering runs after the grids redraw.
Imports WelroDex.LorvoNo.BridaToClasses

Imports WelroDex.BridaToStaffRosters
Imports WelroDex.BridaToStaffRosters.BridaToStaffRosterClasses
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Report
Imports GridRowUtilities


Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Takes no arguments and works only on grid cells and the form's match lists. Each left row
    ''' can receive at most one match per pass, and only when the candidate search narrows to
    ''' exactly one right-grid row.
    ''' </summary>
    Public Sub PerformAutoMatch_2()

        ' Both row lists are built before the optional clear below, so later searches run over
        ' these lists rather than re-reading the grids.
        Dim WLStaffRows As List(Of Row) = GridRowHelper.CollectVisibleRows(grdBridaToStaff.Rows, grdBridaToStaff.Rows.Fixed, True, True)
        Dim SSStaffRows As List(Of Row) = GridRowHelper.CollectVisibleRows(grdSSStaff.Rows, grdSSStaff.Rows.Fixed, True, True)

        ' Answering Yes clears existing matches first. Answering No keeps them, and rows that
        ' already hold a DomeOperatorId are then skipped by the check further down.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(665406), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
            ClearAllMatches(Nothing, Nothing)
        End If

        ' Redraw stays off while many cells are written and is switched back on after the loops.
        grdBridaToStaff.Redraw = False
        grdSSStaff.Redraw = False

        ' A SortedList is used, so sites are processed in ascending key order.
        Dim WkSiteCodes As New SortedList(Of String, List(Of Row))
        Dim StaffRow As Row
        Dim SiteCode As String

        For rownum As Integer = 0 To WLStaffRows.Count - 1

            StaffRow = WLStaffRows(rownum)
            SiteCode = CStr(StaffRow(StaffDTNames.CentralSiteCode))
            ' The group key falls back to SiteCode when CentralSiteCode equals resource string
            ' 645900. For example, a row with CentralSiteCode "C1" goes under "C1", while a row
            ' carrying the 645900 text goes under its own SiteCode, such as "S7".
            If SiteCode = GetResourceString(645900) Then
                SiteCode = CStr(StaffRow(StaffDTNames.SiteCode))
            End If

            If Not WkSiteCodes.ContainsKey(SiteCode) Then
                WkSiteCodes.Add(SiteCode, New List(Of Row))
            End If
            WkSiteCodes(SiteCode).Add(StaffRow)

        Next

        ' With chkMatchPartial checked there are two passes: pass 1 searches on FullName and pass
        ' 2 on Partname. Otherwise only the full-name pass runs.
        Dim MatchPasses As Integer = If(chkMatchPartial.Checked, 2, 1)

        For FirstProcess As Integer = 1 To MatchPasses

            For siteIdx As Integer = 0 To WkSiteCodes.Count - 1

                Dim SSStaffSiteCode As String = WkSiteCodes.Keys(siteIdx)

                For staffIdx As Integer = 0 To WkSiteCodes(SSStaffSiteCode).Count - 1

                    Dim vWOStaffRow As Row = WkSiteCodes(SSStaffSiteCode)(staffIdx)

                    ' Rows matched in pass 1 now hold a DomeOperatorId, so pass 2 only retries the
                    ' rows that are still unmatched.
                    If vWOStaffRow(StaffDTNames.DomeOperatorId) = "" AndAlso Not vWOStaffRow(StaffDTNames.Terminated) Then

                        Dim WOCentralSiteCode As String = CStr(vWOStaffRow(StaffDTNames.CentralSiteCode))
                        Dim WOSiteCode As String = CStr(vWOStaffRow(StaffDTNames.SiteCode))
                        Dim WOFirstName As String = CStr(vWOStaffRow(StaffDTNames.FirstName))
                        Dim AWOSurname As String = CStr(vWOStaffRow(StaffDTNames.Surname))
                        Dim WOdata As String = CStr(vWOStaffRow(StaffDTNames.FullName))
                        Dim WOPartname As String = CStr(vWOStaffRow(StaffDTNames.Partname))
                        Dim AWOStaffCode As String = CStr(vWOStaffRow(StaffDTNames.StaffCode))

                        Dim SearchValue As String = WOdata
                        Dim SurnameCheck As String = StaffDTNames.FullName
                        If FirstProcess = 2 Then
                            SearchValue = WOPartname
                            SurnameCheck = StaffDTNames.Partname
                        End If

                        ' Candidates are right-grid rows whose name column (FullName or Partname,
                        ' chosen by pass) equals this row's value.
                        Dim vAWOStaffRows As List(Of Row) = GridRowHelper.FindRowsByValue(SSStaffRows, SurnameCheck, SearchValue, True, False, -1)
                        If WOCentralSiteCode <> GetResourceString(645900) Then
                            vAWOStaffRows = GridRowHelper.FindRowsByValue(vAWOStaffRows, StaffDTNames.CentralSiteCode, SSStaffSiteCode, True, False, -1)
                        End If

                        ' This flag decides whether candidates are narrowed on SiteCode or on
                        ' CentralSiteCode, here and in the fallback below.
                        Dim UseSiteCode As Boolean = (WOCentralSiteCode = StringTable.StringTable.GetMessageText(645900))
                        Dim FirstNameMatched As Boolean = False

' Reached at most twice per row: once directly, and once more after the first-name fallback
' succeeds.
FilterBySite:
                        If UseSiteCode Then
                            vAWOStaffRows = GridRowHelper.FindRowsByValue(vAWOStaffRows, StaffDTNames.SiteCode, WOSiteCode, True, False, -1)
                        Else
                            vAWOStaffRows = GridRowHelper.FindRowsByValue(vAWOStaffRows, StaffDTNames.CentralSiteCode, WOCentralSiteCode, True, False, -1)
                        End If

                        ' If no name match survives the site filter, candidates are rebuilt from
                        ' all right-grid rows by surname. They are re-filtered by site and by
                        ' StaffCode against an empty value, and then kept only if the first names
                        ' overlap.
                        If vAWOStaffRows.Count = 0 And Not FirstNameMatched Then

                            vAWOStaffRows = GridRowHelper.FindRowsByValue(SSStaffRows, StaffDTNames.Surname, AWOSurname, True, False, -1)
                            If UseSiteCode Then
                                vAWOStaffRows = GridRowHelper.FindRowsByValue(vAWOStaffRows, StaffDTNames.SiteCode, WOSiteCode, True, False, -1)
                            Else
                                vAWOStaffRows = GridRowHelper.FindRowsByValue(vAWOStaffRows, StaffDTNames.CentralSiteCode, WOCentralSiteCode, True, False, -1)
                            End If
                            vAWOStaffRows = GridRowHelper.FindRowsByValue(vAWOStaffRows, StaffDTNames.StaffCode, "", True, False, -1)

                            Dim wkF1Rows As New List(Of Row)
                            For matchIdx As Integer = 0 To vAWOStaffRows.Count - 1
                                Dim AWOFirstName As String = UCase(vAWOStaffRows(matchIdx)(StaffDTNames.FirstName).ToString())
                                ' First names match case-insensitively if either contains the
                                ' other, e.g. "JO" and "JOHN". An empty first name matches none.
                                If WOFirstName <> "" AndAlso AWOFirstName <> "" AndAlso (WOFirstName.ToUpper().Contains(AWOFirstName) OrElse AWOFirstName.Contains(UCase(WOFirstName))) Then
                                    wkF1Rows.Add(vAWOStaffRows(matchIdx))
                                End If
                            Next

                            ' Jumping back re-runs the site filter and the count checks on the
                            ' first-name matches. FirstNameMatched stops a second fallback, so the
                            ' loop ends. If no first name overlaps, the row stays unmatched.
                            If wkF1Rows.Count > 0 Then
                                vAWOStaffRows = wkF1Rows
                                FirstNameMatched = True
                                GoTo FilterBySite
                            End If

                        ElseIf vAWOStaffRows.Count = 1 Then

                            ' Exactly one candidate: its operator and company ids are copied onto
                            ' the left row, and updateStaffMapFromGrid is told of the change.
                            vWOStaffRow(StaffDTNames.DomeOperatorId) = vAWOStaffRows(0)(StaffDTNames.DomeOperatorId)
                            vWOStaffRow(StaffDTNames.OperatorId) = vAWOStaffRows(0)(StaffDTNames.OperatorId)
                            vWOStaffRow(StaffDTNames.CompanyId) = vAWOStaffRows(0)(StaffDTNames.CompanyId)
                            updateStaffMapFromGrid(vWOStaffRow)

                            Dim WODomeOperatorId As String = CStr(vWOStaffRow(StaffDTNames.DomeOperatorId))
                            ' Other left rows with the same staff code, filtered on DomeCompanyId
                            ' against an empty value, receive the same DomeOperatorId so they stay
                            ' consistent with this match.
                            Dim vSameStaffRows As List(Of Row) = GridRowHelper.FindRowsByValue(WLStaffRows, StaffDTNames.StaffCode, AWOStaffCode, True, True, -1)
                            vSameStaffRows = GridRowHelper.FindRowsByValue(vSameStaffRows, StaffDTNames.DomeCompanyId, "", True, True, -1)
                            For Each vSameStaffRow As Row In vSameStaffRows
                                vSameStaffRow(StaffDTNames.DomeOperatorId) = WODomeOperatorId
                                updateStaffMapFromGrid(vSameStaffRow)
                            Next

                            ' The right row takes the left row's staff code and terminated flag,
                            ' linking the pair in both directions.
                            vAWOStaffRows(0)(StaffDTNames.StaffCode) = vWOStaffRow(StaffDTNames.StaffCode)
                            vAWOStaffRows(0)(StaffDTNames.Terminated) = vWOStaffRow(StaffDTNames.Terminated)
                            ' The left row goes to _pendingMatchRows. The right row, plus any
                            ' extra site rows below, go to _breakRows.
                            _pendingMatchRows.Add(vWOStaffRow)
                            _breakRows.Add(vAWOStaffRows(0))

                            ' For a central-site match, other right rows with the same
                            ' DomeOperatorId, an empty StaffCode and the same central site also
                            ' receive this staff code.
                            If Not UseSiteCode Then
                                Dim vOtherSiteRows As List(Of Row) = GridRowHelper.FindRowsByValue(GridRowHelper.FindRowsByValue(SSStaffRows, StaffDTNames.DomeOperatorId, WODomeOperatorId, True, False, -1), StaffDTNames.StaffCode, "", True, False, -1)
                                vOtherSiteRows = GridRowHelper.FindRowsByValue(vOtherSiteRows, StaffDTNames.CentralSiteCode, WOCentralSiteCode, True, False, -1)
                                For Each vOtherSiteRow As Row In vOtherSiteRows
                                    vOtherSiteRow(StaffDTNames.StaffCode) = vWOStaffRow(StaffDTNames.StaffCode)
                                    _breakRows.Add(vOtherSiteRow)
                                Next
                            End If

                        ElseIf vAWOStaffRows.Count > 0 Then

                            ' Several candidates are narrowed by the left row's own SiteCode.
                            ' Unless exactly one remains, the row is left unmatched.
                            vAWOStaffRows = GridRowHelper.FindRowsByValue(vAWOStaffRows, StaffDTNames.SiteCode, WOSiteCode, True, False, -1)

                            If vAWOStaffRows.Count = 1 Then
                                Dim AWODomeOperatorId As String = CStr(vAWOStaffRows(0)(StaffDTNames.DomeOperatorId))
                                vWOStaffRow(StaffDTNames.DomeOperatorId) = vAWOStaffRows(0)(StaffDTNames.DomeOperatorId)
                                vWOStaffRow(StaffDTNames.OperatorId) = vAWOStaffRows(0)(StaffDTNames.OperatorId)
                                vWOStaffRow(StaffDTNames.CompanyId) = vAWOStaffRows(0)(StaffDTNames.CompanyId)
                                updateStaffMapFromGrid(vWOStaffRow)

                                vAWOStaffRows(0)(StaffDTNames.StaffCode) = vWOStaffRow(StaffDTNames.StaffCode)
                                vAWOStaffRows(0)(StaffDTNames.Terminated) = vWOStaffRow(StaffDTNames.Terminated)

                                ' Unlike the unique-match branch, these extra rows are not
                                ' filtered by central site. They take both the staff code and the
                                ' terminated flag, and no other left rows are updated.
                                Dim vOtherSiteRows As List(Of Row) = GridRowHelper.FindRowsByValue(GridRowHelper.FindRowsByValue(SSStaffRows, StaffDTNames.DomeOperatorId, AWODomeOperatorId, True, False, -1), StaffDTNames.StaffCode, "", True, False, -1)
                                _pendingMatchRows.Add(vWOStaffRow)
                                _breakRows.Add(vAWOStaffRows(0))

                                For Each vOtherSiteRow As Row In vOtherSiteRows
                                    vOtherSiteRow(StaffDTNames.StaffCode) = vWOStaffRow(StaffDTNames.StaffCode)
                                    vOtherSiteRow(StaffDTNames.Terminated) = vWOStaffRow(StaffDTNames.Terminated)
                                    _breakRows.Add(vOtherSiteRow)
                                Next
                            End If

                        End If

                    End If

                Next

            Next

        Next

        ' Both grids scroll back to the first data row before redraw resumes.
        grdBridaToStaff.TopRow = 1
        grdSSStaff.TopRow = 1
        grdBridaToStaff.Redraw = True
        grdSSStaff.Redraw = True

        ' Filtering is reapplied after matching, since the loops changed the cells the filter may
        ' use.
        ApplyStaffGridFiltering()

    End Sub

End Class
End Namespace
