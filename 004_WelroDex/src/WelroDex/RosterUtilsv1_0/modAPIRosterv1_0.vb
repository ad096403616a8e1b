' Loads and saves rosters through BridaToAPIv1_0. The long-running calls go through DoProcess, and
' failures are shown in a message box on the given form. Read fetches an original roster and an
' editable roster. It tidies the editable one: notes are capped, splits are clipped to business
' hours, empty or reversed splits are dropped, and roles the staff member may not hold are
' cleared. Write removes duplicate shifts and splits, stamps the audit fields and sends
' per-department sales, budgets and rostered hours. It then submits the original and changed
' rosters together. The other members sort shifts, total rostered minutes and copy a roster into a
' clRoster for printing; several loop over fourteen days from the start date.
Imports SolriNia
Imports WelroDex.Cloud.Session
Imports WelroDex.MessageBox

Namespace WelroDex.RosterUtilsv1_0
Public Module modAPIRosterv1_0

    ''' <summary>
    ''' Longest department note that RosterCloneDepartmentNotes keeps; longer notes are cut to this
    ''' many characters.
    ''' </summary>
    Private Const MAX_DEPT_NOTES_ALLOWED As Integer = 255

    ''' <summary>
    ''' Result that LoadRosters hands back through DoProcess: both rosters as filled by GetRosters,
    ''' its message and whether the load succeeded.
    ''' </summary>
    Private Class RosterLoadResult

        Public OrigRoster As Core.Roster
        Public ChangedRoster As Core.Roster
        Public Message As String
        Public Success As Boolean

    End Class

    ''' <summary>
    ''' Carries a save through DoProcess. Write fills StartDate, both rosters and Messages on the
    ''' way in. UpdateRoster returns a fresh instance whose Success, Warnings and Errors hold the
    ''' outcome.
    ''' </summary>
    Private Class RosterUpdateRequest

        Public StartDate As Date
        Public OrigRoster As Core.Roster
        Public ChangedRoster As Core.Roster
        ''' <summary>
        ''' Stays Nothing unless Write builds a list. Write sets it back to Nothing when only the
        ''' header was added or ManageBridaToInUse is off, and it is passed as it stands to
        ''' UpdateRosterAndExecuteSQL.
        ''' </summary>
        Public Messages As List(Of String) = Nothing
        Public Warnings As New List(Of String)
        Public Errors As New List(Of String)
        Public Success As Boolean

    End Class

    ''' <summary>
    ''' Returns True and fills both ByRef rosters only when the load succeeds. A failed load shows
    ''' its message and returns False; if DoProcess gives back nothing, False is returned with no
    ''' message. The original roster only has its notes capped and its splits sorted, while the
    ''' roster to change also goes through department, time and role checks.
    ''' </summary>
    Public Function Read(ByVal Form As Form, ByVal StartDate As Date, ByVal stfUse As clStaff, ByRef outOrigRoster As Core.Roster, ByRef outRosterToChange As Core.Roster, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        ' LoadRosters runs inside DoProcess with StartDate as its argument, and the returned
        ' object is cast back to RosterLoadResult.
        Dim dtReadDataBack As RosterLoadResult = DirectCast(DoProcess(Form, AddressOf LoadRosters, StartDate, "", "", False, ReEnableControlsOnSuccess, False), RosterLoadResult)

        If dtReadDataBack Is Nothing Then

            Return False

        End If

        If Not dtReadDataBack.Success Then

            modMessageBox.Show(Form, dtReadDataBack.Message, My.Application.Info.AssemblyName)
            Return False

        End If

        outOrigRoster = dtReadDataBack.OrigRoster
        RosterCloneDepartmentNotes(StartDate, outOrigRoster)
        SortSplits(outOrigRoster)
        outRosterToChange = dtReadDataBack.ChangedRoster
        RosterCloneDepartmentNotes(StartDate, outRosterToChange)
        ' Splits that survive clipping but still end at or before their start are removed next.
        ' This happens before the role checks, so ValidateRoles only sees splits of positive
        ' length.
        ValidateDepartmentsAndSplitTimes(outRosterToChange, stfUse, GarviDex.GetAllDepartmentNames)
        KillZeroLengthAndNegativeSplits(outRosterToChange)
        ' IsRotatingorTemplate is False here, so a role found in the staff member's group is also
        ' checked against public holidays and non-applicable days.
        ValidateRoles(outRosterToChange, stfUse, StartDate, False)

        Return True

    End Function

    ''' <summary>
    ''' Caps every department note for the fourteen days from StartDate at MAX_DEPT_NOTES_ALLOWED
    ''' characters, in place; for example, a 300-character note keeps its first 255 characters.
    ''' Notes at or under the limit are left untouched.
    ''' </summary>
    Private Sub RosterCloneDepartmentNotes(ByVal StartDate As Date, ByRef Ros As Core.Roster)

        For i As Integer = 0 To 13

            With Ros.Days(StartDate.AddDays(i))

                For idept As Integer = 0 To .DepartmentInfo.Count - 1

                    Dim NoteString As String = .DepartmentInfo(.DepartmentInfo.Keys(idept)).Notes

                    If NoteString.Length > MAX_DEPT_NOTES_ALLOWED Then

                        .DepartmentInfo(.DepartmentInfo.Keys(idept)).Notes = NoteString.Substring(0, MAX_DEPT_NOTES_ALLOWED)

                    End If

                Next

            End With

        Next

    End Sub

    ''' <summary>
    ''' Orders the splits of every shift by start time, for as many days as the roster holds counted
    ''' from Roster.StartDate. ShiftComparer's START_TIME and END_TIME cases read only each shift's
    ''' first split, so this sort makes that the earliest-starting one.
    ''' </summary>
    Private Sub SortSplits(ByRef Roster As Core.Roster)

        For iday As Integer = 0 To Roster.Days.Count - 1

            Dim rd As Core.RosterDay = Roster.Days(Roster.StartDate.AddDays(iday))

            For ishift As Integer = 0 To rd.Shifts.Count - 1

                rd.Shifts(ishift).Splits.Sort(Function(p1 As Core.Split, p2 As Core.Split) p1.StartTime.CompareTo(p2.StartTime))

            Next

        Next

    End Sub

    ''' <summary>
    ''' Returns True as soon as any day is marked published, and False for a roster with no days.
    ''' Each day is looked up by converting its key with CDate.
    ''' </summary>
    Public Function Published(ByRef Roster As Core.Roster) As Boolean

        For iday As Integer = 0 To Roster.Days.Count - 1

            Dim DayDate As Date = CDate(Roster.Days.Keys(iday))

            If Roster.Days(DayDate).Published Then Return True

        Next

        Return False

    End Function

    ''' <summary>
    ''' Worker that DoProcess runs for Read; the Form delegate it receives is not used here.
    ''' GetRosters is given the result's roster and message fields to fill, and its return value
    ''' becomes Success.
    ''' </summary>
    Private Function LoadRosters(ByVal Form As _comodLockForm.delUpdatePercentage, ByVal StartDate As Date) As RosterLoadResult

        Dim rv As New RosterLoadResult

        rv.Success = BridaToAPIv1_0.GetRosters(modSession.Username, StartDate, rv.OrigRoster, rv.ChangedRoster, rv.Message)

        Return rv

    End Function

    ''' <summary>
    ''' Saves ChangedRoster against OrigRoster, changing ChangedRoster first: CheckForWrite removes
    ''' duplicates and the audit block is overwritten. Returns False if DoProcess gives back
    ''' nothing, or if the update fails, in which case the warnings are shown. Errors from a
    ''' successful update are shown, but True is still returned.
    ''' </summary>
    Public Function Write(ByVal Form As Form, ByVal StartDate As Date, ByVal OrigRoster As Core.Roster, ByVal ChangedRoster As Core.Roster, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim SQLt As RosterUpdateRequest
        Dim sLocalUser As String
        Dim SalesToSend As List(Of Roster2.RosterRecord)
        Dim ErrorText As String
        Dim WarningText As String

        ' Runs first so the sales records, hours and saved roster below are all built from the
        ' deduplicated shifts.
        CheckForWrite(ChangedRoster, StartDate)

        'Record who is saving the roster
        sLocalUser = ""

        ' The local user stays empty when Access is Nothing. A system engineer is recorded with a
        ' fixed string-table text instead of a user name.
        If Access IsNot Nothing Then

            If Access.IsSystemEngineer Then

                sLocalUser = StringTable.StringTable.GetMessageText(242206)

            Else

                sLocalUser = Access.UserName

            End If

        End If

        ' Audit values come from the session's Orig fields, not the current Host and Username used
        ' elsewhere in this method.
        With ChangedRoster.Audit

            .Server = modSession.OrigHost
            .LocalUser = sLocalUser
            .UserName = modSession.OrigUsername
            .UserDesc = modSession.OrigUserDesc
            .Location = modSession.OrigLocation

        End With

        SQLt = New RosterUpdateRequest
        SQLt.Messages = New List(Of String)

        ' This header is the only message added before the loops, and only when ManageBridaToInUse
        ' is on. The count check after the loops relies on it being the sole entry when no sales
        ' statements follow.
        If modSportal.ManageBridaToInUse Then

            SQLt.Messages.Add(StringTable.StringTable.GetMessageText(242248) & modSession.Host &
                              StringTable.StringTable.GetMessageText(242296) & modSession.Username &
                              StringTable.StringTable.GetMessageText(242296) & GarviDex.Sites(0).FullSiteName &
                              StringTable.StringTable.GetMessageText(242306))

        End If

        ' With cost centres off or unset, the shared GarviDex list is replaced by a single empty
        ' name, and that change stays for later callers. The loop then runs once per day, using
        ' the "" entry of DepartmentInfo.
        If GarviDex.CostCentres Is Nothing OrElse Not GarviDex.UseCostCentres Then

            GarviDex.CostCentres = New List(Of String)
            GarviDex.CostCentres.Add("")

        End If

        SalesToSend = New List(Of Roster2.RosterRecord)

        ' One record is built per cost centre per day, whatever the sales values. For example,
        ' three cost centres on a weekly roster give 3 × 7 = 21 records.
        For iCostCentre As Integer = 0 To GarviDex.CostCentres.Count - 1

            ' 13 or 6 is the last day offset, so a fortnightly roster covers 14 days and a weekly
            ' one covers 7.
            Dim DaysToRunThrough As Integer = If(GarviDex.FortnightlyRoster, 13, 6)

            For i As Integer = 0 To DaysToRunThrough

                ' Actual sales are sent in hundredths as a whole number, so an override of 12.34
                ' becomes 1234. A zero or negative result leaves the shift end unset and adds no
                ' message.
                Dim ActualSales As Integer = CInt(ChangedRoster.Days(StartDate.AddDays(i)).DepartmentInfo(GarviDex.CostCentres(iCostCentre)).OverrideActualSales * 100)
                Dim rs As New Roster2.RosterRecord

                If ActualSales > 0 Then

                    If modSportal.ManageBridaToInUse Then

                        SQLt.Messages.Add(StringTable.StringTable.GetMessageText(242314) & modSession.Host &
                                          StringTable.StringTable.GetMessageText(242648) & modSession.Username &
                                          StringTable.StringTable.GetMessageText(242684) & Format(StartDate.AddDays(i), StringTable.StringTable.GetMessageText(12760)) &
                                          StringTable.StringTable.GetMessageText(242696) & CStr(ActualSales) &
                                          StringTable.StringTable.GetMessageText(242708) & GarviDex.CostCentres(iCostCentre) &
                                          StringTable.StringTable.GetMessageText(242724) & CStr(ActualSales))

                    End If

                    rs.SetShiftEnd(ActualSales)

                End If

                Dim WorkedRoles As New List(Of String)
                Dim NotWorkedRoles As New List(Of String)
                ' Groups.At(StartDate) gives the same pay group for every day, so the role lists
                ' come out the same on each pass. Only the worked roles feed the hours total
                ' below.
                Dim PayGroup As clGroups.clPayGroup = Groups.At(StartDate)

                For iRole As Integer = 0 To PayGroup.Roles.Count - 1

                    If PayGroup.Roles(iRole).IsWorked Then

                        WorkedRoles.Add(PayGroup.Roles(iRole).Name)

                    Else

                        NotWorkedRoles.Add(PayGroup.Roles(iRole).Name)

                    End If

                Next

                rs.SiteCode = modSession.Username
                rs.Department = GarviDex.CostCentres(iCostCentre)
                ' The date text uses a format pattern read from the string table, the same pattern
                ' as in the sales message above.
                rs.RosterDate = Format(StartDate.AddDays(i), StringTable.StringTable.GetMessageText(12760))
                ' Projected sales are also sent in hundredths (1500.25 becomes 150025), without
                ' the positive check applied to actual sales.
                rs.SetShiftStart(ChangedRoster.Days(StartDate.AddDays(i)).DepartmentInfo(GarviDex.CostCentres(iCostCentre)).ProjectedSales * 100)
                ' The cost centre is not passed to TotalMinutesRostered, so each cost centre's
                ' record for a day gets that day's total minutes for the worked roles.
                rs.SetHours(RosterRules.RosterCalculations2.TotalMinutesRostered(ChangedRoster.Days(StartDate.AddDays(i)), WorkedRoles))

                SalesToSend.Add(rs)

            Next

        Next

        If SalesToSend.Count > 0 Then

            ' Sales and budgets are sent before the roster update itself, with
            ' DisableChangesToDataOnServer passed through unchanged.
            modSportal.Send_SalesAndBudgetsToSportal(modSession.Username, SalesToSend, modSession.DisableChangesToDataOnServer)

        End If

        'Only the first statement was added so there is nothing to run
        If SQLt.Messages.Count = 1 Then

            SQLt.Messages = Nothing

        End If

        ' Statements are forwarded only when ManageBridaToInUse is on; otherwise UpdateRoster
        ' receives Nothing for them.
        If Not modSportal.ManageBridaToInUse Then

            SQLt.Messages = Nothing

        End If

        With SQLt

            .StartDate = StartDate
            .OrigRoster = OrigRoster
            .ChangedRoster = ChangedRoster

        End With

        ' UpdateRoster returns a new request object, so after this line SQLt holds only the
        ' update's Success, Warnings and Errors, not the rosters sent.
        SQLt = DirectCast(DoProcess(Form, AddressOf UpdateRoster, SQLt, "", "", False, ReEnableControlsOnSuccess, False), RosterUpdateRequest)

        If SQLt Is Nothing Then

            Return False

        End If

        If Not SQLt.Success Then

            WarningText = ""

            For h As Integer = 0 To SQLt.Warnings.Count - 1

                ' Warnings are joined with a string-table separator placed only between entries,
                ' so warnings a and b become a, separator, b.
                WarningText = WarningText & If(WarningText = "", "", StringTable.StringTable.GetMessageText(4824)) & SQLt.Warnings(h)

            Next

            modMessageBox.Show(Form, WarningText, My.Application.Info.AssemblyName)

            Return False

        End If

        ' Errors are reported only after a successful update; a failed update has already shown
        ' its warnings and returned.
        If SQLt.Errors.Count > 0 Then

            ErrorText = ""

            For h As Integer = 0 To SQLt.Errors.Count - 1

                ErrorText = ErrorText & If(ErrorText = "", "", StringTable.StringTable.GetMessageText(4824)) & SQLt.Errors(h)

            Next

            modMessageBox.Show(Form, ErrorText, My.Application.Info.AssemblyName)

        End If

        Return True

    End Function

    ''' <summary>
    ''' Tidies ToCheck in place for each of the fourteen days from StartDate and stamps the running
    ''' application's version on it. Shifts are scanned from last to first, so RemoveAt never moves
    ''' an index still to be visited.
    ''' </summary>
    Public Sub CheckForWrite(ByRef ToCheck As Core.Roster, ByVal StartDate As Date)

        Dim RosterToRefill As Core.Roster
        Dim liDayToRewrite As Integer
        Dim lElementCount As Integer
        Dim vVariableValueToUse As String
        Dim bKillLoopCheckTimeAndCode As Boolean
        Dim dtDayDataToUse As Core.RosterDay
        Dim lSplit0ToCheck As Integer
        Dim lSplit1ToCheck As Integer
        Dim tsTimeDiffFromSplits As TimeSpan
        Dim liVersionCompareTest As Integer

        ToCheck.SoftwareVersion = My.Application.Info.Version.ToString
        ' RosterToRefill is the same object as ToCheck, so every removal below changes the
        ' caller's roster.
        RosterToRefill = ToCheck

        'Run through all days in roster.
        For liDayToRewrite = 0 To 13

            'Set an object reference to the RosterDay
            dtDayDataToUse = RosterToRefill.Days(StartDate.AddDays(liDayToRewrite))

            'Start on last shift. Scroll backward through to 0
            For lElementCount = dtDayDataToUse.Shifts.Count - 1 To 0 Step -1

                'Make a copy of the code in this shift
                vVariableValueToUse = dtDayDataToUse.Shifts(lElementCount).StaffCode

                ' A shift with no staff code but with splits is kept, and its duplicate splits are
                ' still removed.
                If vVariableValueToUse = "" AndAlso dtDayDataToUse.Shifts(lElementCount).Splits.Count = 0 Then

                    'Empty shift without a staff code
                    dtDayDataToUse.Shifts.RemoveAt(lElementCount)

                Else

                    bKillLoopCheckTimeAndCode = False

                    ' Of two shifts with the same staff code, the later one is removed and the
                    ' first is kept. For codes A, B, A, the third shift goes and A, B remains.
                    If vVariableValueToUse <> "" Then

                        'Run through the rest of the shifts in the day (find everything else with the same code)
                        For liVersionCompareTest = lElementCount - 1 To 0 Step -1

                            If dtDayDataToUse.Shifts(liVersionCompareTest).StaffCode = vVariableValueToUse Then

                                dtDayDataToUse.Shifts.RemoveAt(lElementCount)
                                ' Set so the split check is skipped, because lElementCount no
                                ' longer points at the removed shift.
                                bKillLoopCheckTimeAndCode = True
                                Exit For

                            End If

                        Next

                    End If

                    If Not bKillLoopCheckTimeAndCode Then

                        'Run backwards thru all splits in shift and remove any that repeat the times of an earlier split.
                        For lSplit1ToCheck = dtDayDataToUse.Shifts(lElementCount).Splits.Count - 1 To 0 Step -1

                            For lSplit0ToCheck = lSplit1ToCheck - 1 To 0 Step -1

                                ' Two splits are duplicates only when both start and end differ by
                                ' zero minutes. On a match the later split is removed and the
                                ' inner loop stops, since its index is gone. For example,
                                ' 9:00–12:00, 13:00–17:00, 9:00–12:00 becomes the first two.
                                tsTimeDiffFromSplits = dtDayDataToUse.Shifts(lElementCount).Splits(lSplit0ToCheck).StartTime - dtDayDataToUse.Shifts(lElementCount).Splits(lSplit1ToCheck).StartTime

                                If tsTimeDiffFromSplits.TotalMinutes = 0 Then

                                    tsTimeDiffFromSplits = dtDayDataToUse.Shifts(lElementCount).Splits(lSplit0ToCheck).EndTime - dtDayDataToUse.Shifts(lElementCount).Splits(lSplit1ToCheck).EndTime

                                    If tsTimeDiffFromSplits.TotalMinutes = 0 Then

                                        dtDayDataToUse.Shifts(lElementCount).Splits.RemoveAt(lSplit1ToCheck)
                                        Exit For

                                    End If

                                End If

                            Next

                        Next

                    End If

                End If

            Next

            dtDayDataToUse = Nothing

        Next

        RosterToRefill = Nothing

    End Sub

    ''' <summary>
    ''' Worker that DoProcess runs for Write; the Form delegate is not used. The update's warnings
    ''' and errors go into the new object's lists, which start empty.
    ''' </summary>
    Private Function UpdateRoster(ByVal Form As _comodLockForm.delUpdatePercentage, ByVal InMainType As RosterUpdateRequest) As RosterUpdateRequest

        Dim rv As New RosterUpdateRequest

        rv.Success = BridaToAPIv1_0.UpdateRosterAndExecuteSQL(modSession.Username, InMainType.StartDate, InMainType.OrigRoster, InMainType.ChangedRoster, InMainType.Messages, rv.Warnings, rv.Errors)

        Return rv

    End Function

    ''' <summary>
    ''' Clears, in place, any split role the staff member may not hold, over the fourteen days from
    ''' StartDate. Shifts without a staff code and splits with an empty role are left alone. The pay
    ''' group is taken once at StartDate for every day. With IsRotatingorTemplate True, a role found
    ''' in the staff member's group is kept without the date checks of OrphanIsValidRole.
    ''' </summary>
    Public Sub ValidateRoles(ByRef Roster As Core.Roster, ByVal stfUse As clStaff, ByVal StartDate As Date, ByVal IsRotatingorTemplate As Boolean)

        Dim PayGroup As clGroups.clPayGroup
        Dim StaffGroup As clGroups.clGroup
        Dim RoleIndex As Integer
        Dim CurrentShift As Core.Shift
        Dim ub As Date

        PayGroup = Groups.At(StartDate)

        For I As Integer = 0 To 13

            ub = StartDate.AddDays(I)

            For J As Integer = Roster.Days(ub).Shifts.Count - 1 To 0 Step -1

                CurrentShift = Roster.Days(ub).Shifts(J)

                'Check only shifts that have a staff code
                If CurrentShift.StaffCode <> "" Then

                    For Index As Integer = CurrentShift.Splits.Count - 1 To 0 Step -1

                        If CurrentShift.Splits(Index).Role <> "" Then

                            ' With no group found for the staff member, the role is cleared
                            ' outright; the allowance exception below does not apply in this case.
                            StaffGroup = GetPayGroup(stfUse, CurrentShift.StaffCode, PayGroup)

                            If StaffGroup Is Nothing Then

                                CurrentShift.Splits(Index).Role = ""

                            Else

                                ' -1 means the role is not among the roles of the staff member's
                                ' group in this pay group.
                                RoleIndex = PayGroup.IndexOfRole(CurrentShift.Splits(Index).Role, StaffGroup.Name)

                                If RoleIndex = -1 Then

                                    'Allowances are kept even though they are not roles of the group
                                    If SiteSettings.Allowances.IndexOf(CurrentShift.Splits(Index).Role) = -1 Then

                                        CurrentShift.Splits(Index).Role = ""

                                    End If

                                ElseIf Not IsRotatingorTemplate Then

                                    If Not OrphanIsValidRole(StartDate, I, PayGroup, RoleIndex, CurrentShift.Splits(Index)) Then

                                        CurrentShift.Splits(Index).Role = ""

                                    End If

                                End If

                            End If

                        End If

                    Next

                End If

                CurrentShift = Nothing

            Next

        Next

    End Sub

    ''' <summary>
    ''' Checks one split against the date rules of role RoleToValidate in PG and returns False at
    ''' the first rule broken. The day's periods come from GetDaysParts using the public and local
    ''' holiday lists. A public-holiday-only role needs the split wholly inside one period; a role
    ''' barred on public holidays fails if the split overlaps any period by more than zero minutes.
    ''' Then the days of the split's start and end are checked against the role's NADays.
    ''' </summary>
    Private Function OrphanIsValidRole(ByVal StartDate As Date, ByVal DayIndex As Integer, ByVal PG As clGroups.clPayGroup, ByVal RoleToValidate As Integer, ByVal Split As Core.Split) As Boolean

        Dim dWeekDays As List(Of clPeriod)
        Dim SplitPeriod As clPeriod
        Dim bIsOnPH As Boolean
        Dim tsTimeDiffFromSplits As TimeSpan
        Dim StartRoleDay As Integer
        Dim EndRoleDay As Integer

        dWeekDays = GetDaysParts(StartDate.AddDays(DayIndex), PubHols, LocHols, True, Nothing)
        ' SplitPeriod pairs the roster day with the split's own start and end times and is
        ' compared with each period from GetDaysParts.
        SplitPeriod = New clPeriod(StartDate.AddDays(DayIndex), Split.StartTime, Split.EndTime)

        If PG.Roles(RoleToValidate).ApplicPHOnly Then

            'Role only applies on public holidays, so the split must lie within one
            bIsOnPH = False

            For l As Integer = 0 To dWeekDays.Count - 1

                If dWeekDays.Item(l).Contains(SplitPeriod, True) Then

                    bIsOnPH = True
                    Exit For

                End If

            Next

            If Not bIsOnPH Then

                Return False

            End If

        ElseIf PG.Roles(RoleToValidate).ApplicNotPH Then

            'Role doesn't apply on public holidays, so the split must not overlap one
            For l As Integer = 0 To dWeekDays.Count - 1

                If dWeekDays.Item(l).OverlapMinutes(SplitPeriod) > 0 Then

                    Return False

                End If

            Next

        End If

        'Check for NaDay
        'Day indexes should be converted to Monday based day indexes
        tsTimeDiffFromSplits = Split.StartTime.Date - StartDate.Date
        ' Offsets are whole days from StartDate to each end of the split. A split from day 3 at
        ' 22:00 to day 4 at 02:00 gives 3 and 4, so both days must be applicable. Each offset is
        ' converted using GarviDex.StartingWeekDayIndex before indexing NADays.
        StartRoleDay = CInt(tsTimeDiffFromSplits.TotalDays)
        tsTimeDiffFromSplits = Split.EndTime.Date - StartDate.Date
        EndRoleDay = CInt(tsTimeDiffFromSplits.TotalDays)

        If PG.Roles(RoleToValidate).NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, StartRoleDay)) Then

            'Found the role specified on a Non - Applicable day.
            Return False

        End If

        If PG.Roles(RoleToValidate).NADays(ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, EndRoleDay)) Then

            Return False

        End If

        'Valid Role and valid day if it got here without killing it.
        Return True

    End Function

    ''' <summary>
    ''' Clips every split to GarviDex.BusinessHours for the fourteen days from Roster.StartDate, in
    ''' place. Splits ending at or before opening, or starting at or after closing, are removed;
    ''' others have their out-of-hours end moved in. With hours 08:00–18:00, 07:00–09:00 becomes
    ''' 08:00–09:00, 17:00–19:00 becomes 17:00–18:00, and 18:00–20:00 is removed. Shifts and splits
    ''' run from last to first so removals leave the indexes still to visit unchanged.
    ''' </summary>
    Public Sub ValidateDepartmentsAndSplitTimes(ByRef Roster As Core.Roster, ByVal stfUse As clStaff, ByVal ValidDepartments As List(Of String))

        For lWeekDayIndex As Integer = 0 To 13

            Dim ForDate As Date = Roster.StartDate.AddDays(lWeekDayIndex)

            For I As Integer = Roster.Days(Roster.StartDate.AddDays(lWeekDayIndex)).Shifts.Count - 1 To 0 Step -1

                Dim CurrentShift As Core.Shift = Roster.Days(ForDate).Shifts(I)

                ' When departments exist, a default department is first worked out: it is the
                ' first valid department, or the staff member's own first department when the code
                ' is found in stfUse. The time clipping that follows is the same as in the Else
                ' branch.
                If ValidDepartments.Count > 0 Then

                    Dim Index As Integer = stfUse.IndexOf(CurrentShift.StaffCode, True)

                    'Start with the first valid department - then get the list of departments for the employee.
                    Dim DefaultDept As String = ValidDepartments.Item(0)
                    Dim DeptsForTheEmployee As New List(Of String)

                    If Index <> -1 Then

                        DeptsForTheEmployee = RosterRules2.StaffRosterHelpers.GetStaffDepartments(modSession.Username, stfUse(Index).Code)

                        If DeptsForTheEmployee.Count > 0 Then

                            DefaultDept = DeptsForTheEmployee.Item(0)

                        End If

                        DeptsForTheEmployee.Add(DefaultDept)

                    End If

                    For splitindex As Integer = CurrentShift.Splits.Count - 1 To 0 Step -1

                        'Remove splits fully outside of the business hours and trim those that partially overlap.
                        If New clTime(ForDate, CurrentShift.Splits.Item(splitindex).EndTime) <= GarviDex.BusinessHours.Span.StartTime OrElse New clTime(ForDate, CurrentShift.Splits.Item(splitindex).StartTime) >= GarviDex.BusinessHours.Span.EndTime Then

                            CurrentShift.Splits.RemoveAt(splitindex)

                        Else

                            If New clTime(ForDate, CurrentShift.Splits.Item(splitindex).StartTime) < GarviDex.BusinessHours.Span.StartTime Then

                                CurrentShift.Splits.Item(splitindex).StartTime = GarviDex.BusinessHours.Span.StartTime.ToDate(ForDate, False)

                            End If

                            If New clTime(ForDate, CurrentShift.Splits.Item(splitindex).EndTime) > GarviDex.BusinessHours.Span.EndTime Then

                                CurrentShift.Splits.Item(splitindex).EndTime = GarviDex.BusinessHours.Span.EndTime.ToDate(ForDate, False)

                            End If

                        End If

                    Next

                Else

                    For splitindex As Integer = CurrentShift.Splits.Count - 1 To 0 Step -1

                        If New clTime(ForDate, CurrentShift.Splits.Item(splitindex).EndTime) <= GarviDex.BusinessHours.Span.StartTime OrElse New clTime(ForDate, CurrentShift.Splits.Item(splitindex).StartTime) >= GarviDex.BusinessHours.Span.EndTime Then

                            CurrentShift.Splits.RemoveAt(splitindex)

                        Else

                            If New clTime(ForDate, CurrentShift.Splits.Item(splitindex).StartTime) < GarviDex.BusinessHours.Span.StartTime Then

                                CurrentShift.Splits.Item(splitindex).StartTime = GarviDex.BusinessHours.Span.StartTime.ToDate(ForDate, False)

                            End If

                            If New clTime(ForDate, CurrentShift.Splits.Item(splitindex).EndTime) > GarviDex.BusinessHours.Span.EndTime Then

                                CurrentShift.Splits.Item(splitindex).EndTime = GarviDex.BusinessHours.Span.EndTime.ToDate(ForDate, False)

                            End If

                        End If

                    Next

                End If

                CurrentShift = Nothing

            Next

        Next

    End Sub

    ''' <summary>
    ''' Removes splits whose end is at or before their start, for as many days as the roster holds
    ''' from Roster.StartDate. Each shift's splits are sorted by start time first, so the surviving
    ''' splits are left in start order.
    ''' </summary>
    Public Sub KillZeroLengthAndNegativeSplits(ByRef Roster As Core.Roster)

        Dim rdayindex As Integer
        Dim dtDayData As Core.RosterDay
        Dim iShiftNumber As Integer
        Dim iSplitNumber As Integer
        Dim maxday As Integer
        Dim maxshift As Integer

        maxday = Roster.Days.Count - 1

        'Go through all days
        For rdayindex = 0 To maxday

            dtDayData = Roster.Days(Roster.StartDate.AddDays(rdayindex))
            maxshift = dtDayData.Shifts.Count - 1

            For iShiftNumber = 0 To maxshift

                'Sort Splits by start time
                dtDayData.Shifts(iShiftNumber).Splits.Sort(Function(p1 As Core.Split, p2 As Core.Split) p1.StartTime.CompareTo(p2.StartTime))

                iSplitNumber = dtDayData.Shifts(iShiftNumber).Splits.Count - 1

                ' Walks from the last split down so RemoveAt does not move any split still to be
                ' checked. For example, 09:00–09:00 and 14:00–13:00 are removed and 10:00–12:00 is
                ' kept.
                While iSplitNumber >= 0

                    If dtDayData.Shifts(iShiftNumber).Splits(iSplitNumber).EndTime <= dtDayData.Shifts(iShiftNumber).Splits(iSplitNumber).StartTime Then

                        'Splitset length is 0 or negative so remove the splitset.
                        dtDayData.Shifts(iShiftNumber).Splits.RemoveAt(iSplitNumber)

                    End If

                    iSplitNumber -= 1

                End While

            Next

            dtDayData = Nothing

        Next

    End Sub

    ''' <summary>
    ''' Sorts each of the fourteen days' shifts in place, with a new ShiftComparer per day built
    ''' from the same staff list, sort method and code order.
    ''' </summary>
    Public Sub Sort(ByRef Roster As Core.Roster, ByVal StartDate As Date, ByVal stfUse As clStaff, ByVal SortMethod As enmRosterSort, ByVal StaffCodeOrder As List(Of String))

        For iday As Integer = 0 To 13

            Roster.Days(StartDate.AddDays(iday)).Shifts.Sort(New ShiftComparer(stfUse, SortMethod, StaffCodeOrder))

        Next

    End Sub

    ''' <summary>
    ''' Copies the roster into a new clRoster. For each day it adds, per department, a notes entry,
    ''' an override-sales entry and a projected-sales entry. It also adds one row per shift with its
    ''' splits turned into periods, plus the day's published flag. Only the first 7 days are copied
    ''' unless the roster is fortnightly, when all 14 are.
    ''' </summary>
    Public Function ConvertToclRosterForPrinting(ByVal StartDate As Date, ByVal Roster As Core.Roster) As clRoster

        Dim sRosterToPrint As New clRoster
        Dim iDeptLoop As Integer

        'Start of week
        sRosterToPrint.RosterStartDate = StartDate.Date

        sRosterToPrint.StaffCodeOrder = Roster.StaffCodeOrder

        Dim iWeekLength As Integer = If(GarviDex.FortnightlyRoster, 13, 6)

        For lWeekDayindex As Integer = 0 To iWeekLength

            Dim dtDayData As Core.RosterDay = Roster.Days(StartDate.AddDays(lWeekDayindex))
            Dim strDeptNameToProcess As String
            Dim rsSalesToSave As clRoster.clSales
            Dim rsProjSalesToSave As clRoster.clSales

            For iDeptLoop = 0 To dtDayData.DepartmentInfo.Count - 1

                strDeptNameToProcess = CStr(dtDayData.DepartmentInfo.Keys(iDeptLoop))

                ' Departments are taken in the order DepartmentInfo lists them, so the notes list
                ' and both sales lists line up entry for entry.
                sRosterToPrint.rawDays(lWeekDayindex).rawDeptNotes.Add(New clRoster.clDeptNotes(strDeptNameToProcess, dtDayData.DepartmentInfo(strDeptNameToProcess).Notes))

                rsSalesToSave = New clRoster.clSales
                rsSalesToSave.Department = strDeptNameToProcess
                rsSalesToSave.Sales = dtDayData.DepartmentInfo(strDeptNameToProcess).OverrideActualSales
                sRosterToPrint.rawDays(lWeekDayindex).rawOverrideActSales.Add(rsSalesToSave)

                rsProjSalesToSave = New clRoster.clSales
                rsProjSalesToSave.Department = strDeptNameToProcess
                rsProjSalesToSave.Sales = dtDayData.DepartmentInfo(strDeptNameToProcess).ProjectedSales
                sRosterToPrint.rawDays(lWeekDayindex).rawProjSales.Add(rsProjSalesToSave)

            Next

            Dim lShiftIndex As Integer

            For lShiftIndex = 0 To dtDayData.Shifts.Count - 1

                Dim sRawRow As clRoster.clRow

                sRawRow = New clRoster.clRow

                'Each shift has a Staff code so create a row for this staff code
                sRawRow.StaffCode = dtDayData.Shifts(lShiftIndex).StaffCode

                ' Split-end types are converted to modEnums.enmSplitEnds by value, here for the
                ' row and below for each split.
                sRawRow.EndOfShiftType = CType(dtDayData.Shifts(lShiftIndex).EndOfShiftType, modEnums.enmSplitEnds)

                Dim SplitIndex As Integer

                For SplitIndex = 0 To dtDayData.Shifts(lShiftIndex).Splits.Count - 1

                    Dim rsRawSplit As Core.Split
                    Dim RawSplittoAdd As clRoster.clSplit

                    'Get the next splitset to work with.
                    rsRawSplit = dtDayData.Shifts(lShiftIndex).Splits(SplitIndex)

                    RawSplittoAdd = New clRoster.clSplit
                    RawSplittoAdd.Department = rsRawSplit.Department
                    RawSplittoAdd.RoleType = rsRawSplit.Role
                    RawSplittoAdd.EndShiftType = CType(rsRawSplit.EndShiftType, modEnums.enmSplitEnds)
                    ' Each split becomes a clPeriod on its roster day, running from the split's
                    ' start time to its end time.
                    RawSplittoAdd.Span = New clPeriod(StartDate.AddDays(lWeekDayindex), rsRawSplit.StartTime, rsRawSplit.EndTime)

                    sRawRow.Splits.Add(RawSplittoAdd)

                    rsRawSplit = Nothing

                Next

                sRosterToPrint.rawDays(lWeekDayindex).Rows.Add(sRawRow, False)

            Next

            sRosterToPrint.rawDays(lWeekDayindex).Published = Roster.Days(StartDate.AddDays(lWeekDayindex)).Published

            dtDayData = Nothing

        Next

        Return sRosterToPrint

    End Function

    ''' <summary>
    ''' Adds up rostered minutes in RolesToInclude over the first 7 days, or 14 when the roster is
    ''' fortnightly. An empty DepartmentFilter counts all departments; otherwise only the named
    ''' department is counted.
    ''' </summary>
    Public Function MinutesRosteredForDepartment(ByVal Roster As Core.Roster, ByVal StartDate As Date, ByVal DepartmentFilter As String, ByVal RolesToInclude As List(Of String)) As Long

        'Returns the number of minutes rostered for staff
        MinutesRosteredForDepartment = 0

        'Count just the minutes for the first week or the entire fortnight
        Dim DaysToRunThrough As Integer

        If GarviDex.FortnightlyRoster Then

            DaysToRunThrough = 13

        Else

            DaysToRunThrough = 6

        End If

        For lWeekDayIndex As Integer = 0 To DaysToRunThrough

            If DepartmentFilter = "" Then

                MinutesRosteredForDepartment += RosterRules.RosterCalculations2.TotalMinutesRostered(Roster.Days(StartDate.AddDays(lWeekDayIndex)), RolesToInclude)

            Else

                MinutesRosteredForDepartment += RosterRules.RosterCalculations2.TotalMinutesForDepartmentRoles(Roster.Days(StartDate.AddDays(lWeekDayIndex)), DepartmentFilter, RolesToInclude)

            End If

        Next

    End Function

    ''' <summary>
    ''' Gives the same totals as the single-department overload. An empty list means every
    ''' department, and a non-empty list limits the count to those departments.
    ''' </summary>
    Public Function MinutesRosteredForDepartment(ByVal Roster As Core.Roster, ByVal StartDate As Date, ByVal DepartmentFilter As List(Of String), ByVal RolesToInclude As List(Of String)) As Long

        'Returns the number of minutes rostered for staff
        MinutesRosteredForDepartment = 0

        'Count just the minutes for the first week or the entire fortnight
        Dim DaysToRunThrough As Integer

        If GarviDex.FortnightlyRoster Then

            DaysToRunThrough = 13

        Else

            DaysToRunThrough = 6

        End If

        For lWeekDayIndex As Integer = 0 To DaysToRunThrough

            If DepartmentFilter.Count = 0 Then

                MinutesRosteredForDepartment += RosterRules.RosterCalculations2.TotalMinutesRostered(Roster.Days(StartDate.AddDays(lWeekDayIndex)), RolesToInclude)

            Else

                MinutesRosteredForDepartment += RosterRules.RosterCalculations2.TotalMinutesForDepartments(Roster.Days(StartDate.AddDays(lWeekDayIndex)), DepartmentFilter, RolesToInclude)

            End If

        Next

    End Function

    ''' <summary>
    ''' Totals one staff member's rostered minutes in RolesToInclude over all fourteen days,
    ''' whatever GarviDex.FortnightlyRoster says. An empty DepartmentFilter counts every department.
    ''' </summary>
    Public Function MinutesRosteredForStaffMemberInDepartment(ByVal Roster As Core.Roster, ByVal StartDate As Date, ByVal StaffCode As String, ByVal DepartmentFilter As String, ByVal RolesToInclude As List(Of String)) As Long

        MinutesRosteredForStaffMemberInDepartment = 0

        For lWeekDayIndex As Integer = 0 To 13

            If DepartmentFilter = "" Then

                MinutesRosteredForStaffMemberInDepartment += RosterRules.RosterCalculations2.MinutesRosteredForNamedStaff(Roster.Days(StartDate.AddDays(lWeekDayIndex)), StaffCode, RolesToInclude)

            Else

                MinutesRosteredForStaffMemberInDepartment += RosterRules.RosterCalculations2.MinutesRosteredForStaffByDate(Roster.Days(StartDate.AddDays(lWeekDayIndex)), StaffCode, DepartmentFilter, RolesToInclude)

            End If

        Next

    End Function

    ''' <summary>
    ''' Same as the string overload but takes a list of departments; a Nothing or empty list counts
    ''' every department.
    ''' </summary>
    Public Function MinutesRosteredForStaffMemberInDepartment(ByVal Roster As Core.Roster, ByVal StartDate As Date, ByVal StaffCode As String, ByVal DepartmentFilter As List(Of String), ByVal RolesToInclude As List(Of String)) As Long

        MinutesRosteredForStaffMemberInDepartment = 0

        For lWeekDayIndex As Integer = 0 To 13

            If DepartmentFilter Is Nothing OrElse DepartmentFilter.Count = 0 Then

                MinutesRosteredForStaffMemberInDepartment += RosterRules.RosterCalculations2.MinutesRosteredForNamedStaff(Roster.Days(StartDate.AddDays(lWeekDayIndex)), StaffCode, RolesToInclude)

            Else

                MinutesRosteredForStaffMemberInDepartment += RosterRules.RosterCalculations2.MinutesRosteredForStaffByRoles(Roster.Days(StartDate.AddDays(lWeekDayIndex)), StaffCode, DepartmentFilter, RolesToInclude)

            End If

        Next

    End Function

    ''' <summary>
    ''' Orders the shifts of one day for Sort by the enmRosterSort chosen at construction. Several
    ''' cases read only the first split of each shift, so they rely on the splits already being in
    ''' start order.
    ''' </summary>
    Private Class ShiftComparer
        Implements IComparer(Of Core.Shift)

        Private SortType As enmRosterSort
        Private stfUse As clStaff
        Private StaffCodeOrder As New List(Of String)

        Public Sub New(ByVal stfUse As clStaff, ByVal eSort As enmRosterSort, ByVal StaffCodeOrder As List(Of String))

            Me.stfUse = Clone(Of clStaff)(stfUse)
            SortType = eSort
            Me.StaffCodeOrder = Clone(Of List(Of String))(StaffCodeOrder)

        End Sub

        ''' <summary>
        ''' Returns a negative number, zero or a positive number as x sorts before, with or after y.
        ''' The name cases use String.Compare on StaffName results. The third StaffName argument is
        ''' True for FIRST_NAME_OR_DISPLAY_NAME and False for SURNAME_OR_DISPLAY_NAME.
        ''' </summary>
        Public Function Compare(ByVal x As Core.Shift, ByVal y As Core.Shift) As Integer Implements IComparer(Of Core.Shift).Compare

            'IF A < B THEN returns -1
            'IF A = B THEN returns 0
            'IF A > B THEN returns 1

            Dim SortMethod As enmRosterSort = SortType

            Compare = 0

            Select Case SortMethod

                Case enmRosterSort.FIRST_NAME_OR_DISPLAY_NAME

                    Return String.Compare(StaffName(stfUse, True, True, x.StaffCode, False, False, "", False), StaffName(stfUse, True, True, y.StaffCode, False, False, "", False))

                Case enmRosterSort.SURNAME_OR_DISPLAY_NAME

                    Return String.Compare(StaffName(stfUse, True, False, x.StaffCode, False, False, "", False), StaffName(stfUse, True, False, y.StaffCode, False, False, "", False))

                Case enmRosterSort.PAYROLL_CODE

                    Dim xPayrollCode As String = ""
                    Dim yPayrollCode As String = ""

                    ' Both payroll code strings start empty and are passed into the StaffName
                    ' calls and then to ComparePayrollCodes along with the two names.
                    Return ComparePayrollCodes(StaffName(stfUse, False, False, x.StaffCode, False, False, xPayrollCode, False), StaffName(stfUse, False, False, y.StaffCode, False, False, yPayrollCode, False), xPayrollCode, yPayrollCode)

                Case enmRosterSort.START_TIME

                    ' Shifts without splits sort after shifts with splits, and two empty shifts
                    ' compare equal. Otherwise the first splits' start times decide.
                    If x.Splits.Count = 0 AndAlso y.Splits.Count = 0 Then

                        Return 0

                    ElseIf x.Splits.Count = 0 Then

                        Return 1

                    ElseIf y.Splits.Count = 0 Then

                        Return -1

                    End If

                    Return x.Splits.Item(0).StartTime.CompareTo(y.Splits.Item(0).StartTime)

                Case enmRosterSort.END_TIME

                    ' Same empty-shift rule as START_TIME, then the first splits' end times
                    ' decide.
                    If x.Splits.Count = 0 AndAlso y.Splits.Count = 0 Then

                        Return 0

                    ElseIf x.Splits.Count = 0 Then

                        Return 1

                    ElseIf y.Splits.Count = 0 Then

                        Return -1

                    End If

                    Return x.Splits.Item(0).EndTime.CompareTo(y.Splits.Item(0).EndTime)

                Case enmRosterSort.ROSTER_BY_EMPLOYEE

                    'Sort by the order of the staff codes. Codes not in the list go to the bottom.
                    Dim iX As Integer = StaffCodeOrder.IndexOf(x.StaffCode)
                    Dim iY As Integer = StaffCodeOrder.IndexOf(y.StaffCode)

                    ' Equal indexes compare as equal, including two codes that are both absent
                    ' (-1). With order S2, S1, comparing S1 (index 1) to S2 (index 0) returns 1,
                    ' so S2 comes first.
                    If iX = iY Then

                        Return 0

                    ElseIf iX = -1 Then

                        'X is not in list of staff codes. Send to bottom of list
                        Return 1

                    ElseIf iY = -1 Then

                        'Y is not in list of staff codes. Send to bottom of list
                        Return -1

                    ElseIf iX < iY Then

                        Return -1

                    Else

                        Return 1

                    End If

                Case enmRosterSort.START_TIME_ROLE_EMPNAME

                    'Sort by start time, then role, then employee name
                    Dim xValueName As String = ""
                    Dim yValueName As String = ""
                    Dim xName As String
                    Dim yName As String

                    ' Each key starts with the first split's start time in a string-table format,
                    ' then a separator. Next comes the role followed by string-table text, cut to
                    ' 20 characters. A shift with no splits gets a fixed string-table key instead.
                    ' The staff name is appended last, so keys compare by time, then role, then
                    ' name.
                    If x IsNot Nothing AndAlso x.Splits.Count > 0 Then

                        xValueName = x.Splits.Item(0).StartTime.ToString(StringTable.StringTable.GetMessageText(67500))
                        xValueName = xValueName & StringTable.StringTable.GetMessageText(33444) & Left(x.Splits.Item(0).Role & StringTable.StringTable.GetMessageText(1013536), 20)

                    Else

                        xValueName = StringTable.StringTable.GetMessageText(1013522)

                    End If

                    If y IsNot Nothing AndAlso y.Splits.Count > 0 Then

                        yValueName = y.Splits.Item(0).StartTime.ToString(StringTable.StringTable.GetMessageText(67500))
                        yValueName = yValueName & StringTable.StringTable.GetMessageText(33444) & Left(y.Splits.Item(0).Role & StringTable.StringTable.GetMessageText(1013536), 20)

                    Else

                        yValueName = StringTable.StringTable.GetMessageText(1013522)

                    End If

                    xName = ""

                    If y IsNot Nothing Then

                        xName = StaffName(stfUse, True, True, x.StaffCode, False, False, "", False)

                    End If

                    yName = ""

                    If x IsNot Nothing Then

                        yName = StaffName(stfUse, True, True, y.StaffCode, False, False, "", False)

                    End If

                    xValueName = xValueName & StringTable.StringTable.GetMessageText(33444) & xName
                    yValueName = yValueName & StringTable.StringTable.GetMessageText(33444) & yName

                    Return xValueName.CompareTo(yValueName)

                Case Else

                    'Sort by department, then by employee name
                    Dim xdept As String = ""

                    ' The first split's department decides, and a shift with no splits counts as
                    ' department "". Within one department, shifts are ordered by the same name
                    ' form used for FIRST_NAME_OR_DISPLAY_NAME.
                    If x.Splits.Count > 0 Then

                        xdept = x.Splits.Item(0).Department

                    End If

                    Dim ydept As String = ""

                    If y.Splits.Count > 0 Then

                        ydept = y.Splits.Item(0).Department

                    End If

                    If xdept = ydept Then

                        Return String.Compare(StaffName(stfUse, True, True, x.StaffCode, False, False, "", False), StaffName(stfUse, True, True, y.StaffCode, False, False, "", False))

                    Else

                        'Compare by dept name
                        Return String.Compare(xdept, ydept)

                    End If

            End Select

        End Function

    End Class


End Module
End Namespace
