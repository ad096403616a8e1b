' Loads, reloads, validates and saves the staff and site mapping grids on this configuration form.
' LoadStaffGrids binds sorted copies of two staff lists to grdBridaToStaff and grdSSStaff, then
' copies each operator's Terminated value from the first grid to the matching rows of the second.
' LoadSiteGrid fills in blank site codes and location IDs before binding grdSiteMappings.
' ReloadConfiguration clears all three grids and rebuilds the form, and btnSave_Click calls
' ValidInput and then SaveInfo, so incomplete staff mappings are pruned before saving.
Imports C1.Win.C1FlexGrid
Imports WelroDex.LorvoNo.BridaToClasses


Namespace WelroDex
Partial Public Class frmLorvoNoConfig
    Inherits Form

#Region " Data Loading "

    ''' <summary>
    ''' Runs under a waiting overlay with painting suspended on both grids; the staff lists are
    ''' refreshed through mSilkConfig before either table is fetched.
    ''' </summary>
    Public Sub LoadStaffGrids()

        Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            Me.grdBridaToStaff.Redraw = False
            Me.grdSSStaff.Redraw = False

            mSilkConfig.LoadStaffLists()

            Dim wlStaffs As DataTable = mSilkConfig._GetDataTableForBridaTostaffList(True)
            Dim SS_GridCompressor As New Utils

#Region " Staff Mapping Grids "

            ' An empty filter returns every row ordered by the sort expression; CopyToDataTable
            ' throws on an empty row array, so an empty result falls back to the original table,
            ' which has no rows to sort.
            Dim drdgvBridaToCurrent() As DataRow = wlStaffs.Select("", GetResourceString(664906))
            Dim dtFinal As DataTable
            If drdgvBridaToCurrent.Length > 0 Then
                dtFinal = drdgvBridaToCurrent.CopyToDataTable
            Else
                dtFinal = wlStaffs
            End If

            With Me.grdBridaToStaff
                ' With no fixed columns, every bound column is treated as a data column rather
                ' than a row-header column.
                .Cols.Fixed = 0
                .DataSource = dtFinal
                SS_GridCompressor.CopyGridtoCB(Me.grdBridaToStaff, 0, .Rows.Count - 1, 0, .Cols.Count - 1, True, False)
                .AutoSizeCols()
                .SelectionMode = SelectionModeEnum.Row
                Me.RedoGrouping(Me.grdBridaToStaff, Nothing)
            End With

            Dim silkStaffList As DataTable = mSilkConfig._GetDatatableForSSoperators(True)
            Dim drSilkStaff() As DataRow = silkStaffList.Select("", GetResourceString(664906))
            Dim dtSilkFinal As DataTable
            If drSilkStaff.Length > 0 Then
                dtSilkFinal = drSilkStaff.CopyToDataTable
            Else
                dtSilkFinal = silkStaffList
            End If

            With Me.grdSSStaff
                .Cols.Fixed = 0
                .DataSource = dtSilkFinal
                .SelectionMode = SelectionModeEnum.Row
                .AutoSizeCols()
            End With
            Me.RedoGrouping(Me.grdSSStaff, Nothing)

            Dim rowsSelected As List(Of Row) = GridRowUtilities.GridRowHelper.CollectVisibleRows(Me.grdBridaToStaff.Rows, Me.grdBridaToStaff.Rows.Fixed, True, True)
            Dim rowDomeOperators As List(Of Row) = GridRowUtilities.GridRowHelper.CollectVisibleRows(Me.grdSSStaff.Rows, Me.grdBridaToStaff.Rows.Fixed, True, True)

            ' For each visible row in grdBridaToStaff, every grdSSStaff row with the same
            ' DomeOperatorId takes its Terminated value. For example, if operator "12" is
            ' terminated in the first grid, all rows for "12" in the second grid become
            ' terminated; when there is no match, nothing changes.
            For Each r As Row In rowsSelected

                Dim domeOperatorId As Object = SS_GridCompressor.DBValue(r(StaffDTNames.DomeOperatorId))
                Dim matchingRows As List(Of Row) = GridRowUtilities.GridRowHelper.FindRowsByValue(rowDomeOperators, StaffDTNames.DomeOperatorId, domeOperatorId.ToString, True, False, -1)

                If matchingRows.Count > 0 Then
                    For Each matchRow As Row In matchingRows
                        matchRow(StaffDTNames.Terminated) = r(StaffDTNames.Terminated)
                    Next
                End If

            Next

            ' Painting resumes only after binding, grouping and the Terminated copy have all
            ' finished.
            Me.grdBridaToStaff.Redraw = True
            Me.grdSSStaff.Redraw = True

#End Region

            ' Runs after the Terminated values are copied, so the filtering sees the updated
            ' cells.
            ApplyStaffGridFiltering()

        End Using

    End Sub

    ''' <summary>
    ''' Sorts the site mappings, fills in missing values row by row, then binds the result to
    ''' grdSiteMappings.
    ''' </summary>
    Public Sub LoadSiteGrid()

        Dim dtSiteMappings As DataTable = mSilkConfig.SiteMappings.AsDatatable()
        Dim drSiteMappings() As DataRow

