' Builds one printable roster entry per accessible store by switching the session to each site,
' reading that site's settings and, unless it is a payroll bureau location, reading its roster for
' one or two weeks into RosterHelpers.RosterEntries. RunSiteSync drives the loop and calls
' AddStoreRoster, which relies on the settings just loaded for the current site. Afterwards it
' logs back in as the original user and restores the cloned settings and availability.
' SetRosterDate stores the roster type and date, moving normal and template dates forward to the
' configured starting weekday.
Imports App
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex.RosterUtilsv2_0

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits Form

#Region "Store Rosters"

    ''' <summary>
    ''' Visits the main site and then every other site except the default one, so the default site's
    ''' own roster is never added here; an empty Sites list does nothing.
    ''' </summary>
    Private Sub RunSiteSync(dRosterStart As DateTime)

        Dim bSwitched As Boolean
        Dim oSettings As clGarviDexSettings
        Dim sDefaultSite As String
        Dim sSessionUser As String
        Dim sServer As String
        Dim sUsername As String
        Dim sInstallCode As String
        Dim oSite As clAccess.Site

        If _comodFiles.Access.Sites.Count > 0 Then

            ' Only the first ConnectToSite call gets Me as its first argument; once any connection
            ' succeeds, later calls pass Nothing.
            bSwitched = False
            ' Each site switch overwrites _comodFiles.GarviDex, so a clone is kept to restore the
            ' caller's settings after the loops.
            oSettings = _comodMain.Clone(Of clGarviDexSettings)(_comodFiles.GarviDex)
            sDefaultSite = RosterHelpers.DefaultSiteName
            ' Captured before any switch so the original user can be logged back in at the end.
            sSessionUser = modSession.Username
            GetSessionHost()
            sServer = _comodFiles.AppCredentials.Server
            sUsername = _comodFiles.AppCredentials.Username
            sInstallCode = _comodFiles.AppCredentials.InstallCode

            For iSite As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                If _comodFiles.Access.Sites(iSite).Username = modSession.Username Then
                    Dim sSiteApiKey As String = _comodFiles.Access.Sites(iSite).APIKey
                    Dim sSiteApiSecret As String = _comodFiles.Access.Sites(iSite).APISecret
                    Exit For
                End If
            Next

            If modSession.Username = _comodFiles.AppCredentials.Username Then
                Dim sApiKey As String = _comodFiles.AppCredentials.APIKey
                Dim sApiSecret As String = _comodFiles.AppCredentials.APISecret
            End If

            ' With five or more command-line arguments, arguments 0, 3 and 4 replace the server,
            ' username and install code used for the main-site connection only.
            If My.Application.CommandLineArgs.Count > 4 Then
                sServer = My.Application.CommandLineArgs(0)
                sUsername = My.Application.CommandLineArgs(3)
                sInstallCode = My.Application.CommandLineArgs(4)
            End If

            ' The main site is connected only when it is not the default site.
            If sDefaultSite <> _comodFiles.Access.MainSiteName Then
                If StartupHelpers.StartupTasks.ConnectToSite(If(bSwitched, Nothing, Me), sServer & StringTable.StringTable.GetMessageText(210402), _comodFiles.Paths(sServer & StringTable.StringTable.GetMessageText(210402), sUsername), sUsername, sInstallCode, False) Then
                    bSwitched = True
                    ' A failed connection or settings read skips the site silently, and payroll
                    ' bureau locations add no roster.
                    If _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, False, modSession.enumStatus.OK, False) Then
                        If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                            AddStoreRoster(dRosterStart, _comodFiles.Access.MainSiteName, sUsername)
                        End If
                    End If
                End If
            End If

            ' Each non-default site gets the same connect, read and bureau check as the main site,
            ' using that site's own server, username and install code.
            For iIndex As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                If sDefaultSite <> _comodFiles.Access.Sites(iIndex).Name Then
                    oSite = _comodFiles.Access.Sites(iIndex)
                    If StartupHelpers.StartupTasks.ConnectToSite(If(bSwitched, Nothing, Me), oSite.Server & StringTable.StringTable.GetMessageText(210402), _comodFiles.Paths(oSite.Server & StringTable.StringTable.GetMessageText(210402), oSite.Username), oSite.Username, oSite.InstallCode, False) Then
                        bSwitched = True
                        If _comodSerialise.ReadGarviDexSettings(True, Nothing, _comodFiles.GarviDex, False, modSession.enumStatus.OK, False) Then
                            If Not _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                                AddStoreRoster(dRosterStart, _comodFiles.Access.Sites(iIndex).Name, _comodFiles.Access.Sites(iIndex).Username)
                            End If
                        End If
                    End If
                End If
            Next

            ' The order matters: logging back in first, then restoring the cloned settings, then
            ' rereading availability leaves the shared state as it was before the loops.
            ForceSessionLogin("", sSessionUser, "", True)
            _comodFiles.GarviDex = _comodMain.Clone(Of clGarviDexSettings)(oSettings)
            _comodSerialise.ReadAvailability(Me, False, False, True)

        End If

    End Sub

    ''' <summary>
    ''' Reads one site's roster for the week or fortnight starting at dRosterStart and appends it,
    ''' with that site's availability and staff, as a new entry.
    ''' </summary>
    Private Sub AddStoreRoster(dRosterStart As DateTime, sSiteName As String, sSiteUser As String)

        Dim oPrintRoster As clRoster
        Dim oApiRoster As ObsaTo.Core.Roster
        Dim oStaff As clStaff
        Dim oStaffList As ObsaTo.Core.StaffList

        oPrintRoster = New clRoster()
        Dim oRosterV1 As New SolriNia.Core.Roster()
        oApiRoster = New ObsaTo.Core.Roster()
        oStaff = New clStaff()
        oStaffList = Nothing

        ' For a centralised bureau that allows multi-store staff, no staff list is read, so oStaff
        ' stays an empty clStaff and Read gets Nothing for the staff list.
        If Not (_comodFiles.GarviDex.CentralisedPayrollBureau AndAlso _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores) Then
            ' End date is start plus 13 days for fortnightly rosters, otherwise plus 6; a start of
            ' the 1st gives the 14th or the 7th.
            modAPIRosterv2_0.ReadWithStaff(Nothing, sSiteUser, dRosterStart, dRosterStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), Nothing, oApiRoster, oStaffList, False)
            oStaff = CType(ConvertToPrintingStaff(oStaffList), clStaff)
        End If

        modAPIRosterv2_0.Read(Nothing, sSiteUser, dRosterStart, dRosterStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), oStaffList, Nothing, oApiRoster, False, False)
        ' Reread here so _comodFiles.Avail belongs to the site currently connected when the entry
        ' captures it.
        _comodSerialise.ReadAvailability(Me, False, False, True)
        oPrintRoster = modAPIRosterv2_0.ConvertToclRosterForPrinting(dRosterStart, oApiRoster)
        RosterHelpers.RosterEntries.Add(New RosterHelpers.RosterEntry(sSiteName, oPrintRoster, _comodFiles.Avail, oStaff))

    End Sub

    Private Sub SetRosterDate(eType As modEnums.enumRosterType, dDate As DateTime)

        RosterHelpers.RosterType = eType
        RosterHelpers.RosterDate = dDate

        If eType = modEnums.enumRosterType.TEMPLATE Then
            ' An unset date (the DateTime default) on a template falls back to the current date.
            If RosterHelpers.RosterDate = Nothing Then
                RosterHelpers.RosterDate = GetCurrentDateTime()
            End If
        End If

        Select Case eType
            Case modEnums.enumRosterType.NORMAL_ROSTER, modEnums.enumRosterType.TEMPLATE
                ' Weekday with Monday first gives 1 to 7, so minus one maps Monday to 0 and Sunday
                ' to 6; with index 2 a Friday (4) advances five days to Wednesday, and a date
                ' already on that weekday is kept unchanged.
                Do While Weekday(RosterHelpers.RosterDate, FirstDayOfWeek.Monday) - 1 <> _comodFiles.GarviDex.StartingWeekDayIndex
                    RosterHelpers.RosterDate = RosterHelpers.RosterDate.AddDays(1)
                Loop
        End Select

    End Sub

#End Region

End Class
End Namespace
