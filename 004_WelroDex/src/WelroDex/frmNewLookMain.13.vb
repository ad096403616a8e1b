' Handles switching the main form between the sites a user can reach. Before the site combo
' changes, ApplySiteSelection asks IsNewLookEnabled whether the current view may be left.
' CheckSiteAccess then loads the target site, or the main site, and stores it as the last selected
' site. It closes child forms, reopens the previously selected section, and refreshes the alert
' and calendar counts. If the switch fails, the selection is cancelled and the user's own site is
' loaded again. Each step runs behind a waiting overlay.
Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    Private Function CheckSiteAccess(ByVal pstrUsername As String, ByVal pstrSiteUsername As String) As Boolean

        ' lintSite stays -1 unless the search below finds the site, so -1 marks "not found".
        Dim lintCount As Integer, lintSite As Integer = -1
        ' A site counts as "other" only when its username differs from the stored credentials'
        ' username, and only then is Access.Sites searched.
        Dim lblnOtherSite As Boolean = pstrSiteUsername <> AppCredentials.Username
        Dim lSite As clAccess.Site

        ' find the site in the list of sites the user can access
        If lblnOtherSite Then
            ' Linear search where the first match wins, so with duplicate usernames the earlier
            ' entry is used.
            For lintCount = 0 To Access.Sites.Count - 1
                If Access.Sites.Item(lintCount).Username = pstrSiteUsername Then
                    lintSite = lintCount
                    Exit For
                End If
            Next

            ' If the site is not in the list, the method shows a message and returns False before
            ' any upload or load happens, which lets the caller cancel the selection.
            If lintSite = -1 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Failed to access Site '" & pstrSiteUsername & "' via SwitchToSite WEB API, please contact BridaTo on 0800 555 0199 to resolve the issue.", MsgBoxStyle.OkOnly, Nothing)
                Return False
            End If
        End If

        Using lWaiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            ' Local options are uploaded before any load, so they are pushed for the site being
            ' left.
            UploadLocalOptions(Me)

            If lblnOtherSite Then

                ' The method passes a clone of the list entry. If loading fails, it returns before
                ' the machine settings are saved, so the last selected site keeps its old value.
                If Not App.RosterHelpers.LoadSite(Me, True, _comodMain.Clone(Of clAccess.Site)(Access.Sites(lintSite)), Access.Sites(lintSite).Username, True) Then
                    Return False
                End If

            ElseIf pstrUsername = AppCredentials.Username AndAlso My.Application.CommandLineArgs.Count = 0 Then

                ' This branch runs for the user's own site when no command-line arguments were
                ' given. It shows the no-main-site notice and loads an empty Site, and LoadSite's
                ' result is ignored here.
                StartupHelpers.StartupTasks.ShowNoMainSite(Me, False, True)
                App.RosterHelpers.LoadSite(Me, False, New clAccess.Site, Cloud.Session.modSession.Username, True)

            Else

                ' In the remaining case, the notice is shown only when the caller's username
                ' matches the credentials.
                If pstrUsername = AppCredentials.Username Then
                    StartupHelpers.StartupTasks.ShowNoMainSite(Me, False, False)
                End If

                ' back to the main site
                lSite = New clAccess.Site
                ' The main site is rebuilt from the stored credentials rather than taken from
                ' Access.Sites.
                lSite.Username = AppCredentials.Username
                lSite.Server = AppCredentials.Server

                ' A missing server falls back to a fixed default host.
                If lSite.Server Is Nothing Then

                    lSite.Server = "api.roster.example"

                End If

                lSite.InstallCode = AppCredentials.InstallCode
                lSite.APIKey = AppCredentials.APIKey
                lSite.APISecret = AppCredentials.APISecret
                lSite.Name = Access.MainSiteName

                App.RosterHelpers.LoadSite(Me, True, lSite, Cloud.Session.modSession.Username, True)

            End If

            LoadMachineSettings()

            ' Settings are loaded first so that the save writes back the current values with only
            ' this field changed.
            Machine.LastSelectedSiteForNewLook = pstrSiteUsername

            SaveMachineSettings()

            CloseChildForms()

            ' The first selected section in this order is reopened. Rosters, timesheets and clock
            ' times are skipped at a payroll-bureau location, but staff is not.
            If IsSelected(nlbRosters) AndAlso Not (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
                FindMatchingButton(CType(GetRostersButton(Me), NewLineButton), Nothing)
            ElseIf IsSelected(GetStaffButton(Me)) Then
                FindMatchingButton(CType(GetStaffButton(Me), NewLineButton), Nothing)
            ElseIf IsSelected(GetTimesheetsButton(Me)) AndAlso Not (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
                FindMatchingButton(CType(GetTimesheetsButton(Me), NewLineButton), Nothing)
            ElseIf IsSelected(GetClockTimesLine(Me)) AndAlso Not (GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
                FindMatchingButton(nlbClockTimes, Nothing)
            End If

            RefreshAlertCount()

            ConfigureSportalMenu()

        End Using

        Return True

    End Function

    Private Sub RefreshAlertCount()

        ' At a payroll-bureau location the count is not recalculated and keeps its previous value.
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then Exit Sub

        _alerts = modAlert.Alert(True, Nothing, modEnums.enumRosterType.NORMAL_ROSTER, Nothing, Nothing, Nothing)

        Me.nnoNotify.Count = _alerts.Count

    End Sub

    Private Sub ConfigureSportalMenu()

        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then Exit Sub

        If modSportal.LoadSiteInfo(modSportal.SiteCodeForSportal(), Nothing) Then
            ' The calendar count is updated only when the site is live and leave booking or
            ' availability is enabled. The two flags choose which request types are counted.
            If modSportal.SportalSiteRec.SiteIsLive = StringTable.StringTable.GetMessageText(12138) Then
                If modSportal.SportalSiteRec.LeaveBookingEnabled = StringTable.StringTable.GetMessageText(12138) OrElse modSportal.SportalSiteRec.AvailabilityEnabled = StringTable.StringTable.GetMessageText(12138) Then
                    SetCount(GetCalendarNotify(Me), GetPendingRequestCount(modSportal.eRequestsTypes.CombinedRequests, modSportal.SportalSiteRec.LeaveBookingEnabled = StringTable.StringTable.GetMessageText(12138), modSportal.SportalSiteRec.AvailabilityEnabled = StringTable.StringTable.GetMessageText(12138)))
                End If
            End If
        End If

    End Sub

    Private Sub ApplySiteSelection(ByVal sender As Object, ByVal pintOldIndex As Integer, ByVal pintNewIndex As Integer, ByRef pblnCancel As Boolean) Handles cboSite.SelectedIndexChanging

        ' Setting the ByRef flag cancels the change, so the old selection stays when the current
        ' view refuses to be left.
        If Not IsNewLookEnabled() Then
            pblnCancel = True
            Exit Sub
        End If

        Dim lstrUsername As String, lstrSite As String, lstrResult As String

        Using lWaiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            ' Bureau status is captured before the switch so that ApplyButtonPermissions receives
            ' both the old and new values.
            Dim lblnBureau As Boolean = GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau

            lstrUsername = Cloud.Session.modSession.Username
            lstrSite = CStr(CallByName(cboSite.Items(pintNewIndex), StringTable.StringTable.GetMessageText(43298), CallType.Get))
            lstrResult = ""

            ' The change event is raised before the switch with an empty result, and again
            ' afterwards with the cancel flag as text.
            modSportal.SitechangedEvent(Cloud.Session.modSession.Username, lstrUsername, "cboSite_Name_SelectedIndexChanged", lstrResult) = lstrSite

            pblnCancel = Not CheckSiteAccess(lstrUsername, lstrSite)

            ' could not switch, go back to the user's own site
            If pblnCancel Then
                ' The fallback to the user's own site ignores its result, so the selection stays
                ' cancelled either way.
                CheckSiteAccess(lstrUsername, lstrUsername)
            End If

            ApplyButtonPermissions(lblnBureau, GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau)

            modSportal.LoadSiteInfo(Cloud.Session.modSession.Username, Nothing)

            lstrResult = pblnCancel.ToString

            modSportal.SitechangedEvent(Cloud.Session.modSession.Username, lstrUsername, StringTable.StringTable.GetMessageText(881038), lstrResult) = lstrSite

        End Using

    End Sub

    Private Sub LoadDateRange(ByVal pdteStart As Date, ByVal pdteEnd As Date, ByVal pblnRefresh As Boolean) Handles TimesheetListForm.SelectedDate

        Using lWaiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            ' While _currentState is not Idle, IsNewLookEnabled asks ConfirmRosterReplace before
            ' allowing a site change in timesheet view.
            _currentState = DisplayState.Loading

            LoadMainView(pdteStart, pdteEnd)

        End Using

    End Sub

    ''' <summary>
    ''' Roster view runs ValidateRoster only when the alert state is outside the four listed values.
    ''' Timesheet view asks for confirmation unless idle, and any other mode allows the change.
    ''' </summary>
    Private Function IsNewLookEnabled() As Boolean

        Dim lblnResult As Boolean

        Select Case _viewMode
            Case ViewMode.Roster
                Select Case _alertLoadState
                    Case AlertLoadState.None, AlertLoadState.Loading, AlertLoadState.Loaded, AlertLoadState.Cancelled
                        lblnResult = True
                    Case Else
                        lblnResult = ValidateRoster()
                End Select
            Case ViewMode.Timesheet
                If _currentState = DisplayState.Idle Then
                    lblnResult = True
                Else
                    lblnResult = ConfirmRosterReplace()
                End If
            Case Else
                lblnResult = True
        End Select

        Return lblnResult

    End Function

End Class
End Namespace
