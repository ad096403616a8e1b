' RefreshInfo walks the ticked rows of the sites grid and switches the connection to each chosen
' site in turn. For each site it reads that site's settings, staff, public holidays and
' timesheets, and caches copies of global settings, allowances, departments, staff and staff names
' under the username used for that site. The shared state (current username, default site,
' GarviDex settings, departments, global settings) is overwritten per site. It is therefore saved
' first and restored after the loop, before the timesheets are processed and filtered. The
' timesheet grid stays inside BeginUpdate/EndUpdate throughout.
#Region " Imports "

Option Explicit On
Option Strict On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports System.Data.OleDb
Imports System.Xml.Serialization

#End Region

Namespace WelroDex
Partial Public Class frmJobsByRole
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set True at the start of RefreshInfo and False only at its end, so it is True while site
    ''' connections are being switched.
    ''' </summary>
    Private mblnNotMain As Boolean
    ''' <summary>
    ''' Departments cloned per username while connected to each site; when a username appears for
    ''' more than one site, the first copy is kept.
    ''' </summary>
    Private mslDepartments As SortedList(Of String, clDepartments)

    Public Sub RefreshInfo()

        Dim blnOtherSite As Boolean
        Dim objSettings As clGarviDexSettings
        Dim objStaff As clStaff
        Dim objStaffList As ObsaTo.Core.StaffList
        Dim objGrid As C1FlexGrid
        Dim intRowCount As Integer
        Dim intRow As Integer
        Dim intSite As Integer
        Dim objSite As clAccess.Site
        Dim strSite As String
        Dim strDefaultSite As String
        Dim strDefaultUser As String
        Dim strServer As String
        Dim strSiteUser As String
        Dim strInstallCode As String
        Dim strUsername As String
        Dim objStaffExt As clStaffExt
        Dim objAllowances As clSiteSettings.clAllowances
        Dim clsDepartments As clDepartments
        Dim clsGlobalSettings As clGlobalSettings
        Dim objEntry As clStaff.Entry
        Dim strName As String

        mblnNotMain = True

        ' Captured before the loop because each site overwrites DefaultSiteName and
        ' CurrentUsername; they are put back after the loop.
        strDefaultSite = App.RosterHelpers.DefaultSiteName
        strDefaultUser = App.RosterHelpers.CurrentUsername

        strSite = ""

        'Get the original settings

        objSettings = _comodMain.Clone(_comodFiles.GarviDex)

        objStaff = Nothing
        objStaffList = New ObsaTo.Core.StaffList

        ' The per-refresh caches start empty; _nestedSettings is not cleared here, so names
        ' gathered by earlier refreshes remain.
        SubmittedBySite.Clear()
        ColumnNames.Clear()
        mslDepartments.Clear()
        _allowancesByKey.Clear()
        _globalSettingsByKey.Clear()

        Cursor = Cursors.WaitCursor

        grdTimeSheets.BeginUpdate()

        objGrid = grdSites

        _staffByName.Clear()
        _extendedStaffByName.Clear()

        ' Row 0 is the header, so the loop runs from 1 to Count - 1; a header plus three sites
        ' gives Count 4 and rows 1 to 3.
        intRowCount = objGrid.Rows.Count - 1

        For intRow = 1 To intRowCount

            If (CBool(objGrid.Rows(intRow).Item(StringTable.GetMessageText(320574)))) Then

                strSite = CStr(objGrid.Rows(intRow).Item(CStr(LookupItem(320590))))

                intSite = 0

                ' intSite becomes the position of the named site, e.g. sites A, B, C with strSite
                ' B gives 1; with no match it ends equal to the number of sites.
                For Each objCurrent As clAccess.Site In _comodFiles.Access.Sites

                    If (objCurrent.Name = strSite) Then

                        Exit For

                    End If

                    intSite += 1

                Next

                ' Compared with the site currently connected, which the loop changes. A ticked
                ' row that is that site but not the main site takes neither branch below.
                blnOtherSite = (strSite <> App.RosterHelpers.DefaultSiteName)

                strServer = _comodFiles.AppCredentials.Server
                strSiteUser = _comodFiles.AppCredentials.Username
                strInstallCode = _comodFiles.AppCredentials.InstallCode

                ' Command-line arguments replace the stored credentials when there are at least
                ' five entries.
                If (My.Application.CommandLineArgs.Count > 4) Then

                    ' Arguments 0, 3 and 4 supply server, username and install code; arguments 1
                    ' and 2 are not read here.
                    strServer = My.Application.CommandLineArgs(0)
                    strSiteUser = My.Application.CommandLineArgs(3)
                    strInstallCode = My.Application.CommandLineArgs(4)

                End If

                ' Kept as the username when a ticked row takes neither branch below.
                strUsername = Cloud.Session.modSession.Username

                If (strSite = _comodFiles.Access.MainSiteName) Then

                    'Main site

                    StartupHelpers.StartupTasks.ConnectToSite(Nothing, strServer & CStr(LookupItem(210402)), CStr(_comodFiles.Paths(strServer & CStr(LookupItem(210402)), strSiteUser)), strSiteUser, strInstallCode, False)

                    ' With any command-line argument the session username is used, otherwise the
                    ' original session username, so these two paths can cache under different
                    ' keys.
                    If (My.Application.CommandLineArgs.Count > 0) Then

                        App.RosterHelpers.CurrentUsername = Cloud.Session.modSession.Username
                        App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName

                    Else

                        App.RosterHelpers.CurrentUsername = Cloud.Session.modSession.OrigUsername
                        App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName

                    End If

                    strUsername = App.RosterHelpers.CurrentUsername

                ElseIf (blnOtherSite) Then

                    'Site. Get settings

                    objSite = _comodFiles.Access.Sites(intSite)

                    StartupHelpers.StartupTasks.ConnectToSite(Nothing, objSite.Server & StringTable.GetMessageText(210402), _comodFiles.Paths(objSite.Server & StringTable.GetMessageText(210402), objSite.Username), objSite.Username, objSite.InstallCode, False)

                    App.RosterHelpers.CurrentUsername = objSite.Username
                    App.RosterHelpers.DefaultSiteName = objSite.Name

                    strUsername = objSite.Username

                    objSite = Nothing

                End If

                ' Overwrites _comodFiles.GarviDex; the clone taken before the loop is put back
                ' after it.
                _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, False, Cloud.Session.modSession.enumStatus.OK, True)

                ' Global settings are cached only when the read succeeds, and only the first copy
                ' per username is kept.
                If (_comodSerialise.ReadGlobalSettings(Nothing, False, True, True, False)) Then

                    If (_globalSettingsByKey.ContainsKey(strUsername) = False) Then

                        clsGlobalSettings = _comodMain.Clone(_comodFiles.GlobalSettings)

                        _globalSettingsByKey.Add(strUsername, clsGlobalSettings)

                    End If

                End If

                objStaffExt = Nothing

                ' Staff, allowances, departments and timesheets are gathered only when the staff
                ' read succeeds; otherwise the site adds at most its global settings.
                If (_comodSerialise.ReadStaff(Nothing, _comodMain.gbUsingSiteLevelDepartments, False, strUsername, objStaff, Nothing, objStaffList, False, True, True, True, True, False, False, objStaffExt, False)) Then

                    _comodSerialise.ReadPubHols(Nothing, "", False, True, True, True, True)

                    GetTimeSheets(strUsername, objStaff, objStaffList, objSettings)

                    objAllowances = _comodMain.Clone(_comodFiles.SiteSettings.Allowances)

                    If (_allowancesByKey.Keys.Contains(strUsername) = False) Then

                        _allowancesByKey.Add(strUsername, objAllowances)

                    End If

                    clsDepartments = _comodMain.Clone(_comodFiles.Depts)

                    If (mslDepartments.Keys.Contains(strUsername) = False) Then

                        mslDepartments.Add(strUsername, clsDepartments)

                    End If

                    LoadStaffCombo(objStaff, objStaffList)

                    ' Entries from every site read under the same username accumulate in one
                    ' clStaff; the extended staff object is stored only when the username is first
                    ' seen.
                    For Each objEntry In objStaff

                        If (_staffByName.Keys.Contains(strUsername) = False) Then

                            _staffByName.Add(strUsername, New clStaff)
                            _extendedStaffByName.Add(strUsername, objStaffExt)

                        End If

                        _staffByName(strUsername).Add(objEntry)

                        ' The negated ShowSurnameLast option decides the name order; for a staff
                        ' code already recorded for this username, the first name is kept.
                        strName = objEntry.FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)

                        If (_nestedSettings.Keys.Contains(strUsername) = False) Then

                            _nestedSettings.Add(strUsername, New SortedList(Of String, String))

                        End If

                        If (_nestedSettings(strUsername).ContainsKey(objEntry.Code) = False) Then

                            _nestedSettings(strUsername).Add(objEntry.Code, strName)

                        End If

                    Next

                End If

            End If

        Next

        objGrid = Nothing

        ' Runs after the connections have been switched for every ticked site and before the
        ' original settings are put back.
        StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)

        'Store this here

        _comodFiles.GarviDex = _comodMain.Clone(objSettings)

        ' Departments and global settings are reread because the loop left the last site's values
        ' loaded.
        _comodSerialise.ReadDepartments(Nothing, False, False, True)
        _comodSerialise.ReadGlobalSettings(Nothing, False, True, True, False)

        App.RosterHelpers.CurrentUsername = strDefaultUser
        App.RosterHelpers.DefaultSiteName = strDefaultSite

        ' Public holidays are reread only after the original user and site are restored, so they
        ' match the starting context.
        _comodSerialise.ReadPubHols(Nothing, "", False, True, True, True, True)

        ' Runs once, after every site has been read and the original settings are restored.
        ProcessTimeSheets()

        Cursor = Cursors.Default

        ' The filter is applied while the grid is still inside BeginUpdate, so the grid redraws
        ' once at EndUpdate.
        DoFiltering()

        grdTimeSheets.EndUpdate()

        mblnNotMain = False

    End Sub

End Class
End Namespace
