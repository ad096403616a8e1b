' Reads roster and timesheet data for one site over a date range and hands it back through ByRef
' outputs, with a Boolean that reports success. Every function follows the same path: it fills a
' RosterRequest with the site name, both dates and BridaToAPIv2_0, then passes it to DoProcess
' together with the fetch delegate that decides what is loaded. A Nothing result returns False
' silently. A result whose IsDirty is False shows its Notes and returns False. Only when IsDirty
' is True are the outputs assigned, and the ReadWith variants then run ConsolidateValidateRoster
' on the target roster.
Namespace WelroDex.RosterUtilsv2_0
Partial Public Module modAPIRosterv2_0

    ''' <summary>
    ''' Returns True only when DoProcess gives back a result with IsDirty set, and only then is
    ''' outShifts assigned, so after a False return the caller's variable still holds whatever it
    ''' held before the call.
    ''' </summary>
    Public Function ReadShiftsOnlyFor2Dates(ByVal Form As Form, ByVal SiteName As String, ByVal Date1 As Date, ByVal Date2 As Date, ByRef outShifts As ObsaTo.Core.RosterShiftsList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim v As New RosterRequest
        v.Title = SiteName
        v.StartDate = Date1
        v.EndDate = Date2
        v.CoreRef = BridaToAPIv2_0

        ' Every function here passes the same two empty strings and the same False flags, and only
        ' ReEnableControlsOnSuccess comes from the caller, so a new variant should keep these
        ' arguments identical unless its behaviour is meant to differ.
        Dim proc As ReadResult = DoProcess(Form, AddressOf FetchRosterShiftsForDates, v, "", "", False, ReEnableControlsOnSuccess, False)

        ' A Nothing result gives False with no message from this method, so any feedback for that
        ' case has to come from inside DoProcess.
        If proc IsNot Nothing Then
            ' IsDirty acts as the success test: when it is False, Notes is shown modally over Form
            ' with the assembly name as the caption before returning False.
            If proc.IsDirty Then
                outShifts = proc.RosterShifts
            Else
                MessageBox.Show(Form, proc.Notes, My.Application.Info.AssemblyName)
                ReadShiftsOnlyFor2Dates = False
                Exit Function
            End If
        Else
            ReadShiftsOnlyFor2Dates = False
            Exit Function
        End If

        ReadShiftsOnlyFor2Dates = True
    End Function

    ''' <summary>
    ''' Has the same request and control flow as ReadShiftsOnlyFor2Dates, but uses the
    ''' FetchRosterAndTimesheetShifts delegate and fills two outputs, both of which are assigned
    ''' only on success.
    ''' </summary>
    Public Function ReadShiftsOnlyWithTimesheetShifts(ByVal Form As Form, ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outRosterShifts As ObsaTo.Core.RosterShiftsList, ByRef outTimesheetShifts As ObsaTo.Core.TimesheetShiftsList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim v As New RosterRequest
        v.Title = SiteName
        v.StartDate = StartDate
        v.EndDate = EndDate
        v.CoreRef = BridaToAPIv2_0

        Dim proc As ReadResult = DoProcess(Form, AddressOf FetchRosterAndTimesheetShifts, v, "", "", False, ReEnableControlsOnSuccess, False)

        If proc IsNot Nothing Then
            If proc.IsDirty Then
                outRosterShifts = proc.RosterShifts
                outTimesheetShifts = proc.TimesheetShifts
            Else
                MessageBox.Show(Form, proc.Notes, My.Application.Info.AssemblyName)
                ReadShiftsOnlyWithTimesheetShifts = False
                Exit Function
            End If
        Else
            ReadShiftsOnlyWithTimesheetShifts = False
            Exit Function
        End If

        ReadShiftsOnlyWithTimesheetShifts = True
    End Function

    Public Function ReadShiftsOnlyWithTimesheetShiftsFor2Dates(ByVal Form As Form, ByVal SiteName As String, ByVal Date1 As Date, ByVal Date2 As Date, ByRef outRosterShifts As ObsaTo.Core.RosterShiftsList, ByRef outTimesheetShifts As ObsaTo.Core.TimesheetShiftsList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim v As New RosterRequest
        v.Title = SiteName
        v.StartDate = Date1
        v.EndDate = Date2
        v.CoreRef = BridaToAPIv2_0

        ' Differs from ReadShiftsOnlyWithTimesheetShifts only in which fetch delegate DoProcess
        ' runs; the request and the result handling are identical.
        Dim proc As ReadResult = DoProcess(Form, AddressOf FetchRosterAndTimesheetShiftsForDates, v, "", "", False, ReEnableControlsOnSuccess, False)

        If proc IsNot Nothing Then
            If proc.IsDirty Then
                outRosterShifts = proc.RosterShifts
                outTimesheetShifts = proc.TimesheetShifts
            Else
                MessageBox.Show(Form, proc.Notes, My.Application.Info.AssemblyName)
                ReadShiftsOnlyWithTimesheetShiftsFor2Dates = False
                Exit Function
            End If
        Else
            ReadShiftsOnlyWithTimesheetShiftsFor2Dates = False
            Exit Function
        End If

        ReadShiftsOnlyWithTimesheetShiftsFor2Dates = True
    End Function

    ''' <summary>
    ''' Unlike ReadWithStaff, this fetches no staff list: the caller's stfUse is used only to
    ''' validate the target roster.
    ''' </summary>
    Public Function ReadWithTimesheet(ByVal Form As Form, ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal stfUse As ObsaTo.Core.StaffList, ByRef outOrigRoster As ObsaTo.Core.Roster, ByRef outRosterToChange As ObsaTo.Core.Roster, ByRef outTimesheet As ObsaTo.Core.Timesheet, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim v As New RosterRequest
        v.Title = SiteName
        v.StartDate = StartDate
        v.EndDate = EndDate
        v.CoreRef = BridaToAPIv2_0

        Dim proc As ReadResult = DoProcess(Form, AddressOf FetchRostersAndTimesheets, v, "", "", False, ReEnableControlsOnSuccess, False)

        If proc IsNot Nothing Then
            ' The empty True branch falls through to the assignments below the If block, which
            ' only the success path reaches.
            If proc.IsDirty Then
            Else
                MessageBox.Show(Form, proc.Notes, My.Application.Info.AssemblyName)
                ReadWithTimesheet = False
                Exit Function
            End If
        Else
            ReadWithTimesheet = False
            Exit Function
        End If

        ' OriginalRoster is passed back without being touched here, while TargetRoster is the
        ' roster handed to consolidation below.
        outOrigRoster = proc.OriginalRoster
        outTimesheet = proc.Timesheet
        outRosterToChange = proc.TargetRoster

        ' Runs after the outputs are set, so it works on the same roster object the caller
        ' receives, using every department name from GarviDex and StartDate; Call discards any
        ' return value, so validation does not change the True result.
        Call ConsolidateValidateRoster(outRosterToChange, SiteName, stfUse, GarviDex.GetAllDepartmentNames, StartDate, False)

        ReadWithTimesheet = True
    End Function

    Public Function ReadWithStaff(ByVal Form As Form, ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outOrigRoster As ObsaTo.Core.Roster, ByRef outRosterToChange As ObsaTo.Core.Roster, ByRef outStaff As ObsaTo.Core.StaffList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim v As New RosterRequest
        v.Title = SiteName
        v.StartDate = StartDate
        v.EndDate = EndDate
        v.CoreRef = BridaToAPIv2_0

        Dim proc As ReadResult = DoProcess(Form, AddressOf FetchRosterList, v, "", "", False, ReEnableControlsOnSuccess, False)

        If proc IsNot Nothing Then
            If proc.IsDirty Then
            Else
                MessageBox.Show(Form, proc.Notes, My.Application.Info.AssemblyName)
                ReadWithStaff = False
                Exit Function
            End If
        Else
            ReadWithStaff = False
            Exit Function
        End If

        outOrigRoster = proc.OriginalRoster
        outRosterToChange = proc.TargetRoster
        outStaff = proc.Staff

        ' The staff list used here is the one just fetched in proc.Staff, not one supplied by the
        ' caller.
        Call ConsolidateValidateRoster(outRosterToChange, SiteName, outStaff, GarviDex.GetAllDepartmentNames, StartDate, False)

        ReadWithStaff = True
    End Function

    Public Function ReadWithStaffAndSubmittedFlags(ByVal Form As Form, ByVal SiteName As String, ByVal StartDate As Date, ByVal EndDate As Date, ByRef outOrigRoster As ObsaTo.Core.Roster, ByRef outRosterToChange As ObsaTo.Core.Roster, ByRef outStaff As ObsaTo.Core.StaffList, ByRef outSubmittedFlags As List(Of Boolean), Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim v As New RosterRequest
        v.Title = SiteName
        v.StartDate = StartDate
        v.EndDate = EndDate
        v.CoreRef = BridaToAPIv2_0

        Dim proc As ReadResult = DoProcess(Form, AddressOf FetchRostersAndStaffWithFlags, v, "", "", False, ReEnableControlsOnSuccess, False)

        If proc IsNot Nothing Then
            If proc.IsDirty Then
            Else
                MessageBox.Show(Form, proc.Notes, My.Application.Info.AssemblyName)
                ReadWithStaffAndSubmittedFlags = False
                Exit Function
            End If
        Else
            ReadWithStaffAndSubmittedFlags = False
            Exit Function
        End If

        outOrigRoster = proc.OriginalRoster
        outRosterToChange = proc.TargetRoster
        outStaff = proc.Staff
        ' Flags is copied across as it is, and nothing here checks its length against the roster
        ' or the staff list.
        outSubmittedFlags = proc.Flags

        Call ConsolidateValidateRoster(outRosterToChange, SiteName, outStaff, GarviDex.GetAllDepartmentNames, StartDate, False)

        ReadWithStaffAndSubmittedFlags = True
    End Function

End Module
End Namespace
