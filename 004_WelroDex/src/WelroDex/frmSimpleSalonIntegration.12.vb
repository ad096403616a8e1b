' Handles the SimpleSalon integration form's credential saving, roster generation, site-mapping
' refresh and staff operator-code validation, working from form controls and two FlexGrid grids.
' The credential fields are turned into a master-site record and stored before any other data.
' Refreshing site info fills the site-mapping grid. When the shared credential box is ticked, it
' also writes the typed company id onto the selected site's row and lookup values onto later empty
' rows. When a staff row changes, the edited operator code is checked for a duplicate within the
' same site and company, then for its presence. The row change is cancelled when either check
' fails.
Imports WelroDex.Cloud.Session
Imports WelroDex.Cloud
Imports C1.Win.C1FlexGrid
Imports WelroDex.ExtIntegrationMatching
Imports WelroDex.SimpleSalonAPI
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmSimpleSalonIntegration
    Inherits Form


#Region "DoDoDoDome"

    ''' <summary>
    ''' Returns True without saving anything when the shared credential box is unticked. Otherwise
    ''' it returns True only if AddSimpleSalonSiteToDB reports success, since Success starts as
    ''' False.
    ''' </summary>
    Public Function SaveDomeInfoFirst() As Boolean
        Dim siteInfo As SimpleSalonSiteInfo
        Dim userName As String
        Dim password As String
        Dim companyId As String
        Dim siteCode As String
        Dim UsePrimaryCredenial As Boolean
        Dim Success As Boolean

        'Save Credential to database before data insert into database ( Dome Postgre Constraint )
        Dim tokens = New SortedList(Of String, AuthTokenInfo)

        UsePrimaryCredenial = chkUseDomeCred.Checked
        If Not UsePrimaryCredenial Then
            Success = True
            Return Success
        End If

        userName = txtDomeUserName.Text
        password = txtDomePassword.Text ' password can be nothing
        siteCode = CStr(cboSiteMappingsiteList.SelectedValue)
        companyId = txtDomeId.Text

        ' The record is flagged as its own master site: SiteCodeForMasterSite is the same code,
        ' and the company list holds exactly the one id typed in.
        siteInfo = New SimpleSalonSiteInfo(siteCode)
        siteInfo.UserName = userName
        siteInfo.Password = password
        siteInfo.CompanyIDs = {companyId}.ToList
        siteInfo.IsMasterSite = True
        siteInfo.SiteCodeForMasterSite = siteCode
        siteInfo.UseMasterSiteAuthentication = UsePrimaryCredenial

        ' Prefers the name loaded into _siteNames for this code, falling back to the combo's
        ' display text when the code is absent.
        If _siteNames.ContainsKey(siteCode) Then
            siteInfo.SiteName = CStr(_siteNames.Item(siteCode))
        Else
            siteInfo.SiteName = cboSiteMappingsiteList.Text
        End If
        siteInfo.Enabled = True

        'Save to database
        If AddSimpleSalonSiteToDB(siteInfo, modSession.Username) Then
            Success = True
        End If

        Return Success
    End Function


#End Region

#Region "Refresh Site Mapping list"

    ''' <summary>
    ''' Builds an empty roster starting at the picked date and imports it for the site selected in
    ''' the combo.
    ''' </summary>
    Private Sub GenerateRoster(sender As System.Object, e As System.EventArgs)

        Dim userId As String = CStr(cboSiteMappingsiteList.SelectedValue)
        Dim thisCredential As clGarviDexSettings = ReadGarvidexData(userId)

        Dim newStartDate As Date = dtRosterstartDate.Value
        ' AddDays(13) gives a 14-day fortnightly span and AddDays(6) a 7-day week, both counted
        ' inclusively: a start on day 1 ends on day 14 or on day 7.
        Dim newEndDate As Date = newStartDate.AddDays(If(thisCredential.FortnightlyRoster, 13, 6))
        Dim newRoster = New ObsaTo.Core.Roster(newStartDate, newEndDate)
        BridaToSync.RosterSync2.ImportRosterForSite(userId, newRoster, -1, -1)

    End Sub

#End Region

#Region "Load Site Info"

    Public Sub LoadSiteInfo()
        ' Fills grdExtIntSiteMappings and _siteNames for the current user; the steps below read
        ' both.
        _siteMapping.LoadInfo(modSession.Username, grdExtIntSiteMappings, AccessibleSites, _siteNames)

        If chkUseDomeCred.Checked Then

            If cboSiteMappingsiteList.Items.Count > 0 Then

                'find the first matching site and if exist then assign to the rest

                Dim thisSite As String = CStr(cboSiteMappingsiteList.SelectedValue)
                Dim firstRow As Integer = -1
                ' Despite its name, searchRow holds the column index of the site-code column.
                Dim searchRow As Integer = grdExtIntSiteMappings.Cols.IndexOf(_siteMapping.col_Name_SITECODE)
                ' Searches from row 1, past the header, case-insensitively with a full-cell match
                ' and wrap-around; a result of -1 means no row holds the site.
                firstRow = grdExtIntSiteMappings.FindRow(thisSite, 1, searchRow, False, True, True)

                If firstRow > 0 Then
                    grdExtIntSiteMappings.Item(firstRow, _siteMapping.col_Name_SSCOMPANY) = txtDomeId.Text
                End If

                ' Only rows below the matched one are visited, and only empty company cells are
                ' written, so values already present are kept.
                For otherRow As Integer = firstRow + 1 To grdExtIntSiteMappings.Rows.Count - 1
                    ' copy matching
                    If grdExtIntSiteMappings.Item(otherRow, _siteMapping.col_Name_SSCOMPANY) = "" Then
                        ' An empty company cell receives the lookup values for that row's site
                        ' code, joined into one string by JoinWithSeparator.
                        grdExtIntSiteMappings.Item(otherRow, _siteMapping.col_Name_SSCOMPANY) = BridaToSync.RosterSync2.JoinWithSeparator(BridaToSync.RosterSync2.GetLookupValues(CStr(grdExtIntSiteMappings.Item(otherRow, _siteMapping.col_Name_SITECODE))))
                    End If
                Next
            End If

        End If

        ' The combo is re-enabled whether or not the shared credential branch ran.
        Me.cboSiteMappingsiteList.Enabled = True


    End Sub

    Private Sub RefreshSiteInfo(sender As System.Object, e As System.EventArgs) Handles btnRefreshsiteMapingList.Click
        LoadSiteInfo()
    End Sub

#End Region

#Region "StaffListMatching"

    ''' <summary>
    ''' Returns the first row whose operator id equals SearchText (case-insensitive, full match) and
    ''' whose site code and company equal those of whichRow, excluding whichRow itself; -1 when
    ''' there is none.
    ''' </summary>
    Public Function OperatorCodeMatched(SearchText As String, whichRow As Integer) As Integer

        Dim grd = Me.grdBridaToStaff

        Dim foundRow As Integer
        Dim sitecode As String = CStr(grd.Item(whichRow, StaffListsMatching.col_Name_SITECODE))
        Dim company_id As String = CStr(grd.Item(whichRow, StaffListsMatching.col_Name_SSCOMPANY))
        Dim searchCol As Integer = grd.Cols(Me.StaffListsMatching.col_Name_OperatorId).SafeIndex
        Dim matchingOperatorCode As Integer = -1
        ' Wrap is off, so each search resumes below the previous hit and the loop ends once
        ' FindRow runs past the last match.
        foundRow = grd.FindRow(SearchText, 0, searchCol, False, True, False)

        Do
            ' FindRow gives -1 when nothing remains, and row 0 is never accepted as a hit.
            If foundRow <= 0 Then Exit Do
            Dim foundSitecode As String = CStr(grd.Item(foundRow, Me.StaffListsMatching.col_Name_SITECODE))
            Dim foundCompanyid As String = CStr(grd.Item(foundRow, Me.StaffListsMatching.col_Name_SSCOMPANY))
            If sitecode = foundSitecode AndAlso company_id = foundCompanyid AndAlso foundRow <> whichRow Then
                matchingOperatorCode = foundRow
                Exit Do
            End If
            foundRow = grd.FindRow(SearchText, foundRow + 1, searchCol, False, True, False)
        Loop

        Return matchingOperatorCode
    End Function


    ''' <summary>
    ''' SearchText is read as null-separated groups of comma-separated items; each item is split on
    ''' ':' and its second field is searched for in the operator-id column.
    ''' </summary>
    Public Function OperatorCodeExistInSS(SearchText As String, CompanyId As String) As Integer
        Dim foundRow As Integer
        Dim grd = Me.grdBridaToStaff
        Dim matchingOperatorCode As Integer = -1
        Dim colOperatorId As Integer
        Dim companyFound As String

        Dim companyList = SearchText.Split(New String() {ControlChars.NullChar}, StringSplitOptions.RemoveEmptyEntries).ToList

        For i As Integer = 0 To companyList.Count - 1

            colOperatorId = grd.Cols(Me.StaffListsMatching.col_Name_OperatorId).SafeIndex
            Dim additionalCompanyList As List(Of String) = companyList(i).Split(","c).ToList

            For r As Integer = 0 To additionalCompanyList.Count - 1

                ' For an item such as 'A:42', 42 is the value looked up.
                Dim companyName As String = additionalCompanyList(r).Split(":"c)(1)
                foundRow = grd.FindRow(companyName, 0, colOperatorId, False, True, False)

                Do
                    If foundRow <= 0 Then Exit Do

                    companyFound = CStr(grd.Item(foundRow, Me.StaffListsMatching.col_Name_SSCOMPANY))
                    ' This is a substring test, so CompanyId may carry several ids: with CompanyId
                    ' '12,34', a row whose company is '34' matches.
                    If CompanyId.Contains(companyFound) Then
                        Return foundRow
                    End If

                    foundRow = grd.FindRow(companyName, foundRow + 1, colOperatorId, False, True, False)
                Loop

            Next

        Next

        ' -1 when no searched value sits on a row of a matching company.
        Return matchingOperatorCode

    End Function


    ''' <summary>
    ''' Validates the edited operator code before the grid leaves the row. On failure it clears the
    ''' cell, and setting e.Cancel keeps the row selected.
    ''' </summary>
    Private Sub OnStaffRowChanging(ByVal sender As Object, ByVal e As RowColEventArgs)

        Dim employeeCode As String
        Dim companyId As String
        Dim editRow As Integer
        Dim matchingOperatorCode As Integer

        ' Proceeds only when the grid has a column named with the empty string.
        If grdBridaToStaff.Cols.IndexOf("") < 0 Then
            Exit Sub
        End If

        editRow = e.Row
        employeeCode = CStr(grdBridaToStaff.Item(editRow, StaffListsMatching.col_Name_OperatorId))
        ' An empty code needs no validation, which also lets a cleared cell pass on the next row
        ' change.
        If employeeCode = "" Then
            Exit Sub
        End If
        companyId = CStr(grdBridaToStaff.Item(editRow, StaffListsMatching.col_Name_SSCOMPANY))

        ' A duplicate within the same site and company is rejected, and the message names the
        ' staff member who already holds the code.
        matchingOperatorCode = OperatorCodeMatched(employeeCode, editRow)

        If matchingOperatorCode > 0 Then
            Dim staffName As String = CStr(grdBridaToStaff.Item(matchingOperatorCode, StaffListsMatching.col_Name_STAFFFIRSTNAME)) & " " & grdBridaToStaff.Item(matchingOperatorCode, StaffListsMatching.col_Name_STAFFLASTNAME)
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Operator Code already exists for " & staffName, MsgBoxStyle.OkOnly, Nothing)
            grdBridaToStaff.Item(editRow, StaffListsMatching.col_Name_OperatorId) = ""
            grdBridaToStaff.Row = editRow
            e.Cancel = True
        End If

        matchingOperatorCode = OperatorCodeExistInSS(employeeCode, companyId)

        ' Any row found is above 0, meaning the code exists, so the change is allowed.
        If matchingOperatorCode >= 0 Then
            Exit Sub
        End If

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Make sure that the customer has logged on to SimpleSalon and has updated his profile with the first & last name.", MsgBoxStyle.OkOnly, Nothing)
        grdBridaToStaff.Item(editRow, StaffListsMatching.col_Name_OperatorId) = ""
        grdBridaToStaff.Row = editRow
        e.Cancel = True

    End Sub

    Private Sub OnStaffGridRowChanged(ByVal sender As Object, ByVal e As RowColEventArgs)
    End Sub

    ''' <summary>
    ''' Opens the cell editor when the selection lands on the operator-id cell of a data row.
    ''' </summary>
    Private Sub SyncStaffGridSelection(ByVal sender As Object, ByVal e As EventArgs)

        Dim editRow As Integer
        Dim colOperatorId As Integer

        If grdBridaToStaff.Cols.IndexOf("") < 0 Then
            Exit Sub
        End If

        If grdBridaToStaff.Row <= 0 Then
            Exit Sub
        End If

        editRow = grdBridaToStaff.Row
        ' Node rows are skipped.
        If grdBridaToStaff.Rows(editRow).IsNode Then
            Exit Sub
        End If

        colOperatorId = grdBridaToStaff.Cols(StaffListsMatching.col_Name_OperatorId).SafeIndex
        If grdBridaToStaff.Col <> colOperatorId Then
            Exit Sub
        End If

        grdBridaToStaff.StartEditing()

    End Sub

#End Region


    ''' <summary>The site's settings as read from the server; Nothing when they cannot be read.</summary>
    Private Function ReadGarvidexData(ByVal siteCode As String) As clGarviDexSettings
        Dim settings As clGarviDexSettings = Nothing
        ' The two True flags are passed as given; a False result discards whatever settings holds
        ' and yields Nothing.
        If Not _comodSerialise.ReadGarviDexSettingsFromAPI(Me, siteCode, settings, True, True) Then Return Nothing
        Return settings
    End Function
End Class
End Namespace

Namespace WelroDex
    ''' <summary>
    ''' Lets callers chain grd.Cols(name).SafeIndex, as the staff grid methods here do, without
    ''' first testing the column for Nothing.
    ''' </summary>
    Friend Module FlexGridColumnExtensions
        ''' <summary>
        ''' The column's index, or -1 when the grid has no column by the name looked up (Cols(name)
        ''' then gives Nothing), so a missing column reads like a failed search.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Friend Function SafeIndex(ByVal col As C1.Win.C1FlexGrid.Column) As Integer
            If col Is Nothing Then Return -1
            Return col.Index
        End Function
    End Module
End Namespace
