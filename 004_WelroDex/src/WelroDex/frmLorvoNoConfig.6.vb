' Automatically links staff rows in the BridaTo grid to rows in the SS staff grid by matching
' names within the same companies. It then writes the linked operator id and staff code into both
' grids. PerformAutoMatch reads only the visible rows of grdBridaToStaff and grdSSStaff, so the
' grid filters in force decide which staff take part. Matching runs on full names first and, when
' chkMatchPartial is ticked, again on part names, with a first-name comparison breaking ties. Each
' link is written straight into the grid rows, so later rows and the second pass see earlier
' links. ApplyStaffGridFiltering is called at the end to refresh the filtered view.
Imports WelroDex.LorvoNo.BridaToClasses
Imports SolriNia.SolriNia
Imports Renci.SshNet
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Math
Imports C1.C1Pdf
Imports System.Drawing.StringFormat
Imports System.Text.RegularExpressions
Imports C1.Win.C1FlexGrid
Imports GridRowUtilities
Imports MessageDialogs

Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits System.Windows.Forms.Form


    Public Sub PerformAutoMatch()

        ' Both lists hold the grid rows themselves, so assigning cells on them below updates the
        ' grids directly. Rows hidden by the current filter are left out of matching.
        Dim BridaToStaff As List(Of Row) = GridRowHelper.CollectVisibleRows(grdBridaToStaff.Rows, grdBridaToStaff.Rows.Fixed, True, True)
        Dim SilkStaff As List(Of Row) = GridRowHelper.CollectVisibleRows(grdSSStaff.Rows, grdSSStaff.Rows.Fixed, True, True)

        ' Answering Yes clears existing matches first, so rows are matched afresh. Answering No
        ' keeps earlier links, and rows that already carry a DomeOperatorId are skipped below.
        If MessageBoxCompat.ShowMessage(Me, CStr(GetResourceString(665406)), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
            ClearAllMatches(Nothing, Nothing)
        End If

        ' Repainting is suspended while many cells are written, and is restored at the end of the
        ' method.
        grdBridaToStaff.Redraw = False
        grdSSStaff.Redraw = False

        Dim StaffUtils As New Utils()

        ' Pass 1 matches on FullName. Pass 2 runs only when partial matching is ticked, and
        ' retries the still-unlinked rows on Partname.
        Dim MaxPass As Integer = If(chkMatchPartial.Checked, 2, 1)

        For Pass As Integer = 1 To MaxPass
            For i As Integer = 0 To BridaToStaff.Count - 1
                Dim CurrStaffRow As Row = BridaToStaff(i)
                Dim SiteCode As String = CStr(CurrStaffRow(StaffDTNames.SiteCode))
                Dim CurStaffCode As String = CStr(CurrStaffRow(StaffDTNames.StaffCode))
                Dim CompanyIds As String = CStr(CurrStaffRow(StaffDTNames.CompanyId))
                Dim DomeOperatorId As String = CStr(CurrStaffRow(StaffDTNames.DomeOperatorId))
                Dim OperatorId As String = CStr(CurrStaffRow(StaffDTNames.OperatorId))
                Dim Terminated As Boolean = CBool(CurrStaffRow(StaffDTNames.Terminated))
                Dim Surname As String = CStr(CurrStaffRow(StaffDTNames.Surname))
                Dim FirstName As String = CStr(CurrStaffRow(StaffDTNames.FirstName))
                Dim FullName As String = CStr(CurrStaffRow(StaffDTNames.FullName))
                Dim PartName As String = CStr(CurrStaffRow(StaffDTNames.Partname))
                ' Looked up for every row. It supplies the central site code and joint-venture
                ' flag used when stamping the staff code onto the same operator's other company
                ' rows.
                Dim CurrSite As WelroDex.LorvoNo.BridaToClasses.clSimpleSalonSiteMappings.clSiteMapping = mSilkConfig.SiteMappings(SiteCode)

                ' Terminated staff are not matched, and neither are rows that already have an
                ' operator id, including rows linked earlier in this loop or in pass 1.
                If DomeOperatorId = "" Then
                    If Not Terminated Then
                        Dim SalonStaff As List(Of Row) = New List(Of Row)
                        ' CompanyId may hold several comma-separated ids, e.g. "3,7"; SS staff
                        ' from each listed company are pooled as candidates.
                        Dim CompanyIdList As List(Of String) = CompanyIds.Split(New Char() {","c}).ToList

                        For CompanyIdx As Integer = 0 To CompanyIdList.Count - 1
                            Dim CompanyId As String = CompanyIdList(CompanyIdx)
                            Dim CompanyStaff As List(Of Row) = GridRowHelper.FindRowsByValue(SilkStaff, StaffDTNames.CompanyId, CompanyId, True, True, -1)
                            If CompanyStaff.Count > 0 Then
                                SalonStaff.AddRange(CompanyStaff)
                            End If
                        Next

                        ' Candidates are narrowed by their StaffCode compared with an empty
                        ' string. The filter is applied anew on each pass, so it sees codes
                        ' written earlier in the run.
                        SalonStaff = GridRowHelper.FindRowsByValue(SalonStaff, StaffDTNames.StaffCode, "", True, False, -1)

                        If SalonStaff.Count <> 0 Then
                            Dim WorkingSalonStaff As List(Of Row) = New List(Of Row)
                            ' Surname matches are kept apart as the pool for the first-name
                            ' tie-break below.
                            Dim SurnameSalonStaff As List(Of Row) = GridRowHelper.FindRowsByValue(SalonStaff, StaffDTNames.Surname, Surname, True, False, -1)

                            If Pass = 1 Then
                                WorkingSalonStaff = GridRowHelper.FindRowsByValue(SalonStaff, StaffDTNames.FullName, FullName, True, False, -1)
                            Else
                                WorkingSalonStaff = GridRowHelper.FindRowsByValue(SalonStaff, StaffDTNames.Partname, PartName, True, False, -1)
                            End If

                            If WorkingSalonStaff.Count <> 0 OrElse SurnameSalonStaff.Count <> 0 Then
                                ' The tie-break runs when the name lookup finds more than one row,
                                ' or on pass 1 when no full name matched but surnames did. On pass
                                ' 2 a part-name miss is left unlinked.
                                If WorkingSalonStaff.Count > 1 OrElse (WorkingSalonStaff.Count = 0 AndAlso SurnameSalonStaff.Count > 0 AndAlso Pass = 1) Then

                                    'CHECK TO SEE IF THE STAFF NAME IS A MATCH
                                    Dim MatchedSalonStaff As List(Of Row) = New List(Of Row)
                                    ' AvailableSalonStaff is the same list as SurnameSalonStaff
                                    ' and is only read here.
                                    Dim AvailableSalonStaff As List(Of Row) = SurnameSalonStaff

                                    For StaffIdx As Integer = 0 To AvailableSalonStaff.Count - 1
                                        Dim SalonFirstName As String = CStr(AvailableSalonStaff(StaffIdx)(StaffDTNames.FirstName))

                                        ' Both first names are uppercased and normalised with the
                                        ' same replacements so they split on one separator. Only
                                        ' parts of three or more characters take part in the
                                        ' comparison.
                                        Dim BosName As String = FirstName.ToString.ToUpper.Replace(StringTable.StringTable.GetMessageText(25248), CStr(GetResourceString(4832)))
                                        Dim SalonName As String = SalonFirstName.ToString.ToUpper.Replace(CStr(GetResourceString(25248)), CStr(GetResourceString(4832)))
                                        BosName = Regex.Replace(BosName, CStr(GetResourceString(665484)), StringTable.StringTable.GetMessageText(4832))
                                        SalonName = Regex.Replace(SalonName, CStr(GetResourceString(665484)), StringTable.StringTable.GetMessageText(4832))

                                        Dim BosNameParts As List(Of String) = BosName.Split(New String() {CStr(GetResourceString(4832))}, StringSplitOptions.RemoveEmptyEntries).ToList
                                        Dim SalonNameParts As List(Of String) = SalonName.Split(New String() {StringTable.StringTable.GetMessageText(4832)}, StringSplitOptions.RemoveEmptyEntries).ToList

                                        ' An exact match of a name part in either direction marks
                                        ' the candidate, e.g. BosName parts {ANNE, MARIE} and
                                        ' salon parts {MARIE} match on MARIE.
                                        For PartIdx As Integer = 0 To BosNameParts.Count - 1
                                            Dim BosPart As String = BosNameParts(PartIdx).Trim
                                            If Len(BosPart) > 2 Then
                                                If SalonNameParts.Contains(BosPart) Then
                                                    If Not MatchedSalonStaff.Contains(AvailableSalonStaff(StaffIdx)) Then
                                                        MatchedSalonStaff.Add(AvailableSalonStaff(StaffIdx))
                                                    End If
                                                End If
                                            End If
                                        Next

                                        For PartIdx As Integer = 0 To SalonNameParts.Count - 1
                                            Dim SalonPart As String = SalonNameParts(PartIdx).Trim
                                            If Len(SalonPart) > 2 Then
                                                If BosNameParts.Contains(SalonPart) Then
                                                    If Not MatchedSalonStaff.Contains(AvailableSalonStaff(StaffIdx)) Then
                                                        MatchedSalonStaff.Add(AvailableSalonStaff(StaffIdx))
                                                    End If
                                                End If
                                            End If
                                        Next

                                        ' Prefix matching is a fallback that runs only while no
                                        ' candidate has matched so far, so once any candidate
                                        ' matched exactly, later candidates are checked on exact
                                        ' parts only. For example, CHRIS is a prefix of CHRISTINE.
                                        If MatchedSalonStaff.Count = 0 Then
                                            For PartIdx As Integer = 0 To BosNameParts.Count - 1
                                                Dim BosPart As String = BosNameParts(PartIdx).Trim()
                                                If Len(BosPart) > 2 Then
                                                    For SalonPartIdx As Integer = 0 To SalonNameParts.Count - 1
                                                        If SalonNameParts(SalonPartIdx).StartsWith(BosPart) Then
                                                            If Not MatchedSalonStaff.Contains(AvailableSalonStaff(StaffIdx)) Then
                                                                MatchedSalonStaff.Add(AvailableSalonStaff(StaffIdx))
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Next

                                            For SalonPartIdx As Integer = 0 To SalonNameParts.Count - 1
                                                Dim SalonPart As String = SalonNameParts(SalonPartIdx).Trim
                                                If Len(SalonPart) > 2 Then
                                                    For PartIdx As Integer = 0 To BosNameParts.Count - 1
                                                        If BosNameParts(PartIdx).StartsWith(SalonPart) Then
                                                            If Not MatchedSalonStaff.Contains(AvailableSalonStaff(StaffIdx)) Then
                                                                MatchedSalonStaff.Add(AvailableSalonStaff(StaffIdx))
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        End If

                                        ' WorkingSalonStaff becomes the very MatchedSalonStaff
                                        ' list, not a copy. If a later candidate also matches,
                                        ' that list grows to two, WorkingSalonStaff.Count becomes
                                        ' 2 and no link is made. With no match at all,
                                        ' WorkingSalonStaff keeps its earlier contents.
                                        If MatchedSalonStaff.Count = 1 Then
                                            WorkingSalonStaff = MatchedSalonStaff
                                        End If
                                    Next
                                End If

                                ' Only a single candidate is linked. The BridaTo row takes the SS
                                ' row's operator id, and the SS row takes the BridaTo staff code.
                                If WorkingSalonStaff.Count = 1 Then
                                    CurrStaffRow(StaffDTNames.DomeOperatorId) = WorkingSalonStaff(0)(StaffDTNames.DomeOperatorId)
                                    ' The local copy is refreshed because the lookups below search
                                    ' by the newly assigned operator id.
                                    DomeOperatorId = CStr(CurrStaffRow(StaffDTNames.DomeOperatorId))
                                    WorkingSalonStaff(0)(StaffDTNames.StaffCode) = CurrStaffRow(StaffDTNames.StaffCode)

                                    Dim SiteCompanyIdList As List(Of String) = CompanyIds.Split(New Char() {","c}).ToList

                                    ' The same operator can appear under other companies. Those
                                    ' rows, filtered by StaffCode against an empty string, are
                                    ' considered for the same staff code.
                                    Dim SameOperatorStaff As List(Of Row) = GridRowHelper.FindRowsByValue(SilkStaff, StaffDTNames.DomeOperatorId, DomeOperatorId, True, True, -1)
                                    SameOperatorStaff = GridRowHelper.FindRowsByValue(SameOperatorStaff, StaffDTNames.StaffCode, "", True, True, -1)

                                    For OpIdx As Integer = 0 To SameOperatorStaff.Count - 1
                                        Dim OpCompanyId As String = CStr(SameOperatorStaff(OpIdx)(StaffDTNames.CompanyId))
                                        Dim OpSite As WelroDex.LorvoNo.BridaToClasses.clSimpleSalonSiteMappings.clSiteMapping = mSilkConfig.SiteMappings.ByCompanyIDMapping(OpCompanyId)

                                        ' A company id with no site mapping only pauses an
                                        ' attached debugger and leaves that row unchanged. The
                                        ' code is copied only when neither site is a joint venture
                                        ' and both share a central site code.
                                        If OpSite Is Nothing Then
                                            If Debugger.IsAttached Then Debugger.Break()
                                        ElseIf Not OpSite.IsJV() AndAlso Not CurrSite.IsJV() AndAlso OpSite.CentralSiteCode = CurrSite.CentralSiteCode Then
                                            SameOperatorStaff(OpIdx)(StaffDTNames.StaffCode) = CurrStaffRow(StaffDTNames.StaffCode)
                                        End If
                                    Next

                                    ' BridaTo rows sharing this staff code, filtered by
                                    ' DomeOperatorId against an empty string, receive the same
                                    ' operator id. When the loop reaches them later, the check at
                                    ' its top skips them.
                                    Dim SameCodeStaff As List(Of Row) = GridRowHelper.FindRowsByValue(BridaToStaff, StaffDTNames.StaffCode, CurStaffCode, True, True, -1)
                                    SameCodeStaff = GridRowHelper.FindRowsByValue(SameCodeStaff, StaffDTNames.DomeOperatorId, "", True, False, -1)

                                    For CodeIdx As Integer = 0 To SameCodeStaff.Count - 1
                                        SameCodeStaff(CodeIdx)(StaffDTNames.DomeOperatorId) = DomeOperatorId
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next

        ' Both grids scroll back to their first data row before repainting resumes. The staff
        ' filters are then reapplied so the view reflects the new links.
        grdBridaToStaff.TopRow = 1
        grdSSStaff.TopRow = 1
        grdBridaToStaff.Redraw = True
        grdSSStaff.Redraw = True

        ApplyStaffGridFiltering()

    End Sub


End Class
End Namespace
