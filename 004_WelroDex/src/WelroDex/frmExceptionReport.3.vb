' Refreshes an exception grid from a chosen set of sites, reconnecting to each ticked site in turn
' and then returning to the original one. OnFormLoad prepares the checkbox and the grids.
' RunRefreshWithProgress checks the date range and runs RefreshInfo inside a progress dialog.
' RefreshInfo saves the current user, default site and settings, loops over the ticked rows in the
' site grid, and then restores all three. It finally copies grdExceptions into ResultGrid through
' an XML file and calls DoFiltering. RefreshInfo sets IsInitialized to True while it runs and back
' to False when it ends.
Imports WelroDex.Cloud.Session.modSession
Imports System.Environment

Imports Renci.SshNet
Imports SolriNia
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmExceptionReport
    Inherits System.Windows.Forms.Form


    Private Sub OnFormLoad(sender As Object, e As EventArgs)
        Control.CheckForIllegalCrossThreadCalls = False
        MaximizedBounds = Screen.GetWorkingArea(Me)
        ' The handler is detached around the assignment so that ticking the box during load does
        ' not raise ForwardGridEvent.
        RemoveHandler uchkShowVariances.CheckedChanged, AddressOf ForwardGridEvent
        uchkShowVariances.Checked = True
        AddHandler uchkShowVariances.CheckedChanged, AddressOf ForwardGridEvent

        Call LoadSiteList()
        SetupGrid()
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        IsInitialized = False
    End Sub

    Private Sub RunRefreshWithProgress(sender As Object, e As EventArgs)
        SetupGrid()
        ' Equal dates are accepted. If the start date is after the end date, a string-table
        ' message is shown and nothing is refreshed.
        If dtpStartDate.Value <= dtpEndDate.Value Then
            Dim pdlg As ProgressDlg
            ' The dialog calls RefreshInfo. ShowDialog blocks until the dialog closes.
            pdlg = New ProgressDlg("Publishing...", AddressOf RefreshInfo, False)
            Helpers2.SkinModule.SkinFormAndFitScreen(pdlg, True)
            pdlg.ShowDialog()
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(495606), MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Searches Sites in a straight line for the first exact name match and returns that site, or
    ''' Nothing when no site has that name. For example, if the second site matches, intIndex is 1
    ''' and Sites(1) is returned.
    ''' </summary>
    Public Function SiteInfo(Sitename As String) As clAccess.Site
        Dim intIndex As Integer = -1
        Dim intFound As Integer = -1
        For Each clSite As clAccess.Site In _comodFiles.Access.Sites
            intIndex += 1
            If clSite.Name = Sitename Then
                intFound = intIndex
                Exit For
            End If
        Next
        If intFound < 0 Then
            SiteInfo = Nothing
        Else
            SiteInfo = _comodFiles.Access.Sites(intFound)
        End If
    End Function

    ''' <summary>
    ''' Moves the grid contents through the file settings\FilterGrid in the executable's folder, so
    ''' each call overwrites that file.
    ''' </summary>
    Public Sub CopyGrid(ByRef FromGrd As C1.Win.C1FlexGrid.C1FlexGrid, ByRef toGrd As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim cUt As New Utils
        Dim strFilename As String
        Dim strfileGrid As String
        strFilename = Application.ExecutablePath
        ' InStrRev finds the last backslash, and Mid keeps everything up to and including it. For
        ' example, C:\App\WelroDex.exe becomes C:\App\.
        strFilename = Mid(strFilename, 1, InStrRev(strFilename, "\", -1, vbBinaryCompare))
        strfileGrid = strFilename & "settings\FilterGrid"
        FromGrd.WriteXml(strfileGrid)
        toGrd.ReadXml(strfileGrid)

    End Sub

    Public Sub RefreshInfo()
        Dim strOldUsername As String
        Dim strOldSiteName As String
        Dim strSiteName As String
        Dim clSettings As clGarviDexSettings
        Dim clStaffInfo As clStaff
        Dim lstStaff As ObsaTo.Core.StaffList
        Dim intRow As Integer
        Dim intSiteIndex As Integer
        Dim blnOtherSite As Boolean
        Dim strServer As String
        Dim strInstallCode As String
        Dim strStaffUser As String
        Dim clSite As clAccess.Site
        Dim grdSiteList As C1.Win.C1FlexGrid.C1FlexGrid
        Dim strUsername As String
        Dim strMainSiteName As String
        Dim strRowSite As String

        ' The user and default site are saved here so they can be restored after the loop has
        ' switched between sites.
        IsInitialized = True
        strOldUsername = App.RosterHelpers.CurrentUsername
        strOldSiteName = App.RosterHelpers.DefaultSiteName
        strMainSiteName = _comodFiles.Access.MainSiteName
        strSiteName = ""
        ' Keep a copy of the settings before the loop, because each ticked site rereads them into
        ' _comodFiles.GarviDex. The copy is put back after the loop.
        clSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        clStaffInfo = Nothing
        lstStaff = New ObsaTo.Core.StaffList()
        ' Repainting of grdExceptions is held off until EndUpdate at the end of the method.
        grdExceptions.BeginUpdate()
        grdSiteList = grdsites
        ' The loop starts at 1, which skips header row 0.
        For intRow = 1 To grdSiteList.Rows.Count - 1
            strRowSite = CStr(grdsites.Rows(intRow)(StringTable.StringTable.GetMessageText(320590)))
            If CBool(grdSiteList.Rows(intRow)(StringTable.StringTable.GetMessageText(320574))) Then
                strSiteName = CStr(grdSiteList.Rows(intRow)(StringTable.StringTable.GetMessageText(320590)))
                ' Counts the sites that come before the first matching name, which gives the index
                ' used when connecting to a site other than the main one.
                intSiteIndex = 0
                For Each clListSite As clAccess.Site In _comodFiles.Access.Sites
                    If clListSite.Name = strSiteName Then Exit For
                    intSiteIndex += 1
                Next
                ' If the ticked site is the original default site and not the main site, it is
                ' reconnected only when another site's connection is open at that point.
                blnOtherSite = (strSiteName <> strOldSiteName) OrElse (App.RosterHelpers.DefaultSiteName <> strOldSiteName)
                strServer = _comodFiles.AppCredentials.Server
                strUsername = _comodFiles.AppCredentials.Username
                strInstallCode = _comodFiles.AppCredentials.InstallCode
                ' Five or more command line arguments replace the stored credentials. Indexes 0, 3
                ' and 4 are read.
                If My.Application.CommandLineArgs.Count > 4 Then
                    strServer = My.Application.CommandLineArgs(0)
                    strUsername = My.Application.CommandLineArgs(3)
                    strInstallCode = My.Application.CommandLineArgs(4)
                End If
                strStaffUser = ""
                ' The main site uses the application credentials, or the command-line ones. Other
                ' sites use their own stored server, username and install code.
                If strSiteName = _comodFiles.Access.MainSiteName Then
                    StartupHelpers.StartupTasks.ConnectToSite(Nothing, strServer & StringTable.StringTable.GetMessageText(210402), _comodFiles.Paths(strServer & StringTable.StringTable.GetMessageText(210402), strUsername), strUsername, strInstallCode, False)
                    App.RosterHelpers.CurrentUsername = strUsername
                    App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName
                    strStaffUser = strUsername
                ElseIf blnOtherSite Then
                    clSite = _comodFiles.Access.Sites(intSiteIndex)
                    StartupHelpers.StartupTasks.ConnectToSite(Nothing, clSite.Server & StringTable.StringTable.GetMessageText(210402), _comodFiles.Paths(clSite.Server & StringTable.StringTable.GetMessageText(210402), clSite.Username), clSite.Username, clSite.InstallCode, False)
                    App.RosterHelpers.CurrentUsername = clSite.Username
                    App.RosterHelpers.DefaultSiteName = clSite.Name
                    strStaffUser = clSite.Username
                    clSite = Nothing
                End If
                ' Rereads the settings of the site that is now connected, which overwrites
                ' _comodFiles.GarviDex.
                _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, False, enumStatus.OK, True)
                ' Public holidays, roster dates and the staff combo are loaded only when ReadStaff
                ' succeeds. The same lstStaff object and the pre-loop settings copy are passed for
                ' every site.
                If _comodSerialise.ReadStaff(Nothing, _comodMain.gbUsingSiteLevelDepartments, False, strStaffUser, clStaffInfo, Nothing, lstStaff, False, True, True, True, True, False, False, Nothing, False) Then
                    _comodSerialise.ReadPubHols(Nothing, "", False, True, True, True, True)
                    GetRosterDatesrange(strStaffUser, clStaffInfo, lstStaff, clSettings)
                    LoadStaffCombo(clStaffInfo, lstStaff)
                End If
            End If
        Next
        grdSiteList = Nothing
        StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)
        ' Puts back the settings that were saved before the loop.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(clSettings)
        _comodSerialise.ReadDepartments(Nothing, False, False, True)
        ' After the user and default site are restored, the public holidays are read again for the
        ' original site.
        App.RosterHelpers.CurrentUsername = strOldUsername
        App.RosterHelpers.DefaultSiteName = strOldSiteName
        _comodSerialise.ReadPubHols(Nothing, "", False, True, True, True, True)
        ' The results are copied into ResultGrid before DoFiltering is called.
        CopyGrid(grdExceptions, ResultGrid)
        DoFiltering()
        grdExceptions.EndUpdate()
        IsInitialized = False
    End Sub

End Class
End Namespace
