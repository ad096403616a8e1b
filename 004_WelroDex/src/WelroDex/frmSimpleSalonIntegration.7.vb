' Pairs local staff rows with rows in the external salon staff grid for the form's staff-mapping
' step. LoadStaffGrids chooses which sites to load and fills both grids through
' StaffListsMatching. It also hands over the operator search object that ApplyStaffMatches later
' queries. ApplyStaffMatches can first wipe earlier pairings through ClearAllMatches, then writes
' new ones into both grids as separator-joined code lists and re-runs the row filter. The grids
' must be loaded before matching, because matching reads columns and search data that the load
' supplies.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports System.Security
Imports System.Security.Cryptography
Imports WelroDex.ReportWriterPrintSet
Imports System.ServiceModel
Imports Renci.SshNet.Compression
Imports WelroDex.ExtIntegrationMatching

Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Operator search data passed to StaffListsMatching.LoadInfo when the grids load and queried
    ''' by ApplyStaffMatches, so matching relies on a prior load.
    ''' </summary>
    Private _opsSearchItems As StaffSearch

    ''' <summary>
    ''' Column visibility is the negation of chkUseDomeCred(False). The method returns early when
    ''' the mappings grid has no rows or lacks the site code column, so the credential columns are
    ''' only touched once the grid has its layout.
    ''' </summary>
    Private Sub RefreshCredentialColumns(sender As Object, e As EventArgs)
        With grdExtIntSiteMappings
            If .Rows.Count = 0 Then
                Exit Sub
            End If
            If .Cols.IndexOf(_siteMapping.col_Name_SITECODE) < 0 Then
                Exit Sub
            End If
            .Cols(_siteMapping.col_Name_SSUSERNAME).Visible = Not chkUseDomeCred(False)
            .Cols(_siteMapping.col_Name_SSPASSWORD).Visible = Not chkUseDomeCred(False)
        End With
    End Sub

    Private Sub ResetStaffRows(sender As Object, e As EventArgs)
        ' Unbinding and then setting Rows.Count to 1 leaves each grid with only row 0, which the
        ' loops elsewhere treat as the header by starting at row 1.
        Me.grdBridaToStaff.DataSource = Nothing
        Me.grdExtIntStaff.DataSource = Nothing
        Me.grdBridaToStaff.Rows.Count = 1
        Me.grdExtIntStaff.Rows.Count = 1
    End Sub

    ''' <summary>
    ''' ForceLoad is passed through to StaffListsMatching.LoadInfo unchanged.
    ''' </summary>
    Public Sub LoadStaffGrids(ForceLoad As Boolean)
        Dim ThisSiteCode As String
        ThisSiteCode = cboStaffMappingSiteList.SelectedValue
        Dim SiteInfo As Object = New SimpleSalonAPI.SimpleSalonSiteInfo(ThisSiteCode)
        Dim Sites = BridaToSync.RosterSync2.LoadSiteInfos(Me.AccessibleSites, False, False)
        Dim MasterSiteCode As String = BridaToSync.RosterSync2.FindMasterSite(Sites).SiteCode

        Me.pbLoad.Visible = True

        Me.grdBridaToStaff.DataSource = Nothing
        Me.grdExtIntStaff.DataSource = Nothing
        Me.grdBridaToStaff.Rows.Count = 1
        Me.grdExtIntStaff.Rows.Count = 1

        Dim S As New List(Of SimpleSalonAPI.SimpleSalonSiteInfo)

        ' When the selected site is the master site, every accessible site is loaded. Otherwise
        ' only the master site and the selected one are loaded: with sites M (master), X and Y and
        ' X selected, S holds M and X.
        If MasterSiteCode = ThisSiteCode Then
            S = Sites
        Else
            For i = 0 To Sites.Count - 1
                If Sites(i).IsMasterSite OrElse Sites(i).SiteCode = ThisSiteCode Then
                    S.Add(Sites(i))
                End If
            Next
        End If

        ' Using disposes the overlay even if LoadInfo throws, but pbLoad is hidden only after a
        ' normal return.
        Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            StaffListsMatching.LoadInfo(Me.grdBridaToStaff, Me.grdExtIntStaff, _comodFiles.GarviDex, _comodFiles.Access, S, _staffSearch, _opsSearchItems, ForceLoad)
        End Using
        Me.pbLoad.Visible = False
    End Sub

    Private Sub ReloadStaffGrids(sender As Object, e As EventArgs) Handles btnLoadStaffGrids.Click
        LoadStaffGrids(True)
        ' Saving is enabled only after an explicit forced reload.
        btnSaveMatches.Enabled = True
    End Sub

    ''' <summary>
    ''' Row 0 is skipped as the header. Node rows keep their values, and data rows lose their match
    ''' codes and existing-match flag so ApplyStaffMatches will rematch them. Every row is made
    ''' visible again, undoing any filtering.
    ''' </summary>
    Public Sub ClearAllMatches()
        Dim gridRow As Row
        Dim ThisRow As Row

        For t = 1 To grdBridaToStaff.Rows.Count - 1
            ThisRow = Me.grdBridaToStaff.Rows(t)
            If Not ThisRow.IsNode Then
                ThisRow(StaffListsMatching.col_Name_OperatorId) = ""
                ThisRow(StaffListsMatching.col_Name_ExistingMatch) = False
            End If
            ThisRow.Visible = True
        Next

        For i = 1 To Me.grdExtIntStaff.Rows.Count - 1
            gridRow = Me.grdExtIntStaff.Rows(i)
            If Not gridRow.IsNode Then
                gridRow(StaffListsMatching.col_Name_STAFFCODE) = ""
                gridRow(StaffListsMatching.col_Name_ExistingMatch) = False
            End If
            gridRow.Visible = True
        Next
    End Sub

    Private Sub ApplyStaffMatches(sender As Object, e As EventArgs)

        Dim ErrMsg As String
        Dim BridaToRowNum As Integer

        Dim BridaToSSCompanyCode As String

        Dim FoundExtIntRow As Row
        Dim BridaToRow As Row

        Dim FoundBridaToSSCompanyCodes As List(Of String)
        Dim StaffName As String
        Dim FirstName As String
        Dim LastName As String
        Dim PartialStaffName As String
        Dim BridaToSiteCode As String
        Dim OperatorMatchText As String
        Dim FoundOperators As List(Of StaffSearch.cgsearch)

        Dim ExtIntStaffMatchText As String
        Dim ExtStaffPos As Integer
        Dim StaffNameCol As Integer
        Dim PartialNameCol As Integer
        Dim MatchCol As Integer

        ErrMsg = Global.StringTable.StringTable.GetMessageText(670302)
        ' Answering Yes clears all pairings so every row is rematched. Answering No keeps rows
        ' flagged as existing matches, and the loop below skips them.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, ErrMsg, MsgBoxStyle.YesNo, Global.StringTable.StringTable.GetMessageText(670382)) = DialogResult.Yes Then
            ClearAllMatches()
        End If

        For BridaToRowNum = 1 To Me.grdBridaToStaff.Rows.Count - 1
            BridaToRow = Me.grdBridaToStaff.Rows(BridaToRowNum)
            If BridaToRow.IsNode Then
                Continue For
            End If
            If Not BridaToRow(StaffListsMatching.col_Name_ExistingMatch) Then
                StaffName = BridaToRow(StaffListsMatching.col_Name_STAFFNAME)
                BridaToSiteCode = BridaToRow(StaffListsMatching.col_Name_SITECODE)
                BridaToSSCompanyCode = BridaToRow(StaffListsMatching.col_Name_SSCOMPANY)
                FirstName = BridaToRow(StaffListsMatching.col_Name_STAFFFIRSTNAME)
                LastName = BridaToRow(StaffListsMatching.col_Name_STAFFLASTNAME)
                PartialStaffName = BridaToRow(StaffListsMatching.col_Name_PARTIALSTAFFNAME)
                ' One row can carry several company codes. The field is split on message text
                ' 21468 with empty entries dropped, and each code gets its own matching pass.
                FoundBridaToSSCompanyCodes = BridaToSSCompanyCode.Split(New String() {Global.StringTable.StringTable.GetMessageText(21468)}, StringSplitOptions.RemoveEmptyEntries).ToList

                For CompanyIdx As Integer = 0 To FoundBridaToSSCompanyCodes.Count - 1
                    FoundOperators = _opsSearchItems.FindOperators(BridaToSiteCode, FoundBridaToSSCompanyCodes(CompanyIdx), FirstName, LastName, chkMatchPartial.Checked)
                    ' Only an unambiguous operator lookup counts; zero or several hits skip this
                    ' company code.
                    If FoundOperators.Count <> 1 Then
                        Continue For
                    End If

                    ExtIntStaffMatchText = FoundBridaToSSCompanyCodes(CompanyIdx) & Global.StringTable.StringTable.GetMessageText(24932) & StaffName
                    StaffNameCol = Me.grdExtIntStaff.Cols(StaffListsMatching.col_Name_STAFFNAME).Index
                    PartialNameCol = Me.grdExtIntStaff.Cols(StaffListsMatching.col_Name_PARTIALSTAFFNAME).Index

                    MatchCol = StaffNameCol
                    ' The external grid is searched for company code, message text 24932 and staff
                    ' name as a whole-cell, case-insensitive match from row 1 without wrapping.
                    ' The full name is tried first, then the partial name column. FindRow returns
                    ' a negative index when nothing is found.
                    ExtStaffPos = Me.grdExtIntStaff.FindRow(ExtIntStaffMatchText, 1, StaffNameCol, False, True, False)
                    If ExtStaffPos < 0 Then
                        ExtIntStaffMatchText = FoundBridaToSSCompanyCodes(CompanyIdx) & Global.StringTable.StringTable.GetMessageText(24932) & PartialStaffName
                        MatchCol = PartialNameCol
                        ExtStaffPos = Me.grdExtIntStaff.FindRow(ExtIntStaffMatchText, 1, PartialNameCol, False, True, False)
                    End If

                    ' A hit is accepted only if that external row has the same site code and
                    ' company code, and the single operator found belongs to that company.
                    ' Otherwise the search resumes from the next row until no rows remain.
                    Do While ExtStaffPos > 0
                        If Me.grdExtIntStaff(ExtStaffPos, StaffListsMatching.col_Name_SITECODE) = BridaToSiteCode AndAlso FoundBridaToSSCompanyCodes(CompanyIdx) = FoundOperators(0).CompanyIDOrSiteCode AndAlso Me.grdExtIntStaff(ExtStaffPos, StaffListsMatching.col_Name_SSCOMPANY) = FoundBridaToSSCompanyCodes(CompanyIdx) Then
                            Exit Do
                        End If
                        ExtStaffPos = Me.grdExtIntStaff.FindRow(ExtIntStaffMatchText, ExtStaffPos + 1, MatchCol, False, True, False)
                    Loop

                    If ExtStaffPos > 0 Then
                        FoundExtIntRow = Me.grdExtIntStaff.Rows(ExtStaffPos)
                        ' A separator (message text 21468) is appended before adding to a
                        ' non-empty value, so several company passes build lists. After two
                        ' matches, OperatorId reads company1, 24932 text, operator1, 21468 text,
                        ' company2, 24932 text, operator2.
                        If BridaToRow(StaffListsMatching.col_Name_OperatorId) <> "" Then
                            BridaToRow(StaffListsMatching.col_Name_OperatorId) = BridaToRow(StaffListsMatching.col_Name_OperatorId) & Global.StringTable.StringTable.GetMessageText(21468)
                        End If
                        If FoundExtIntRow(StaffListsMatching.col_Name_STAFFCODE) <> "" Then
                            FoundExtIntRow(StaffListsMatching.col_Name_STAFFCODE) = FoundExtIntRow(StaffListsMatching.col_Name_STAFFCODE) & Global.StringTable.StringTable.GetMessageText(21468)
                        End If
                        OperatorMatchText = FoundBridaToSSCompanyCodes(CompanyIdx) & Global.StringTable.StringTable.GetMessageText(24932) & FoundOperators(0).Code
                        BridaToRow(StaffListsMatching.col_Name_OperatorId) = BridaToRow(StaffListsMatching.col_Name_OperatorId) & OperatorMatchText
                        ' The external row records the local row's staff code while the local row
                        ' records the company-qualified operator code, so each side links to the
                        ' other.
                        FoundExtIntRow(StaffListsMatching.col_Name_STAFFCODE) = FoundExtIntRow(StaffListsMatching.col_Name_STAFFCODE) & BridaToRow(StaffListsMatching.col_Name_STAFFCODE)
                    End If
                Next
            End If
        Next

        ' Re-running the filter updates row visibility for the new pairings before the completion
        ' message is shown.
        FilterStaffGridRows(sender, e)
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(670414), MsgBoxStyle.OkOnly, Nothing)
    End Sub

End Class
End Namespace