#Region " Site Mapping Grid"

        Dim SS_GridCompressor As New Utils
        drSiteMappings = dtSiteMappings.Select("", GetResourceString(665000))
        Dim dtFinal As DataTable
        If drSiteMappings.Length > 0 Then
            dtFinal = drSiteMappings.CopyToDataTable
        Else
            dtFinal = dtSiteMappings 'annoying to do an empty daatable this way
        End If

        Dim thisDataRow As Object

        For Each thisDataRow In dtFinal.Rows

            ' A blank silkSiteCode is looked up in SScodeMap, whose entries are split on "/". If
            ' the entry "A1/77" has a first part that matches this row's value, the code becomes
            ' "77". The loop does not stop at a match, so the last matching entry wins.
            If SS_GridCompressor.DBValue(thisDataRow("silkSiteCode")) = "" Then

                Dim scode As Integer = Me.SScodeMap.Count - 1

                For k As Integer = 0 To scode

                    If Me.SScodeMap.Item(k).Split("/")(0) = thisDataRow(GetResourceString(43298)) Then
                        thisDataRow("silkSiteCode") = Me.SScodeMap.Item(k).Split("/")(1)
                    End If

                Next

            End If

            Dim SiteCode As String = SS_GridCompressor.DBValue(thisDataRow(SiteDTNames.SiteCode))
            ' The location ID is set only for sites found in GarviDexCollection that use
            ' SimpleSalon. All other sites are cleared.
            If Me.mSilkConfig.GarviDexCollection.ContainsKey(SiteCode) Then

                thisDataRow("SiteLoctionId") = If(Me.mSilkConfig.GarviDexCollection(SiteCode).Custom.UsingSimpleSalon, "39", "")

            Else
                thisDataRow("SiteLoctionId") = ""
            End If

        Next

        With Me.grdSiteMappings
            .Cols.Fixed = 0
            .DataSource = dtFinal
            .AutoSizeCols()
        End With

        Me.RedoGrouping(Me.grdSiteMappings, Nothing)

#End Region


    End Sub
#End Region

    ''' <summary>
    ''' Continues only when payroll is centralised and this location is the payroll bureau;
    ''' otherwise it shows a message and closes the form.
    ''' </summary>
    Private Sub ReloadConfiguration(ByVal sender As Object, ByVal e As EventArgs)

        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceString(665170), MsgBoxStyle.OkOnly, Nothing)
            Me.Close()
            Return
        End If

        Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            ' Each grid is cut down to its first row before the roster-type controls are disposed
            ' and LoadSSConfig rebuilds the form.
            Me.grdSiteMappings.Rows.Count = 1
            Me.grdSSStaff.Rows.Count = 1
            Me.grdBridaToStaff.Rows.Count = 1
            DisposeRosterTypeControls()
            LoadSSConfig()
        End Using

    End Sub

    ''' <summary>
    ''' Grid edits are copied into mSilkConfig first, so the checks below see the current values. If
    ''' no site is enabled, the user is asked to confirm, and answering No returns False. Otherwise,
    ''' incomplete staff mappings are removed and the function returns True.
    ''' </summary>
    Public Function ValidInput() As Boolean

        MapChangesToDataStructures()

        Dim ret As Boolean = False

        Dim aMapping As clSimpleSalonStaffMappings.clStaffMapping = Nothing

        Dim siteenabled As Boolean = False
        For i As Integer = 0 To mSilkConfig.SiteMappings.Items.Count - 1

            If mSilkConfig.SiteMappings.Items(i).SiteEnabled = True Then
                siteenabled = True
                Exit For
            End If

        Next

        If siteenabled = False Then
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "You have mappings configured  or sites enabled with missing information.  Are you sure you want to exit and discart these changes?", MsgBoxStyle.YesNo, Nothing) = DialogResult.No Then
                ret = False
                Return ret
            End If
        End If

        'make sure staff mappings have at least a right company and operator
        For i As Integer = mSilkConfig.StaffMappings.Items.Count - 1 To 0 Step -1

            aMapping = mSilkConfig.StaffMappings.Items(i)

            ' Only DomeOperatorID is trimmed, so a whitespace-only operator ID counts as blank,
            ' while StaffCode and DomeCompanyID must be non-empty as stored.
            If Trim(aMapping.DomeOperatorID) <> "" Then

                If aMapping.StaffCode <> "" AndAlso aMapping.DomeCompanyID <> "" Then

                Else
                    mSilkConfig.StaffMappings.Items.RemoveAt(i)
                End If

            Else
                mSilkConfig.StaffMappings.Items.RemoveAt(i)
            End If

            aMapping = Nothing

        Next

        ret = True
        Return ret

    End Function

    ''' <summary>
    ''' ValidInput may remove staff mappings before SaveInfo runs; the confirmation message appears
    ''' after the overlay is disposed.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs)

        If ValidInput() Then
            Using waitOverlay As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                SaveInfo()
            End Using
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceString(309414), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

End Class
End Namespace
