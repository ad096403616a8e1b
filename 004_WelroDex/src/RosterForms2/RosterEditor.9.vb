' Sets up the roster week and collects rosters from every configured site for this partial roster
' editor. It also refreshes undo/redo after snapshot saves, checks whether every day is published,
' and writes child-count edits into the current day's department info. LoadSitesAndSettings
' connects to the main site and then to each site other than the default one. For each, it reads
' that site's settings into the shared _comodFiles.GarviDex and calls ReadSiteRoster, which
' appends one RosterEntry to App.RosterHelpers.RosterEntries. Afterwards it logs back in as the
' main-site user and restores the saved settings, so these steps must stay in this order.
Imports WelroDex


Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

#Region "Template/Snapshot Roster"

    ''' <summary>
    ''' Stores the type and date in the shared App.RosterHelpers. For template and normal rosters it
    ''' then moves the date forward one day at a time, never back, until its weekday equals
    ''' StartingWeekDayIndex. Weekday with vbMonday gives Monday 1, so subtracting 1 makes Monday 0.
    ''' For example, with index 2 (Wednesday), a Friday (4) advances five days to the following
    ''' Wednesday.
    ''' </summary>
    Private Sub SetRosterWeek(ByVal rt As modEnums.enumRosterType, ByVal GotoMonth As Date)

        App.RosterHelpers.RosterType = rt
        App.RosterHelpers.RosterDate = GotoMonth

        If rt = modEnums.enumRosterType.TEMPLATE Then
            ' A template given the default Date value starts from the current date and time
            ' instead.
            If App.RosterHelpers.RosterDate = #12:00:00 AM# Then
                App.RosterHelpers.RosterDate = Now
            End If
        End If

        Select Case rt
            Case modEnums.enumRosterType.TEMPLATE, modEnums.enumRosterType.NORMAL_ROSTER
                Do Until Weekday(App.RosterHelpers.RosterDate, vbMonday) - 1 = _comodFiles.GarviDex.StartingWeekDayIndex
                    App.RosterHelpers.RosterDate = App.RosterHelpers.RosterDate.AddDays(1)
                Loop
        End Select

    End Sub

    ''' <summary>
    ''' The base class saves first, so the undo/redo state is refreshed against the snapshot that
    ''' was just stored.
    ''' </summary>
    Protected Overrides Sub SaveSnapshotRoster()
        MyBase.SaveSnapshotRoster()

        UpdateUndoRedoState()

    End Sub

    ''' <summary>
    ''' Returns False at the first unpublished day. An empty Days collection returns True.
    ''' </summary>
    Private Function AreAllDaysPublished() As Boolean

        For i As Integer = 0 To CurrentRoster.Days.Count - 1
            ' Each day is looked up by taking its key by position from Keys.
            If CurrentRoster.Days(CurrentRoster.Days.Keys(i)).Published = False Then
                Return False
            End If
        Next

        Return True

    End Function


#End Region

    ''' <summary>
    ''' The day being edited is the roster start date plus the current day index. The department key
    ''' is the first entry of msNewDepartmentFilter, or an empty string when the filter is empty.
    ''' </summary>
    Private Sub ChildCountChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim dNextDate As Date = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())

        ' The old count is read before it is overwritten, so that only a real change sets
        ' mbChangedForNewLook.
        Dim iOldCount As Integer = CurrentRoster.Days(dNextDate).DepartmentInfo( _
            If(msNewDepartmentFilter.Count > 0, msNewDepartmentFilter(0), "")).ChildCount

        CurrentRoster.Days(dNextDate).DepartmentInfo( _
            If(msNewDepartmentFilter.Count > 0, msNewDepartmentFilter(0), "")) _
            .ChildCount = CInt(updChildrenPerDay.Value)

        If iOldCount <> updChildrenPerDay.Value Then
            mbChangedForNewLook = True
        End If

        ' Staff per hour is recalculated whether or not the count changed.
        UpdateStaffPerHour()

    End Sub

    Protected Overrides Function GetChildRatio() As NumericUpDown

        Return ChildRatio

    End Function

