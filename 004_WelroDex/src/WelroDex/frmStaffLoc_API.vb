' Lets the user set which clocking locations each non-terminated staff member may use, along with
' location abbreviations and the restriction and inter-site clocking switches. On Shown it builds
' one checkbox column per usable location, loads the staff lists and user settings, and fills one
' row per staff member under a leading master row. Ticking a box in the master row copies that
' value down its column. OK writes the grid back into the staff list and settings and saves both;
' Cancel closes without saving.
Namespace WelroDex
Public Class frmStaffLoc_API
    ''' <summary>
    ''' Both lists are filled by ReadStaff. The grid reads and edits only mCompareStaffList, and
    ''' both lists are passed to WriteStaffAPI2_0 on OK.
    ''' </summary>
    Private mStaffList, mCompareStaffList As ObsaTo.Core.StaffList
    Private di As ObsaTo.Core.UserSettings
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmStaffLoc_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        Dim LocationOptions As List(Of ObsaTo.Core.LocationOptions) = Nothing
        Dim i As Integer
        ' Locations with no clocking, superseded ones and blank names get no column. Each column's
        ' Tag holds the location name, which both Shown and OK use to match locations. If List
        ' fails, no location columns are added.
        If WelroDex.LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.List(Me, Cloud.Session.modSession.Username, New List(Of String), LocationOptions, False, False) Then
            For i = 0 To LocationOptions.Count - 1
                If LocationOptions(i).Time.ClockMethod = ObsaTo.Core.ClockMethod.NO_CLOCKING Then Continue For
                If LocationOptions(i).Superseded Then Continue For
                If LocationOptions(i).LocationName.Trim = "" Then Continue For
                grdLocations.usrColumns.Add(80, LocationOptions(i).LocationName, uctGrid.enumType.CHECKBOX, False, LocationOptions(i).LocationName, Nothing)
            Next i
        End If
        ' If either the staff read or the settings read fails, the form closes before any rows are
        ' built.
        If Not _comodSerialise.ReadStaff(Me, _comodMain.gbUsingSiteLevelDepartments, False, Cloud.Session.modSession.Username, Nothing, mStaffList, mCompareStaffList, False, False, False, False, True, False, True, Nothing, False) Then
            Me.Close()
            Exit Sub
        End If
        If Not WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Me, Cloud.Session.modSession.Username, di, _comodFiles.UserSettings, True, False) Then
            Me.Close()
            Exit Sub
        End If
        ' Repainting is suspended while the grids fill and released by passing 0 at the end of
        ' this handler.
        Helpers2.SkinModule.LockWindowUpdate(CInt(Me.Handle))
        chkRestrict(False) = _comodFiles.UserSettings.Clock.UseLocations
        chkAllowInterSiteClocks.Checked = Not _comodFiles.UserSettings.Clock.NoInterSiteClocks
        Dim LocationsList As ObsaTo.Core.APIUnorderedUniqueList(Of String)
        Dim j As Integer
        Dim j1 As Integer
        With grdLocations
            For i = 0 To mCompareStaffList.Items.Count - 1
                If WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsTerminated(mCompareStaffList.Items(i)) Then Continue For
                ' The row Tag is the staff code, which OK uses to find the staff item again.
                .usrRows.Add(mCompareStaffList.Items(i).Code, {WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Cloud.Session.modSession.Username, mCompareStaffList.Items(i), Not _comodFiles.LocOpts.ShowSurnameLast, False, _comodMain.UsingXero(False), _comodMain.IsPayroll(), False, False, False, False)})
                LocationsList = mCompareStaffList.Items(i).SiteInfo(Cloud.Session.modSession.Username).LocNames
                ' Starts at 1 because column 0 holds the name.
                For j = 1 To .usrColumns.Count - 1
                    grdLocations(j, .usrRows.Count - 1).Value = LocationsList.Contains(CStr(.usrColumns(j).Tag))
                Next j
            Next i
        End With
        ' Sorting happens before the master row is inserted, so that row stays at index 0.
        Me.grdLocations.usrSort(0, SortOrder.Ascending, -1)
        grdLocations.usrRows.Insert("", 0, {StringTable.StringTable.GetMessageText(34643)})
        chkAbbrev(False) = _comodFiles.UserSettings.Clock.ShowLocAbbrev
        For j1 = 1 To grdLocations.usrColumns.Count - 1
            ' Adds one abbreviation row per location column, keyed by its header text.
            grdAbbrev.usrRows.Add(Nothing, {grdLocations.usrColumns(j1).HeaderText, _comodFiles.UserSettings.Clock.LocAbbrevs(grdLocations.usrColumns(j1).HeaderText)})
        Next j1
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        Helpers2.SkinModule.LockWindowUpdate(0)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        _comodFiles.UserSettings.Clock.UseLocations = chkRestrict(False)
        _comodFiles.UserSettings.Clock.ShowLocAbbrev = chkAbbrev(False)

        Dim j, i, j1 As Integer
        Dim StaffIndex As Integer
        Dim LocationsList As ObsaTo.Core.APIUnorderedUniqueList(Of String)
        ' Starts at 1 to skip the master row. Each staff member's location list is rebuilt from
        ' scratch, so if only column B is ticked out of A and B, the list becomes {B}.
        For i = 1 To grdLocations.usrRows.Count - 1
            LocationsList = New ObsaTo.Core.APIUnorderedUniqueList(Of String)
            For j = 1 To grdLocations.usrColumns.Count - 1
                If CBool(grdLocations(j, i).Value) Then
                    LocationsList.Add(grdLocations.usrColumns(j).Tag)
                End If
            Next j
            StaffIndex = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(mCompareStaffList, CStr(grdLocations.usrRows(i).Tag), False)
            ' A row whose code is no longer found (-1) is skipped.
            If StaffIndex <> -1 Then
                mCompareStaffList.Items(StaffIndex).SiteInfo(Cloud.Session.modSession.Username).LocNames = LocationsList
            End If
        Next i

        ' The map is cleared first, so abbreviations for locations that no longer have a grid row
        ' are dropped.
        _comodFiles.UserSettings.Clock.LocAbbrevs.Clear()
        For j1 = 0 To grdAbbrev.usrRows.Count - 1
            _comodFiles.UserSettings.Clock.LocAbbrevs(CStr(grdAbbrev(0, j1).Value)) = CStr(grdAbbrev(1, j1).Value)
        Next j1
        _comodFiles.UserSettings.Clock.NoInterSiteClocks = Not chkAllowInterSiteClocks.Checked

        ' Staff are saved under the first site's name, and then the user settings are saved.
        _comodSerialise.WriteStaffAPI2_0(Me, _comodFiles.GarviDex.Sites(0).SiteName, False, mStaffList, mCompareStaffList, False, False)
        WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, Cloud.Session.modSession.Username, di, _comodFiles.UserSettings, True)
        Me.Close()
    End Sub

    Private Sub chkRestrict_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkRestrict.CheckedChanged
        ' Unticking also clears the abbreviation and inter-site options, but ticking again does
        ' not restore them.
        If Not chkRestrict(False) Then
            chkAbbrev(False) = False
            chkAllowInterSiteClocks.Checked = False
        End If
    End Sub

    Private Sub grdLocations_usrCellValueChanged(ByVal ColIndex As Integer, ByVal RowIndex As Integer, ByVal CellTextOld As String, ByVal CellText As String, ByRef UnAuthorized As Boolean) Handles grdLocations.usrCellValueChanged
        ' Only edits in the master row spread, copying that cell's value to every staff row in the
        ' same column.
        If RowIndex <> 0 Then Exit Sub
        Dim iCopy As Integer
        For iCopy = 1 To grdLocations.usrRows.Count - 1
            grdLocations(ColIndex, iCopy).Value = grdLocations(ColIndex, 0).Value
        Next iCopy
    End Sub

End Class
End Namespace
