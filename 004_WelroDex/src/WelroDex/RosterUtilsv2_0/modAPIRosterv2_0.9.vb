Imports WLCore = ObsaTo.Core
Imports ObsaTo.Core

Namespace WelroDex.RosterUtilsv2_0
Partial Public Module modAPIRosterv2_0

#Region "Deals with storing and retrieving the roster in cloud"

    ''' <summary>
    ''' Returns True only when the cloud read succeeds. On failure the roster, staff and flag
    ''' outputs are left as the caller passed them.
    ''' </summary>
    Public Function ReadWithStaffAndSubmittedFlags(ByVal WL As WLCore, ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal SiteGarviDex As GarviDexSettings, ByVal SiteUserSettings As UserSettings, ByVal SitePayGroups As PayGroups, ByVal SitePubHols As PubHols, ByVal SiteLocHols As PubHols, ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outStaffList As StaffList, ByRef outSubmittedFlags As List(Of Boolean), ByRef outError As String) As Boolean

        'call the cloud
        Dim RD As New RosterRequest
        RD.Title = SiteName
        RD.StartDate = StartDate
        RD.EndDate = EndDate
        RD.CoreRef = WL
        Dim R As ReadResult = _comodLockForm.DoProcess(Nothing, AddressOf FetchRostersAndStaffWithFlags, RD, "", "", False, True, False)
        ' A Nothing result returns False without touching outError, so the caller gets no message
        ' in that case.
        If R Is Nothing Then Return False

        'see if all was ok at the cloud level
        If R.IsDirty Then
            'it was ok
            outOrigRoster = R.OriginalRoster
            outRosterToChange = R.TargetRoster
            outStaffList = R.Staff
            outSubmittedFlags = R.Flags
        Else
            'some other error
            outError = R.Notes
            Return False
        End If

        'we need to call the consolodate that checks the staff and pay groups as we need to nail down the staff lists for reading this weeks and next weeks data
        ConsolidateValidateRoster(outRosterToChange, SiteName, SiteGarviDex, SiteUserSettings, outStaffList, SitePayGroups, SitePubHols, SiteLocHols, StartDate, False)

        'read ok
        Return True

    End Function

    ''' <summary>
    ''' Writes the updated roster against the original. On success both ByRef rosters are replaced
    ''' by the cloud's versions.
    ''' </summary>
    Public Function Write(ByVal WL As WLCore, ByVal SiteLochsSoft As GarviDexSettings, ByVal SiteUsersettings As UserSettings, ByVal SiteStaffList As StaffList, ByVal SitePayGroups As PayGroups, ByVal AuditDescription As String, ByVal SiteName As String, ByVal StartDate As Date, ByRef inoutOrigRoster As Roster, ByRef inoutUpdatedRoster As Roster, ByRef outError As String) As Boolean

        'make sure all days and times in days are correct
        CheckForWrite(inoutUpdatedRoster, SiteLochsSoft, SiteUsersettings, StartDate)

        'remove all days in roster that are outside the roster period
        Dim dDate As Date
        Dim iLoop As Integer
        ' Walk backwards because days are removed inside the loop; a forward index would skip the
        ' day after each removal.
        For iLoop = inoutUpdatedRoster.Days.Count - 1 To 0 Step -1
            dDate = inoutUpdatedRoster.Days.Items.Keys(iLoop).Date
            ' Only the date part is compared, so times on a day key never push it out. The end is
            ' the roster's EndDate. The fallback of 13 or 6 days spans 14 or 7 days counting
            ' StartDate, e.g. a weekly start on the 1st ends on the 7th.
            If dDate < StartDate OrElse dDate > If(inoutUpdatedRoster Is Nothing, StartDate.AddDays(If(SiteLochsSoft.FortnightlyRoster, 13, 6)), inoutUpdatedRoster.EndDate) Then
                inoutUpdatedRoster.Days.Items.Remove(dDate)
            End If
        Next

        'find the pay group for the start date
        Dim PG As PayGroup = PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(SitePayGroups, StartDate)

        'call the cloud
        Dim RD As New RosterRequest
        RD.Title = SiteName
        RD.StartDate = StartDate
        RD.Roster = inoutOrigRoster
        RD.PreviousRoster = inoutUpdatedRoster
        RD.Refresher = New LocalCopyRefresh(True)
        RD.CoreRef = WL

        'convert the timeslots to the correct staff and pay groups
        StoreStaffPayGroupsAndInBudgetColumns(inoutUpdatedRoster, SiteStaffList, PG)

        Dim R As RosterRequest = _comodLockForm.DoProcess(Nothing, AddressOf UpdateRoster, RD, "", "", False, True, False)
        If R Is Nothing Then Return False

        'see if all was ok at the cloud level
        If Not R.IsFlagged Then
            outError = R.Label
            Return False
        End If

        ' When the cloud could not refresh the local copy, both rosters are read back. A failed
        ' read-back only sets outError, and the function still returns True.
        If R.Refresher.RefreshFailed Then

            'the refresh failed so read the roster back from the cloud
            Dim RR As New RosterRequest
            RR.Title = SiteName
            RR.StartDate = StartDate
            RR.EndDate = inoutUpdatedRoster.EndDate
            RR.CoreRef = WL
            Dim RRead As ReadResult = _comodLockForm.DoProcess(Nothing, AddressOf FetchRosterList, RR, "", "", False, True, False)
            If RRead Is Nothing Then
                outError = "Communicating with the Cloud Failed. " & outError
            ElseIf RRead.IsDirty Then
                'it was ok
                inoutOrigRoster = RRead.OriginalRoster
                inoutUpdatedRoster = RRead.TargetRoster
            Else
                'some other error
                outError = "Communicating with the Cloud Failed. " & outError
            End If
        Else

            'reset the roster and origional roster
            inoutOrigRoster = R.Roster
            inoutUpdatedRoster = R.PreviousRoster

            'see if there were any messages back from the cloud
            If R.Messages.Count > 0 Then
                Dim sMessages As String = ""
                Dim iIndex As Integer
                For iIndex = 0 To R.Messages.Count - 1
                    ' Join with CRLF between messages only, with no leading or trailing break.
                    sMessages = sMessages & If(sMessages <> "", vbCrLf, "") & R.Messages(iIndex)
                Next
                ' These messages are warnings. The write has succeeded and still returns True, so
                ' callers must check outError as well as the result.
                outError = sMessages
            End If
        End If

        'remove the zero length and negative splits and shifts added for the budget
        KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(inoutUpdatedRoster)

        'return OK
        Return True

    End Function

    ''' <summary>
    ''' Returns True only when the cloud flags the replace as done. Otherwise outError holds the
    ''' cloud's label.
    ''' </summary>
    Public Function Replace(ByVal WL As WLCore, ByVal AuditDescription As String, ByVal SiteName As String, ByVal StartDate As Date, ByRef ReplacementRoster As Roster, ByRef outError As String) As Boolean

        'call the cloud
        Dim RD As New RosterRequest
        RD.Title = SiteName
        RD.StartDate = StartDate
        RD.NextRoster = ReplacementRoster
        RD.CoreRef = WL
        Dim R As RosterRequest = _comodLockForm.DoProcess(Nothing, AddressOf ReplaceRoster, RD, "", "", False, True, False)
        If R Is Nothing Then Return False

        'see if all was ok at the cloud level
        If R.IsFlagged Then

            'Return all ok
            Return True
        End If

        'something failed at the cloud level
        outError = R.Label
        Return False

    End Function

    Public Function WritePublishedCopy(ByVal WL As WLCore, ByVal SiteLochsSoft As GarviDexSettings, ByVal SiteUsersettings As UserSettings, ByVal SiteName As String, ByVal StartDate As Date, ByRef ChangedRoster As Roster, ByRef outError As String) As Boolean

        'make sure all days and times in days are correct
        CheckForWrite(ChangedRoster, SiteLochsSoft, SiteUsersettings, StartDate)

        'remove all days in roster that are outside the roster period
        Dim dDate As Date
        Dim iLoop As Integer
        For iLoop = ChangedRoster.Days.Count - 1 To 0 Step -1
            dDate = ChangedRoster.Days.Items.Keys(iLoop).Date
            ' Unlike Write, there is no fallback end date here; EndDate alone bounds the period.
            If dDate < StartDate OrElse dDate > ChangedRoster.EndDate Then
                ChangedRoster.Days.Items.Remove(dDate)
            End If
        Next

        'call the cloud
        Dim RD As New RosterRequest
        RD.Title = SiteName
        RD.StartDate = StartDate
        ' An empty Roster takes the place of the original, so only ChangedRoster carries data.
        RD.Roster = New Roster
        RD.PreviousRoster = ChangedRoster
        RD.CoreRef = WL

        'write it to the CLOUD
        Dim R As RosterRequest = _comodLockForm.DoProcess(Nothing, AddressOf PublishRoster, RD, "", "", False, True, False)
        If R Is Nothing Then Return False

        'see if all was ok at the cloud level
        If Not R.IsFlagged Then

            'some error
            outError = R.Label
            Return False
        End If

        ' The caller gets back the roster as the cloud returned it, not the one it sent.
        ChangedRoster = R.PreviousRoster

        'Return all ok
        Return True

    End Function


#End Region

End Module
End Namespace