#Region "Read Roster"

    ''' <summary>
    ''' Does nothing when no sites are configured.
    ''' </summary>
    Private Sub LoadSitesAndSettings(ByVal dLogDate As Date)

        Dim bLoggedIn As Boolean
        Dim xGarviDexSettings As WelroDex.clGarviDexSettings
        Dim sDefaultSite As String
        Dim xMainSiteUser As String
        Dim sServer As String
        Dim sUsername As String
        Dim sInstallCode As String
        Dim sAPIKey As String
        Dim sAPISecret As String
        Dim xSite As clAccess.Site

        If _comodFiles.Access.Sites.Count > 0 Then
            ' bLoggedIn starts False, so only the first successful connection passes the form as
            ' owner. Later connections pass Nothing.
            bLoggedIn = False
            ' ReadGarviDexSettings below overwrites _comodFiles.GarviDex for each site. This copy is
            ' restored at the end, and the user is saved so the session can return to the main
            ' site user.
            xGarviDexSettings = _comodMain.Clone(Of WelroDex.clGarviDexSettings)(_comodFiles.GarviDex)
            sDefaultSite = App.RosterHelpers.DefaultSiteName
            xMainSiteUser = Cloud.Session.modSession.Username

            GetSessionHost()

            sServer = _comodFiles.AppCredentials.Server
            sUsername = _comodFiles.AppCredentials.Username

            For iSite As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                If _comodFiles.Access.Sites(iSite).Username = Cloud.Session.modSession.Username Then
                    sAPIKey = _comodFiles.Access.Sites(iSite).APIKey
                    sAPISecret = _comodFiles.Access.Sites(iSite).APISecret
                    Exit For
                End If
            Next

            ' When the session user is the application user, the application credentials' key and
            ' secret replace any found on a site.
            If Cloud.Session.modSession.Username = _comodFiles.AppCredentials.Username Then
                sAPIKey = _comodFiles.AppCredentials.APIKey
                sAPISecret = _comodFiles.AppCredentials.APISecret
            End If

            sInstallCode = _comodFiles.AppCredentials.InstallCode

            ' When at least five command-line arguments are given, indexes 0, 3 and 4 are read.
            If My.Application.CommandLineArgs.Count > 4 Then
                sServer = My.Application.CommandLineArgs(0)
                sUsername = My.Application.CommandLineArgs(3)
                sInstallCode = My.Application.CommandLineArgs(4)
            End If

            'log in to the main site
            If sDefaultSite <> _comodFiles.Access.MainSiteName Then
                If StartupHelpers.StartupTasks.ConnectToSite(If(bLoggedIn, Nothing, Me.FindForm),
                        sServer & StringTable.StringTable.GetMessageText(210402),
                        CStr(GetPathValue(_comodFiles.Paths, sServer & StringTable.StringTable.GetMessageText(210402), sUsername)),
                        sUsername,
                        sInstallCode,
                        False) Then

                    bLoggedIn = True

                    If _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, True, Cloud.Session.modSession.enumStatus.OK, False) Then
                        'not centralised payroll
                        If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                            ReadSiteRoster(dLogDate, _comodFiles.Access.MainSiteName, sUsername)
                        End If
                    End If
                End If
            End If

            ' Each site whose name differs from the default site is connected with that site's own
            ' server, username and install code.
            For iSite As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                If sDefaultSite <> _comodFiles.Access.Sites(iSite).Name Then
                    xSite = _comodFiles.Access.Sites(iSite)

                    If StartupHelpers.StartupTasks.ConnectToSite(If(bLoggedIn, Nothing, Me.FindForm),
                            xSite.Server & StringTable.StringTable.GetMessageText(210402),
                            CStr(GetPathValue(_comodFiles.Paths, xSite.Server & StringTable.StringTable.GetMessageText(210402), xSite.Username)),
                            xSite.Username,
                            xSite.InstallCode,
                            False) Then

                        bLoggedIn = True

                        If _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, True, Cloud.Session.modSession.enumStatus.OK, False) Then
                            If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                                ReadSiteRoster(dLogDate, _comodFiles.Access.Sites(iSite).Name, _comodFiles.Access.Sites(iSite).Username)
                            End If
                        End If
                    End If
                End If
            Next

            ' Returns the session to the user that was active before the sites were visited.
            ForceLogin("", xMainSiteUser, "", True)

            ' Puts back the copy taken at the start, undoing the per-site overwrites made by
            ' ReadGarviDexSettings.
            _comodFiles.GarviDex = _comodMain.Clone(Of WelroDex.clGarviDexSettings)(xGarviDexSettings)

            Call _comodSerialise.ReadAvailability(Me.FindForm, False, False, True)
        End If

    End Sub

    ''' <summary>
    ''' Reads 7 days, or 14 when FortnightlyRoster is set: dLogDate plus 6 or 13 days, inclusive. In
    ''' the centralised multi-store case Read is used and xSingleStaff stays a new empty clStaff.
    ''' Otherwise ReadWithStaff fills xStaffList, which is converted for printing.
    ''' </summary>
    Private Sub ReadSiteRoster(ByVal dLogDate As Date, ByVal xItem As String, ByVal xUsername As String)

        Dim xRoster As New ObsaTo.Core.Roster
        Dim xSingleStaff As clStaff = New clStaff
        Dim xStaffList As ObsaTo.Core.StaffList = Nothing
        Dim xClRoster As clRoster

        If _comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores Then

            WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.Read(Nothing, xUsername, dLogDate,
                                             dLogDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)),
                                             xStaffList, Nothing, xRoster, False, False)

        Else

            WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ReadWithStaff(Nothing, xUsername, dLogDate,
                                             dLogDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)),
                                             Nothing, xRoster, xStaffList, False)

            xSingleStaff = ConvertStaffForPrinting(xStaffList)

        End If

        ' Availability is re-read before _comodFiles.Avail is captured into the entry.
        Call _comodSerialise.ReadAvailability(Me.FindForm, False, False, True)

        xClRoster = ConvertRosterForPrinting(dLogDate, xRoster)

        ' The entry is keyed by the site name passed in xItem.
        App.RosterHelpers.RosterEntries.Add(New App.RosterHelpers.RosterEntry(xItem, xClRoster, _comodFiles.Avail, xSingleStaff))

    End Sub

#End Region

End Class
End Namespace
