' Code for a form that collects timesheets from several sites and shows them in one grid. Loading
' fills the site list and the grid. Refresh checks the date range and hands RefreshInfo to a
' progress dialog. RefreshInfo connects to each ticked site in turn and reads its settings, staff,
' public holidays and timesheets, grouping staff entries by the user of that site's connection. It
' then restores the saved settings, user and default site, rebuilds the timesheet grid, copies it
' into _resultGrid and filters it, with _filteringSuspended set True while the data is rebuilt.
Imports System.IO
Imports System.Collections.Generic

Imports C1.Win.C1FlexGrid
Imports VB = Microsoft.VisualBasic
Imports C1.C1Pdf
Imports System.Xml.Serialization
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmMultiSiteTimeSheets
    Inherits System.Windows.Forms.Form

    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As Form

        ' Turns off the check that raises an exception, mainly while debugging, when a control is
        ' used from a thread other than the one that created it.
        CheckForIllegalCrossThreadCalls = False
        ' When maximised, the form fills the working area of the screen it is on, so it stays
        ' clear of the taskbar.
        Me.MaximizedBounds = Screen.GetWorkingArea(Me)

        LoadSiteList()
        SetupGrid()

        frm = Me

        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)

        ' Cleared only after the site list and grid are set up and the form is skinned.
        _filteringSuspended = False
    End Sub

    Private Sub HandleRefreshClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As Form

        ' The grid is reset before the dates are checked, so it is emptied even when the date
        ' range is rejected.
        SetupGrid()

        ' Equal start and end dates pass this check; only a start date after the end date is
        ' refused.
        If dtpStartDate.Value > dtpEndDate.Value Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Start date must be earlier than end date.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' RefreshInfo is passed to the dialog as a delegate, and the dialog is shown modally.
        frm = New ProgressDlg(StringTable.StringTable.GetMessageText(516638), AddressOf RefreshInfo, False)
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Searches by exact name, so the match is case-sensitive. Cnt stops on the match or ends on
    ''' the last index. For sites A, B and C, a search for B leaves Cnt = 1. A search for D leaves
    ''' Cnt = 2, and since C is not D, Nothing is returned. An empty list leaves Cnt at -1, which
    ''' also gives Nothing.
    ''' </summary>
    Public Function SiteInfo(ByVal Sitename As String) As clAccess.Site
        Dim Cnt As Integer
        Dim site As clAccess.Site

        Cnt = -1
        For Each site In _comodFiles.Access.Sites
            Cnt += 1
            If site.Name = Sitename Then
                Exit For
            End If
        Next

        If Cnt >= 0 AndAlso _comodFiles.Access.Sites(Cnt).Name = Sitename Then
            Return (_comodFiles.Access.Sites(Cnt))
        Else
            Return (Nothing)
        End If
    End Function

    ''' <summary>
    ''' Copies one grid into the other by writing it to an XML file and reading that file back.
    ''' </summary>
    Public Sub CopyGrid(ByRef FromGrd As C1.Win.C1FlexGrid.C1FlexGrid, ByRef toGrd As C1.Win.C1FlexGrid.C1FlexGrid)
        Dim Util As New Utils
        Dim stmpfile As String
        Dim stmpfile1 As String

        stmpfile = System.IO.Path.GetTempFileName
        ' Keeps the path up to and including the dot, so C:\Temp\tmp1A2B.tmp becomes
        ' C:\Temp\tmp1A2B. and the suffix below is added after the dot.
        stmpfile = Mid(stmpfile, 1, InStrRev(stmpfile, ".tmp"))
        stmpfile1 = stmpfile & StringTable.StringTable.GetMessageText(510600)
        FromGrd.WriteXml(stmpfile1)
        toGrd.ReadXml(stmpfile1)
        ' Both the scratch file and the empty .tmp file that GetTempFileName made are removed.
        System.IO.File.Delete(stmpfile1)
        ' Adding "tmp" back onto the dotted stem rebuilds the name of the empty file that
        ' GetTempFileName created.
        System.IO.File.Delete(stmpfile & "tmp")
    End Sub

    Public Sub RefreshInfo()
        Dim Sitename As String
        Dim UName As String
        Dim ov As clGarviDexSettings
        Dim Staffv4 As clStaff
        Dim StaffV21 As ObsaTo.Core.StaffList
        Dim grd As C1.Win.C1FlexGrid.C1FlexGrid
        Dim ThisRow As Integer
        Dim Cnt As Integer
        Dim NotApp As Boolean
        Dim MainSiteName As String
        Dim ProperName As String
        Dim Username As String
        Dim SiteInstallCode As String
        Dim OrigUsername As String
        Dim OrigSiteName As String
        Dim ServerName As String
        Dim site As clAccess.Site
        Dim StaffEntry As clStaff.Entry
        Dim EntryName As String

        _filteringSuspended = True

        ' The current user and default site are saved here because each site connection below
        ' overwrites them.
        OrigUsername = App.RosterHelpers.CurrentUsername
        OrigSiteName = App.RosterHelpers.DefaultSiteName
        MainSiteName = _comodFiles.Access.MainSiteName
        ProperName = ""

        ' Each site's settings read overwrites _comodFiles.GarviDex. This copy is restored
        ' afterwards and is also passed to GetTimeSheets.
        ov = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)

        Staffv4 = Nothing
        StaffV21 = New ObsaTo.Core.StaffList

        _submissionsByKey.Clear()
        grdTimeSheets.BeginUpdate()

        grd = grdsites
        _staffByCode.Clear()

        ' Row 0 is the header row, so data rows start at 1. Only rows whose tick column is true
        ' are processed.
        For ThisRow = 1 To grd.Rows.Count - 1
            Sitename = CStr(grdsites.Rows(ThisRow)(StringTable.StringTable.GetMessageText(320590)))

            If CBool(grd.Rows(ThisRow)(StringTable.StringTable.GetMessageText(320574))) Then
                ProperName = CStr(grd.Rows(ThisRow)(StringTable.StringTable.GetMessageText(320590)))

                ' Cnt ends as the position in Access.Sites of the site named on this row, for use
                ' in the non-main branch below.
                Cnt = 0
                For Each site In _comodFiles.Access.Sites
                    If site.Name = ProperName Then
                        Exit For
                    End If
                    Cnt += 1
                Next

                ' A ticked site that is the currently connected site but not the main site is read
                ' over the current connection, without reconnecting.
                NotApp = (ProperName <> App.RosterHelpers.DefaultSiteName)

                ServerName = _comodFiles.AppCredentials.Server
                UName = _comodFiles.AppCredentials.Username
                SiteInstallCode = _comodFiles.AppCredentials.InstallCode
                ' When at least five command-line arguments are given, arguments 0, 3 and 4
                ' replace the server, user and install code.
                If My.Application.CommandLineArgs.Count > 4 Then
                    ServerName = My.Application.CommandLineArgs(0)
                    UName = My.Application.CommandLineArgs(3)
                    SiteInstallCode = My.Application.CommandLineArgs(4)
                End If

                Username = WelroDex.Cloud.Session.modSession.Username

                ' The main site is reached with the application credentials. After connecting, the
                ' current user is taken from the session when any command-line argument is given,
                ' and otherwise from GetOriginalUsername.
                If ProperName = _comodFiles.Access.MainSiteName Then
                    'We are processing on the Master Site
                    StartupHelpers.StartupTasks.ConnectToSite(Nothing, ServerName & StringTable.StringTable.GetMessageText(210402), _comodFiles.Paths(ServerName & StringTable.StringTable.GetMessageText(210402), UName), UName, SiteInstallCode, False)

                    If My.Application.CommandLineArgs.Count > 0 Then
                        App.RosterHelpers.CurrentUsername = WelroDex.Cloud.Session.modSession.Username
                        App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName
                    Else
                        App.RosterHelpers.CurrentUsername = GetOriginalUsername()
                        App.RosterHelpers.DefaultSiteName = _comodFiles.Access.MainSiteName
                    End If
                    Username = App.RosterHelpers.CurrentUsername

                ElseIf NotApp Then
                    site = _comodFiles.Access.Sites(Cnt)
                    StartupHelpers.StartupTasks.ConnectToSite(Nothing, site.Server & StringTable.StringTable.GetMessageText(210402), _comodFiles.Paths(site.Server & StringTable.StringTable.GetMessageText(210402), site.Username), site.Username, site.InstallCode, False)
                    App.RosterHelpers.CurrentUsername = site.Username
                    App.RosterHelpers.DefaultSiteName = site.Name
                    Username = site.Username
                    site = Nothing
                End If

                ' Reads this site's settings into _comodFiles.GarviDex, replacing those of the
                ' previous site.
                _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, False, WelroDex.Cloud.Session.modSession.enumStatus.OK, True)

                'Get current staff details
                If _comodSerialise.ReadStaff(Nothing, _comodMain.gbUsingSiteLevelDepartments, False, WelroDex.Cloud.Session.modSession.Username, Staffv4, Nothing, StaffV21, False, True, True, True, True, False, False, Nothing, False) Then
                    'Get Public holidays
                    _comodSerialise.ReadPubHols(Nothing, "", False, True, True, True, True)

                    ' Timesheets are read with the settings saved in ov, not with the site
                    ' settings just loaded.
                    GetTimeSheets(Username, Staffv4, StaffV21, ov)
                    LoadStaffCombo(Staffv4, StaffV21)

                    ' Entries are keyed by the user of the site connection, so sites reached with
                    ' the same user share one clStaff list and one name list.
                    For Each StaffEntry In Staffv4
                        If Not _staffByCode.Keys.Contains(Username) Then
                            _staffByCode.Add(Username, New clStaff)
                        End If
                        _staffByCode(Username).Add(StaffEntry)

                        EntryName = StaffEntry.FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False)

                        If Not _entryNamesByUser.Keys.Contains(Username) Then
                            _entryNamesByUser.Add(Username, New SortedList(Of String, String))
                            _entryCodesByUser.Add(Username, New List(Of String))
                        End If

                        ' When a code is already present, the first name recorded for it is kept
                        ' and later names are ignored.
                        If Not _entryNamesByUser(Username).ContainsKey(StaffEntry.Code) Then
                            _entryNamesByUser(Username).Add(StaffEntry.Code, EntryName)
                        End If

                        If StaffEntry.IsNonPayrollEntry Then
                            _entryCodesByUser(Username).Add(StaffEntry.Code)
                        End If
                    Next
                End If
            End If
        Next

        grd = Nothing

        StartupHelpers.StartupTasks.ShowNoMainSite(Me, True, False)

        ' A fresh clone of ov is stored, so ov itself is not shared with _comodFiles.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(ov)
        ' Departments and public holidays are read again once the original settings, user and site
        ' are back.
        _comodSerialise.ReadDepartments(Nothing, False, False, True)

        ' The user is set back to the one saved in OrigUsername.
        App.RosterHelpers.CurrentUsername = OrigUsername
        App.RosterHelpers.DefaultSiteName = OrigSiteName

        _comodSerialise.ReadPubHols(Nothing, "", False, True, True, True, True)

        ' The grid is processed before it is copied, and _resultGrid gets the unfiltered rows
        ' before DoFiltering runs on grdTimeSheets.
        ProcessTimeSheets()
        CopyGrid(grdTimeSheets, _resultGrid)

        DoFiltering()

        grdTimeSheets.EndUpdate()

        ' Filtering is allowed again only after EndUpdate has let the grid redraw.
        _filteringSuspended = False
    End Sub
End Class
End Namespace
