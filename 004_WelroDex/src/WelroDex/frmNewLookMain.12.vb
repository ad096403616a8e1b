' Manages what happens when the main form closes, tears down its child windows, and gathers
' rosters from several sites. A close request in Alerts view acts as a back step: a detail state
' moves to its parent menu, the view reloads and the close is cancelled. LoadRostersForDate
' connects to each site in turn and reads its settings. For each site that is not a payroll bureau
' it calls ReadSiteRoster, which adds one entry to App.RosterHelpers.RosterEntries. Afterwards it
' logs back in as the session user and restores the settings it saved at the start. ResetMainView
' uses the same menu mapping as the closing handler.
Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits Form

    ''' <summary>
    ''' CloseChildForms is reached only when no branch cancels the close. This happens in Alerts
    ''' view when the state is outside the three detail ranges, in RosterEdit when the display state
    ''' is Normal, and in Options after the upload.
    ''' </summary>
    Private Sub OnMainFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Not IsNewLookEnabled() Then
            e.Cancel = True
            Return
        End If

        If _viewMode = ViewMode.Alerts Then
            Select Case _alertLoadState
                ' An enum range matches by underlying value, so any member declared between
                ' HomeDetail1 and HomeDetail4 also lands here; reordering the enum changes which
                ' states match.
                Case AlertLoadState.HomeDetail1 To AlertLoadState.HomeDetail4
                    _alertLoadState = AlertLoadState.Home
                    SetStaticFlag(False)
                    LoadMainView(Date.MinValue, Date.MinValue)
                    ' Only the Home branch refreshes the alert count; the roster and staff
                    ' branches reload the view without it.
                    RefreshAlertCount()
                    e.Cancel = True
                    Return

                Case AlertLoadState.RosterDetail1 To AlertLoadState.RosterDetail3
                    ' The same user test appears in ResetMainView; change both together or the two
                    ' paths will send a user to different menus.
                    If ContainsText(_loggedInUser, GetResourceByIndex(837146)) Then
                        _alertLoadState = AlertLoadState.ManagerMenu
                    Else
                        _alertLoadState = AlertLoadState.RosterMenu
                    End If
                    SetStaticFlag(False)
                    LoadMainView(Date.MinValue, Date.MinValue)
                    SetCancel(e, True)
                    Return

                Case AlertLoadState.StaffDetail1 To AlertLoadState.StaffDetail3
                    _alertLoadState = AlertLoadState.StaffMenu
                    SetStaticFlag(False)
                    LoadMainView(Date.MinValue, Date.MinValue)
                    SetCancel(e, True)
                    Return
            End Select

        ElseIf _viewMode = ViewMode.RosterEdit Then
            If _currentState <> DisplayState.Normal Then
                _currentState = DisplayState.Normal
                ' The autosave is deleted before the reload, so leaving a non-Normal edit state
                ' through close discards it.
                DeleteAutoSave()
                LoadMainView(Date.MinValue, Date.MinValue)
                SetCancel(e, True)
                Return
            End If

        ElseIf _viewMode = ViewMode.Options Then
            UploadLocalOptions(Me)
        End If

        CloseChildForms()

    End Sub

    ''' <summary>
    ''' Each block checks one held child form, closes it and clears the stored reference. Forms
    ''' close in block order.
    ''' </summary>
    Private Sub CloseChildForms()

        If GetSalesList(Me) IsNot Nothing Then
            CloseForm(GetPayrollForm())
            OpenPayrollApi(Me, Nothing)
        End If

        If GetPayrollButton(Me) IsNot Nothing Then
            GetPayrollButton(Me).Close()
            SetRosterListForm(Nothing)
        End If

        If GetRosterList(Me) IsNot Nothing Then
            GetTemplateListForm().Close()
            SetTemplateListForm(Nothing)
        End If

        If GetMainContext(Me) IsNot Nothing Then
            CloseForm(GetMainContext(Me))
            SetLeaveTemplateListForm(Nothing)
        End If

        If GetRotationListForm() IsNot Nothing Then
            GetRotationList(Me).Close()
            ShowRotationList(Me, Nothing)
        End If

        If GetTimesheetList(Me) IsNot Nothing Then
            CloseForm(GetTimesheetList(Me))
            OpenTimesheetList(Me, Nothing)
        End If

        If GetBudgetList(Me) IsNot Nothing Then
            CloseTimesheet(GetBudgetList(Me))
            SetTimesheetView(Nothing)
        End If

        ' Clearing the field after closing means a second call skips this form instead of closing
        ' it again.
        If _printSettings IsNot Nothing Then
            _printSettings.Close()
            _printSettings = Nothing
        End If

        If StaffNonPayrollForm IsNot Nothing Then
            CloseForm(StaffNonPayrollForm)
            StaffNonPayrollForm = Nothing
        End If

        If ReportsForm IsNot Nothing Then
            ReportsForm.Close()
            ReportsForm = Nothing
        End If

        If ClockListForm IsNot Nothing Then
            ClockListForm.Close()
            ClockListForm = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reads rosters for every site except the default one. Each successful read appends one entry
    ''' to RosterEntries.
    ''' </summary>
    Private Sub LoadRostersForDate(ByVal weekStartDate As Date)
        Dim blnReadSettings As Boolean
        Dim objSettings As clGarviDexSettings
        Dim strSiteName As String
        Dim strSessionUser As String
        Dim strServer As String
        Dim strUsername As String
        Dim strInstallCode As String
        Dim objSite As clAccess.Site

        ' With zero sites nothing is connected, cloned or read, and RosterEntries is left as it
        ' was.
        If GetSiteListCount(_comodFiles.Access.Sites) <= 0 Then Return

        blnReadSettings = False
        ' ReadGarviDexSettings overwrites _comodFiles.GarviDex for every site read. This copy is
        ' restored at the end.
        objSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
        strSiteName = App.RosterHelpers.DefaultSiteName
        ' Captured before any site connection changes the login; it is used to log back in at the
        ' end.
        strSessionUser = Cloud.Session.modSession.Username
        GetSessionHost()
        strServer = _comodFiles.AppCredentials.Server
        strUsername = _comodFiles.AppCredentials.Username
        strInstallCode = _comodFiles.AppCredentials.InstallCode

        ' If at least five command-line arguments are present, indices 0, 3 and 4 give the
        ' server, username and install code.
        If GetReadOnlyCount(GetApplication().CommandLineArgs) > 4 Then
            strServer = My.Application.CommandLineArgs(0)
            strUsername = GetApplication().CommandLineArgs(3)
            strInstallCode = My.Application.CommandLineArgs(4)
        End If

        If strSiteName <> _comodFiles.Access.MainSiteName Then
            ' Until the first successful connection the form is passed as owner; after that
            ' Nothing is passed. If the connection fails, this site is skipped without any
            ' message.
            If StartupHelpers.StartupTasks.ConnectToSite(If(blnReadSettings, Nothing, Me), ConcatStrings(strServer, GetResourceByIndex(210402)), GetRosterPathValue(_comodFiles.Paths, strServer & StringTable.StringTable.GetMessageText(210402), strUsername), strUsername, strInstallCode, False) Then
                blnReadSettings = True
                If _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, False, Cloud.Session.modSession.enumStatus.OK, False) Then
                    ' Settings of a payroll-bureau location are still read into
                    ' _comodFiles.GarviDex, but no roster is taken from it.
                    If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                        ReadSiteRoster(weekStartDate, _comodFiles.Access.MainSiteName, strUsername)
                    End If
                End If
            End If
        End If

        For intSiteIndex As Integer = 0 To _comodFiles.Access.Sites.Count - 1

            ' A site whose name compares equal to the default site name is skipped; every other
            ' site is connected to in list order.
            If CompareStrings(strSiteName, _comodFiles.Access.Sites(intSiteIndex).Name, False) <> 0 Then

                objSite = _comodFiles.Access.Sites(intSiteIndex)

                If StartupHelpers.StartupTasks.ConnectToSite(If(blnReadSettings, Nothing, Me), ConcatStrings(objSite.Server, GetResourceByIndex(210402)), GetRosterPathValue(_comodFiles.Paths, ConcatStrings(objSite.Server, StringTable.StringTable.GetMessageText(210402)), objSite.Username), objSite.Username, objSite.InstallCode, False) Then
                    blnReadSettings = True
                    If _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, False, Cloud.Session.modSession.enumStatus.OK, False) Then
                        If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                            ReadSiteRoster(weekStartDate, _comodFiles.Access.Sites(intSiteIndex).Name, _comodFiles.Access.Sites(intSiteIndex).Username)
                        End If
                    End If
                End If

            End If

        Next

        ' Switches back to the original session user, so code that runs after this method uses the
        ' starting login rather than the last site's.
        ForceLoginWithDetails("", strSessionUser, "", True)

        ' Clones again so that _comodFiles.GarviDex does not share the saved object.
        _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(objSettings)

        ' Each ReadSiteRoster call rereads availability for its own site, so it is read once more
        ' here after switching back.
        _comodSerialise.ReadAvailability(Me, False, False, True)

    End Sub

    ''' <summary>
    ''' When the site is a centralised payroll bureau that allows staff in several stores, the
    ''' roster is read through _comodSerialise.ReadRoster, which fills objStaff directly. Otherwise
    ''' it reads by site user over a date range and converts the staff list. In both cases the
    ''' roster is converted for printing and stored as one entry.
    ''' </summary>
    Private Sub ReadSiteRoster(weekStartDate As Date, siteName As String, siteUsername As String)
        Dim roster_BAK As clRoster
        Dim rosterv1_0 As SolriNia.Core.Roster
        Dim rosterv2_1 As ObsaTo.Core.Roster
        Dim objStaff As clStaff
        Dim staffListv2_1 As ObsaTo.Core.StaffList

        roster_BAK = New clRoster
        rosterv1_0 = New SolriNia.Core.Roster()
        rosterv2_1 = New ObsaTo.Core.Roster()
        objStaff = New clStaff
        staffListv2_1 = New ObsaTo.Core.StaffList

        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores Then

            _comodSerialise.ReadRoster(Nothing, weekStartDate, objStaff, staffListv2_1, rosterv1_0, Nothing, rosterv2_1, Nothing, roster_BAK, False, True, True, False, True, False)

        Else

            ' The end date is the start plus 13 days for a fortnightly roster or plus 6 for a
            ' weekly one. A start on day 1 therefore covers days 1 to 14 or days 1 to 7,
            ' inclusive.
            RosterUtilsv2_0.modAPIRosterv2_0.ReadWithStaff(Nothing, siteUsername, weekStartDate, weekStartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), Nothing, rosterv2_1, staffListv2_1, False)

            objStaff = ConvertStaffForPrinting(staffListv2_1)

        End If

        _comodSerialise.ReadAvailability(Me, False, False, True)

        ' Replaces the empty roster created above; only the converted result is kept.
        roster_BAK = ConvertRosterForPrinting(weekStartDate, rosterv2_1)

        ' Pairs the site name with the converted roster, the staff and _comodFiles.Avail as it
        ' stands after this site's availability read.
        App.RosterHelpers.RosterEntries.Add(New App.RosterHelpers.RosterEntry(siteName, roster_BAK, _comodFiles.Avail, objStaff))

    End Sub

    Private Sub SendRosterToApi()
        ' Passes the roster in both its v1 and v2.0 API forms, both taken from the same list
        ' object, along with the current roster type.
        App.RosterHelpers.SaveRoster(Me, GetRosterApiV1(GetLeaveTemplateList(Me)), GetLeaveTemplateList(Me).GetRosterAPIv2_0(), App.RosterHelpers.RosterType)
    End Sub

    Private Sub RefreshRosterForDate(ByVal weekStartDate As Date) Handles RosterListForm.SelectedDate
        ' Runs whenever the roster list form raises SelectedDate, always with False as the second
        ' argument.
        RefreshRoster(weekStartDate, False)
    End Sub

    Private Sub ResetMainView()

        ' Unlike the closing handler, Case Else maps every other state to StaffMenu, including
        ' Home and the menu states themselves.
        Select Case _alertLoadState

            Case AlertLoadState.HomeDetail1 To AlertLoadState.HomeDetail4
                _alertLoadState = AlertLoadState.Home

            Case AlertLoadState.RosterDetail1 To AlertLoadState.RosterDetail3
                If ContainsText(_loggedInUser, GetResourceByIndex(837146)) Then
                    _alertLoadState = AlertLoadState.ManagerMenu
                Else
                    _alertLoadState = AlertLoadState.RosterMenu
                End If

            Case Else
                _alertLoadState = AlertLoadState.StaffMenu

        End Select

        LoadMainView(Date.MinValue, Date.MinValue)
        ' The alert count is refreshed for every state here, not only for home details.
        RefreshAlertCount()

        SetCursor(Me, Cursors.Default)
        ' Both the form cursor and the title bar's wait cursor are reset, which ends any busy
        ' indication set before this call.
        SetUseWaitCursor(CustomTitleBar1, False)

    End Sub

End Class
End Namespace
