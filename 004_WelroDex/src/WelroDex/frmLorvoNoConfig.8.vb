' Automatically links staff rows in grdBridaToStaff to rows in grdSSStaff by name and site.
' Operator and company identifiers are copied into the staff row, and the staff code and
' terminated flag are copied back. PerformAutoMatch_1 groups the left-hand rows by site. For each
' unmatched, non-terminated row, it filters the right-hand rows by full name, then optionally by
' Partname on a second pass, and falls back to surname plus first name. Only a single remaining
' candidate is accepted, and each accepted pair is recorded in _pendingMatchRows and _breakRows;
' both grids have redraw suspended during the run and are refreshed and refiltered at the end.
Imports GridRowUtilities
Imports WelroDex.LorvoNo

Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form

#Region "Match Staff Sites"
#Region "Auto Staff Match"

    ''' <summary>
    ''' Runs once or twice over every visible staff row. A row counts as matched once its
    ''' DomeOperatorId is non-empty, so rows matched in the first pass, or already matched when the
    ''' user declines clearing, are skipped.
    ''' </summary>
    Public Sub PerformAutoMatch_1()

        ' Snapshots the visible rows of both grids into lists. All later filtering works on these
        ' lists, so rows hidden at this point never take part.
        Dim linqCo As List(Of C1.Win.C1FlexGrid.Row) = GridRowHelper.CollectVisibleRows(grdBridaToStaff.Rows, grdBridaToStaff.Rows.Fixed, True, True)
        Dim dictSS As List(Of C1.Win.C1FlexGrid.Row) = GridRowHelper.CollectVisibleRows(grdSSStaff.Rows, grdSSStaff.Rows.Fixed, True, True)

        ' Answering No keeps existing matches, and those rows keep their DomeOperatorId and are
        ' skipped below.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Clear the existing staff matches first?", MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
            ClearAllMatches(Nothing, Nothing)
        End If

        ' Redraw is suspended because the loops write many cells; it is restored at the end of the
        ' method.
        grdBridaToStaff.Redraw = False
        grdSSStaff.Redraw = False

        ' The SortedList processes site groups in string key order, while rows within a group keep
        ' their grid order.
        Dim dictSCint As New SortedList(Of String, List(Of C1.Win.C1FlexGrid.Row))

        Dim iEndRow As Integer = linqCo.Count - 1
        For idx As Integer = 0 To iEndRow
            Dim r As C1.Win.C1FlexGrid.Row = linqCo(idx)
            Dim sc As String
            sc = CStr(r(BridaToClasses.StaffDTNames.CentralSiteCode))
            ' Example: a row with CentralSiteCode "" and SiteCode "S1" goes into group "S1", while
            ' a row with CentralSiteCode "C9" goes into group "C9" whatever its SiteCode.
            If sc = "" Then
                sc = r(BridaToClasses.StaffDTNames.SiteCode).ToString()
            End If

            If (dictSCint.ContainsKey(sc) = False) Then
                dictSCint.Add(sc, New List(Of C1.Win.C1FlexGrid.Row))
            End If

            dictSCint(sc).Add(r)
        Next

        Dim dictOD As List(Of C1.Win.C1FlexGrid.Row)
        Dim dictFullNumber As List(Of C1.Win.C1FlexGrid.Row)

        Dim sCentSiteCode As String
        Dim sCentSiteSubCode As String
        Dim dictODCent As List(Of C1.Win.C1FlexGrid.Row)
        Dim dictFullCent As List(Of C1.Win.C1FlexGrid.Row)
        Dim staffDOMEOpCode As String
        Dim sMatchDomeOpCode As String
        Dim staffSTDCode As String
        Dim staffName As String
        Dim sPartName As String
        Dim sMatchField As String
        Dim sSiteObj As String
        Dim sCompanyId As String
        Dim sFirstName As String
        Dim sSurname As String
        Dim sStaffCentSite As String
        Dim sMatchFirstName As String
        Dim bNoCentralSite As Boolean
        Dim bFirstNameMatched As Boolean
        Dim iStaffCnt As Integer
        Dim myStaff As C1.Win.C1FlexGrid.Row

        ' Checking chkMatchPartial gives 2 passes instead of 1. The second pass matches on
        ' Partname after the full-name pass has taken its matches.
        Dim iMatchCntlType As Integer = If(chkMatchPartial.Checked, 2, 1)

        For iMatchCntr As Integer = 1 To iMatchCntlType

            For cIDX As Integer = 0 To dictSCint.Count - 1

                sCentSiteCode = dictSCint.Keys(cIDX)

                For iStaffIndex As Integer = 0 To dictSCint(sCentSiteCode).Count - 1

                    myStaff = dictSCint(sCentSiteCode)(iStaffIndex)

                    ' Only rows with an empty DomeOperatorId that are not terminated are matched.
                    ' Because a match writes DomeOperatorId, each row is assigned at most once
                    ' across both passes.
                    If myStaff(BridaToClasses.StaffDTNames.DomeOperatorId) = "" AndAlso Not myStaff(BridaToClasses.StaffDTNames.Terminated) Then

                        sCentSiteSubCode = CStr(myStaff(BridaToClasses.StaffDTNames.CentralSiteCode))
                        sSiteObj = myStaff(BridaToClasses.StaffDTNames.SiteCode).ToString()
                        sCompanyId = myStaff(BridaToClasses.StaffDTNames.CompanyId).ToString()
                        sFirstName = myStaff(BridaToClasses.StaffDTNames.FirstName).ToString()
                        sSurname = CStr(myStaff(BridaToClasses.StaffDTNames.Surname))
                        staffName = myStaff(BridaToClasses.StaffDTNames.FullName).ToString()
                        sPartName = myStaff(BridaToClasses.StaffDTNames.Partname).ToString()
                        staffSTDCode = CStr(myStaff(BridaToClasses.StaffDTNames.StaffCode))

                        sMatchField = BridaToClasses.StaffDTNames.FullName
                        If iMatchCntr = 2 Then
                            staffName = sPartName
                            sMatchField = BridaToClasses.StaffDTNames.Partname
                        End If

                        ' Candidate right-hand rows are those whose name field equals the staff
                        ' name; on pass 2 the column searched switches to Partname.
                        dictODCent = GridRowHelper.FindRowsByValue(dictSS, sMatchField, staffName, True, False, -1)

                        ' When the staff row has a central site code, the group key equals it, so
                        ' this keeps only candidates from the same central site.
                        If sCentSiteSubCode <> "" Then
                            dictODCent = GridRowHelper.FindRowsByValue(dictODCent, BridaToClasses.StaffDTNames.CentralSiteCode, sCentSiteCode, True, False, -1)
                        End If

                        bNoCentralSite = (sCentSiteSubCode = "")
                        bFirstNameMatched = False

                        ' Applies the site filter and, if nothing survives, tries one
                        ' surname-based fallback. The loop runs at most twice, because after a
                        ' successful fallback either the count is non-zero or bFirstNameMatched is
                        ' set, and both reach Exit Do.
                        Do
                            If bNoCentralSite Then
                                dictODCent = GridRowHelper.FindRowsByValue(dictODCent, BridaToClasses.StaffDTNames.SiteCode, sSiteObj, True, False, -1)
                            Else
                                dictODCent = GridRowHelper.FindRowsByValue(dictODCent, BridaToClasses.StaffDTNames.CentralSiteCode, sCentSiteSubCode, True, False, -1)
                            End If

                            If dictODCent.Count = 0 And Not bFirstNameMatched Then

                                ' The fallback restarts from all right-hand rows with the same
                                ' surname and site. It keeps only rows whose StaffCode is still
                                ' empty, that is, not yet stamped by a match.
                                dictODCent = GridRowHelper.FindRowsByValue(dictSS, BridaToClasses.StaffDTNames.Surname, sSurname, True, False, -1)
                                If bNoCentralSite Then
                                    dictODCent = GridRowHelper.FindRowsByValue(dictODCent, BridaToClasses.StaffDTNames.SiteCode, sSiteObj, True, False, -1)
                                Else
                                    dictODCent = GridRowHelper.FindRowsByValue(dictODCent, BridaToClasses.StaffDTNames.CentralSiteCode, sCentSiteSubCode, True, False, -1)
                                End If
                                dictODCent = GridRowHelper.FindRowsByValue(dictODCent, BridaToClasses.StaffDTNames.StaffCode, "", True, False, -1)

                                dictFullCent = New List(Of C1.Win.C1FlexGrid.Row)
                                iStaffCnt = dictODCent.Count - 1
                                For iNameIdx As Integer = 0 To iStaffCnt
                                    sStaffCentSite = CStr(myStaff(BridaToClasses.StaffDTNames.CentralSiteCode))
                                    sMatchFirstName = dictODCent(iNameIdx)(BridaToClasses.StaffDTNames.FirstName).ToString().ToUpper()
                                    ' First names are compared case-insensitively in either
                                    ' direction, so "JON" and "JONATHAN" match. An empty first
                                    ' name on either side never matches.
                                    If sFirstName <> "" AndAlso sMatchFirstName <> "" AndAlso (sFirstName.ToUpper().Contains(sMatchFirstName) OrElse sMatchFirstName.Contains(sFirstName.ToUpper())) Then
                                        dictFullCent.Add(dictODCent(iNameIdx))
                                    End If
                                Next

                                If dictFullCent.Count > 0 Then
                                    dictODCent = dictFullCent
                                    bFirstNameMatched = True
                                Else
                                    ' Continue For here targets the staff loop, so a staff row
                                    ' whose surname fallback finds no first-name match is left
                                    ' unmatched.
                                    Continue For
                                End If
                            Else
                                Exit Do
                            End If
                        Loop

                        ' A unique candidate is linked: identifiers flow from the right-hand row
                        ' into the staff row, then the staff code and terminated flag flow back
                        ' into the right-hand row.
                        If (dictODCent.Count = 1) Then

                            staffDOMEOpCode = CStr(dictODCent(0)(BridaToClasses.StaffDTNames.DomeOperatorId))
                            myStaff(BridaToClasses.StaffDTNames.DomeOperatorId) = dictODCent(0)(BridaToClasses.StaffDTNames.DomeOperatorId)
                            myStaff(BridaToClasses.StaffDTNames.OperatorId) = dictODCent(0)(BridaToClasses.StaffDTNames.OperatorId)
                            myStaff(BridaToClasses.StaffDTNames.CompanyId) = dictODCent(0)(BridaToClasses.StaffDTNames.CompanyId)

                            updateStaffMapFromGrid(myStaff)
                            dictODCent(0)(BridaToClasses.StaffDTNames.StaffCode) = myStaff(BridaToClasses.StaffDTNames.StaffCode)
                            dictODCent(0)(BridaToClasses.StaffDTNames.Terminated) = myStaff(BridaToClasses.StaffDTNames.Terminated)

                            _pendingMatchRows.Add(myStaff)
                            _breakRows.Add(dictODCent(0))

                            ' With a central site, other right-hand rows that share the matched
                            ' DomeOperatorId and central site and have an empty StaffCode also
                            ' receive the staff code. They do not receive the terminated flag, and
                            ' they are queued in _breakRows.
                            If Not bNoCentralSite Then
                                dictOD = GridRowHelper.FindRowsByValue(GridRowHelper.FindRowsByValue(dictSS, BridaToClasses.StaffDTNames.DomeOperatorId, staffDOMEOpCode, True, False, -1), BridaToClasses.StaffDTNames.StaffCode, "", True, False, -1)
                                dictOD = GridRowHelper.FindRowsByValue(dictOD, BridaToClasses.StaffDTNames.CentralSiteCode, sCentSiteSubCode, True, False, -1)

                                For Each rc As C1.Win.C1FlexGrid.Row In dictOD
                                    rc(BridaToClasses.StaffDTNames.StaffCode) = myStaff(BridaToClasses.StaffDTNames.StaffCode)
                                    _breakRows.Add(rc)
                                Next
                            End If

                        ElseIf (dictODCent.Count > 0) Then

                            ' Several candidates are narrowed to the staff row's own site code. If
                            ' none or more than one remain, the row stays unmatched.
                            dictODCent = GridRowHelper.FindRowsByValue(dictODCent, BridaToClasses.StaffDTNames.SiteCode, sSiteObj, True, False, -1)

                            If (dictODCent.Count = 1) Then

                                sMatchDomeOpCode = dictODCent(0)(BridaToClasses.StaffDTNames.DomeOperatorId).ToString()
                                myStaff(BridaToClasses.StaffDTNames.DomeOperatorId) = dictODCent(0)(BridaToClasses.StaffDTNames.DomeOperatorId)
                                myStaff(BridaToClasses.StaffDTNames.OperatorId) = dictODCent(0)(BridaToClasses.StaffDTNames.OperatorId)
                                myStaff(BridaToClasses.StaffDTNames.CompanyId) = dictODCent(0)(BridaToClasses.StaffDTNames.CompanyId)

                                updateStaffMapFromGrid(myStaff)
                                dictODCent(0)(BridaToClasses.StaffDTNames.StaffCode) = myStaff(BridaToClasses.StaffDTNames.StaffCode)
                                dictODCent(0)(BridaToClasses.StaffDTNames.Terminated) = myStaff(BridaToClasses.StaffDTNames.Terminated)

                                ' Unlike the central-site branch, these sibling rows are selected
                                ' only by DomeOperatorId and empty StaffCode, with no site limit.
                                ' They receive both the staff code and the terminated flag.
                                dictFullNumber = GridRowHelper.FindRowsByValue(GridRowHelper.FindRowsByValue(dictSS, BridaToClasses.StaffDTNames.DomeOperatorId, sMatchDomeOpCode, True, False, -1), BridaToClasses.StaffDTNames.StaffCode, "", True, False, -1)

                                _pendingMatchRows.Add(myStaff)
                                _breakRows.Add(dictODCent(0))

                                For Each tt As C1.Win.C1FlexGrid.Row In dictFullNumber
                                    tt(BridaToClasses.StaffDTNames.StaffCode) = myStaff(BridaToClasses.StaffDTNames.StaffCode)
                                    tt(BridaToClasses.StaffDTNames.Terminated) = myStaff(BridaToClasses.StaffDTNames.Terminated)
                                    _breakRows.Add(tt)
                                Next
                            End If

                        End If

                    End If

                Next

            Next

        Next

        ' Both grids are scrolled back to row 1 before redraw resumes, and the staff filters are
        ' then reapplied so the new matches are reflected.
        grdBridaToStaff.TopRow = 1
        grdSSStaff.TopRow = 1
        grdBridaToStaff.Redraw = True
        grdSSStaff.Redraw = True

        ApplyStaffGridFiltering()

    End Sub
#End Region

#End Region


End Class
End Namespace
