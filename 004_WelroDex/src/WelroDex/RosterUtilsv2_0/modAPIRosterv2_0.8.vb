Imports WelroDex.RosterUtilsv1_0
Imports System.ServiceModel
Imports WelroDex.RosterUtilsv2_0

Namespace WelroDex.RosterUtilsv2_0
Partial Public Module modAPIRosterv2_0

#Region "Roster Read"


    ''' <summary>
    ''' Reads roster(different states baseed on input parameter) and staffList   
    ''' </summary>
    ''' <param name="WL">BridaTo_API</param>
    ''' <param name="SiteName">SiteName </param>
    ''' <param name="StartDate">Roster Start Date</param>
    ''' <param name="EndDate">Roster End Date</param>
    ''' <param name="outOrigRoster">Original Roster</param>
    ''' <param name="outRosterToChange">Roster to change</param>
    ''' <param name="outError">returned error message</param>
    ''' <returns>true if success, false if failure</returns>
    Public Function ReadPreSubmit(WL As ObsaTo.Core, SiteName As String, StartDate As Date, EndDate As Date, SiteGarviDex As ObsaTo.Core.GarviDexSettings, SiteUserSettings As ObsaTo.Core.UserSettings, SiteStaffList As ObsaTo.Core.StaffList,
                            SitePayGroups As ObsaTo.Core.PayGroups, SitePubHols As ObsaTo.Core.PubHols, SiteLocHols As ObsaTo.Core.PubHols, ByRef outOrigRoster As ObsaTo.Core.Roster,
                             ByRef outRosterToChange As ObsaTo.Core.Roster, ByRef outError As String) As Boolean
        ' The site name travels as the request Title and the service object as CoreRef. The
        ' routine run inside the lock window reads them from there.
        Dim guardResult As ReadResult
        Dim pR As RosterRequest = New RosterRequest
        pR.Title = SiteName
        pR.StartDate = StartDate
        pR.EndDate = EndDate
        pR.CoreRef = WL

        ' DirectCast lets Nothing through but throws InvalidCastException if the routine hands
        ' back any object other than a ReadResult.
        guardResult = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf FetchRostersPreSubmit, pR, "", "", False, True, False), ReadResult)

        ' A Nothing result returns False without writing outError. Callers cannot assume an error
        ' text is set on every failure.
        If guardResult Is Nothing Then Return False

        ' IsDirty acts as the success flag. A result that is not dirty carries the failure text in
        ' Notes, and every out parameter except outError keeps the value the caller passed in.
        If Not guardResult.IsDirty Then
            outError = guardResult.Notes
            Return False
        End If
        outOrigRoster = guardResult.OriginalRoster
        outRosterToChange = guardResult.TargetRoster


        ' Only the editable roster is passed to validation. The original roster is handed back
        ' without going through this step.
        ConsolidateValidateRoster(outRosterToChange, SiteName, SiteGarviDex, SiteUserSettings, SiteStaffList, SitePayGroups, SitePubHols, SiteLocHols, StartDate, False)
        Return True

    End Function

    ''' <summary>
    ''' Read shifts Only for SiteName and dateRange
    ''' </summary>
    ''' <param name="BridaToAPIv2_0">BridaTo_API</param>
    ''' <param name="SiteName">SiteName</param>
    ''' <param name="StartDate">Start date</param>
    ''' <param name="EndDate">End date</param>
    ''' <param name="outShifts">returned shifts</param>
    ''' <param name="outError">returned error message</param>
    ''' <returns>true if success, false if failure</returns>
    Public Function ReadShiftsOnly(BridaToAPIv2_0 As ObsaTo.Core, SiteName As String, StartDate As Date, EndDate As Date, ByRef outShifts As ObsaTo.Core.RosterShiftsList, ByRef outError As String) As Boolean
        Dim GuardResult As ReadResult

        Dim pR As RosterRequest = New RosterRequest
        pR.Title = SiteName
        pR.StartDate = StartDate
        pR.EndDate = EndDate
        pR.CoreRef = BridaToAPIv2_0

        GuardResult = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf FetchRosterShiftsOnly, pR, "", "", False, True, False), ReadResult)

        ' Same failure rules as ReadPreSubmit. On False, outShifts is left as the caller passed
        ' it.
        If GuardResult Is Nothing Then Return False
        If Not GuardResult.IsDirty Then
            outError = GuardResult.Notes
            Return False
        End If

        outShifts = GuardResult.RosterShifts

        Return True

    End Function


    ''' <summary>
    ''' Read shifts Only for Site and dateRange
    ''' </summary>
    ''' <param name="BridaToAPIv2_0">BridaTo_API</param>
    ''' <param name="SiteName">SiteName</param>
    ''' <param name="Date1">StartDate</param>
    ''' <param name="Date2">EndDate</param>
    ''' <param name="outShifts">returned shifts</param>
    ''' <param name="outError">returned error message</param>
    ''' <returns>true if success, false if failure</returns>
    Public Function ReadShiftsOnlyFor2Dates(BridaToAPIv2_0 As ObsaTo.Core, SiteName As String, Date1 As Date, Date2 As Date, ByRef outShifts As ObsaTo.Core.RosterShiftsList, ByRef outError As String) As Boolean
        Dim GuardResult As ReadResult

        Dim pR As RosterRequest = New RosterRequest
        pR.Title = SiteName
        pR.StartDate = Date1
        pR.EndDate = Date2
        pR.CoreRef = BridaToAPIv2_0

        ' This differs from ReadShiftsOnly only in the routine it runs. Date1 and Date2 fill the
        ' same StartDate and EndDate fields.
        GuardResult = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf FetchRosterShiftsForDates, pR, "", "", False, True, False), ReadResult)

        If GuardResult Is Nothing Then Return False

        If Not GuardResult.IsDirty Then
            outError = GuardResult.Notes
            Return False
        End If
        outShifts = GuardResult.RosterShifts
        Return True

    End Function

    ''' <summary>
    ''' Read shifts Only for SiteName and dateRange
    ''' </summary>
    ''' <param name="BridaToAPIv2_0">WageAPI</param>
    ''' <param name="SiteName">SiteName</param>
    ''' <param name="StartDate">Start date</param>
    ''' <param name="EndDate">End Date</param>
    ''' <param name="outRosterShifts">returned roster shifts</param>
    ''' <param name="outTimesheetShifts">returned timesheet shifts</param>
    ''' <param name="outError">returned error message</param>
    ''' <returns>true if success, false if failure</returns>
    Public Function ReadShiftsOnlyWithTimesheetShifts(BridaToAPIv2_0 As ObsaTo.Core, SiteName As String, StartDate As Date, EndDate As Date, ByRef outRosterShifts As ObsaTo.Core.RosterShiftsList, ByRef outTimesheetShifts As ObsaTo.Core.TimesheetShiftsList, ByRef outError As String) As Boolean
        Dim GuardResult As ReadResult
        Dim pR As RosterRequest = New RosterRequest
        pR.Title = SiteName
        pR.StartDate = StartDate
        pR.EndDate = EndDate
        pR.CoreRef = BridaToAPIv2_0

        ' Roster shifts and timesheet shifts come from one routine call. Both outputs are set
        ' together on success, and neither is set on failure.
        GuardResult = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf FetchRosterAndTimesheetShifts, pR, "", "", False, True, False), ReadResult)

        If GuardResult Is Nothing Then
            Return False
        End If
        If Not GuardResult.IsDirty Then
            outError = GuardResult.Notes
            Return False
        End If
        outRosterShifts = GuardResult.RosterShifts
        outTimesheetShifts = GuardResult.TimesheetShifts
        Return True
    End Function


    ''' <summary>
    '''  Read shifts Only for Site and dateRange
    ''' </summary>
    ''' <param name="BridaToAPIv2_0">WageAPI</param>
    ''' <param name="SiteName">SiteName</param>
    ''' <param name="Date1">StartDate</param>
    ''' <param name="Date2">EndDate</param>
    ''' <param name="outRosterShifts">returned roster shifts</param>
    ''' <param name="outTimesheetShifts">returned timesheet shifts</param>
    ''' <param name="outError">returned error message</param>
    ''' <returns>true if success, false if failure</returns>
    Public Function ReadShiftsOnlyWithTimesheetShiftsFor2Dates(BridaToAPIv2_0 As ObsaTo.Core, SiteName As String, Date1 As Date, Date2 As Date, ByRef outRosterShifts As ObsaTo.Core.RosterShiftsList, ByRef outTimesheetShifts As ObsaTo.Core.TimesheetShiftsList, ByRef outError As String) As Boolean
        Dim GuardResult As ReadResult
        Dim pR As RosterRequest = New RosterRequest
        pR.Title = SiteName
        pR.StartDate = Date1
        pR.EndDate = Date2
        pR.CoreRef = BridaToAPIv2_0

        ' Same shape as ReadShiftsOnlyWithTimesheetShifts, with Date1 and Date2 in the StartDate
        ' and EndDate fields and a different routine.
        GuardResult = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf FetchRosterAndTimesheetShiftsForDates, pR, "", "", False, True, False), ReadResult)

        If GuardResult Is Nothing Then
            Return False
        End If
        If Not GuardResult.IsDirty Then
            outError = GuardResult.Notes
            Return False
        End If
        outRosterShifts = GuardResult.RosterShifts
        outTimesheetShifts = GuardResult.TimesheetShifts
        Return True
    End Function

    ''' <summary>
    ''' Reads roster(different states baseed on input parameter) and Timesheet object, Staff List
    ''' </summary>
    ''' <param name="WL">BridaToAPI</param>
    ''' <param name="SiteName">Site Name</param>
    ''' <param name="StartDate">Start Date</param>
    ''' <param name="EndDate">End Date</param>
    ''' <param name="SiteGarviDex">Garvidex Settings</param>
    ''' <param name="SiteUserSettings">User Settings</param>
    ''' <param name="SiteStaffList">Staff List</param>
    ''' <param name="SitePayGroups">Pay Groups</param>
    ''' <param name="SitePubHols">Public Holidays</param>
    ''' <param name="SiteLocHols">Local Holidays</param>
    ''' <param name="outOrigRoster">Original Roster</param>
    ''' <param name="outRosterToChange">Roster to be changed</param>
    ''' <param name="outTimesheet">Timehseet to return</param>
    ''' <param name="outError">Error to return</param>
    ''' <returns>true if success, false if failure</returns>
    Public Function ReadWithTimesheet(WL As ObsaTo.Core, SiteName As String, StartDate As Date, EndDate As Date, SiteGarviDex As ObsaTo.Core.GarviDexSettings, SiteUserSettings As ObsaTo.Core.UserSettings, SiteStaffList As ObsaTo.Core.StaffList,
                            SitePayGroups As ObsaTo.Core.PayGroups, SitePubHols As ObsaTo.Core.PubHols, SiteLocHols As ObsaTo.Core.PubHols, ByRef outOrigRoster As ObsaTo.Core.Roster,
                             ByRef outRosterToChange As ObsaTo.Core.Roster, ByRef outTimesheet As ObsaTo.Core.Timesheet, ByRef outError As String, Optional ProceedValidation As Boolean = True) As Boolean
        Dim GuardResult As ReadResult
        Dim pR As RosterRequest = New RosterRequest
        pR.Title = SiteName
        pR.StartDate = StartDate
        pR.EndDate = EndDate
        pR.CoreRef = WL

        ' Both rosters and the timesheet come from one routine call. They are all assigned after
        ' the success check, or none of them is.
        GuardResult = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf FetchRostersAndTimesheets, pR, "", "", False, True, False), ReadResult)

        If GuardResult Is Nothing Then

            Return False
        End If

        If Not GuardResult.IsDirty Then
            outError = GuardResult.Notes
            Return False
        End If

        outOrigRoster = GuardResult.OriginalRoster
        outRosterToChange = GuardResult.TargetRoster
        outTimesheet = GuardResult.Timesheet


        ' When ProceedValidation is False the roster is not consolidated or validated. Only the
        ' cleanup call below runs on the editable roster, and the original roster and timesheet
        ' are returned as read.
        If ProceedValidation Then
            ConsolidateValidateRoster(outRosterToChange, SiteName, SiteGarviDex, SiteUserSettings, SiteStaffList, SitePayGroups, SitePubHols, SiteLocHols, StartDate, False)
        Else
            KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(outRosterToChange)
        End If

        Return True


    End Function

    ''' <summary>
    ''' Reads the original and editable roster plus the staff list for the site and dates. It then
    ''' validates the editable roster against that staff list unless ProceedValidation is False.
    ''' Returns True on success, False on failure.
    ''' </summary>
    Public Function ReadWithStaff(WL As ObsaTo.Core, SiteName As String, StartDate As Date, EndDate As Date, SiteGarviDex As ObsaTo.Core.GarviDexSettings, SiteUserSettings As ObsaTo.Core.UserSettings,
                            SitePayGroups As ObsaTo.Core.PayGroups, SitePubHols As ObsaTo.Core.PubHols, SiteLocHols As ObsaTo.Core.PubHols, ByRef outOrigRoster As ObsaTo.Core.Roster,
                             ByRef outRosterToChange As ObsaTo.Core.Roster, ByRef outStaffList As ObsaTo.Core.StaffList, ByRef outError As String, Optional ProceedValidation As Boolean = True) As Boolean
        Dim GuardResult As ReadResult

        Dim pR As RosterRequest = New RosterRequest
        pR.Title = SiteName
        pR.StartDate = StartDate
        pR.EndDate = EndDate
        pR.CoreRef = WL

        ' Both rosters and the staff list come from one routine call. They are all assigned after
        ' the success check, or none of them is.
        GuardResult = DirectCast(_comodLockForm.DoProcess(Nothing, AddressOf FetchRostersAndStaff, pR, "", "", False, True, False), ReadResult)

        If GuardResult Is Nothing Then
            Return False
        End If
        If Not GuardResult.IsDirty Then
            outError = GuardResult.Notes
            Return False
        End If
        outOrigRoster = GuardResult.OriginalRoster
        outRosterToChange = GuardResult.TargetRoster
        outStaffList = GuardResult.Staff

        If ProceedValidation Then
            ' Validation uses the staff list just read from the service. This overload takes no
            ' staff list from the caller, so the list returned and the list validated against are
            ' the same object.
            ConsolidateValidateRoster(outRosterToChange, SiteName, SiteGarviDex, SiteUserSettings, outStaffList, SitePayGroups, SitePubHols, SiteLocHols, StartDate, False)
        Else
            KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(outRosterToChange)
        End If

        Return True
    End Function


#End Region


End Module
End Namespace
