' Thin wrappers pass availability, roster, rotating roster, template and staff reads and writes to
' the v2.0 API helper modules, always supplying the session username. Reads return an original
' copy and a to-change copy through ByRef parameters, and callers later hand both back to the
' matching write. After availability and staff calls, the shared module copies (Avail and
' StaffAPI) are rebuilt from the to-change copy so that printing works from current data. The
' previous-and-next-day roster read widens the requested range by one day on each side. It then
' lifts those boundary days out of the roster and writes the roster's own date range back to the
' requested period through reflection.
Imports System.Reflection

Namespace WelroDex
Partial Public Module _comodSerialise

    ''' <summary>
    ''' Returns the server read's outcome when RefreshFromServer is True. Otherwise it reworks the
    ''' existing Avail array in place without contacting the server and always returns True.
    ''' </summary>
    Public Function ReadAvailability(Form As Form,
                                      GetLock As Boolean,
                                      Optional ReEnableControlsOnSuccess As Boolean = True,
                                      Optional RefreshFromServer As Boolean = True) As Boolean

        Dim blnReadOK As Boolean
        ' The server read fills lst2 with the original list and lst with the copy to change, the
        ' same argument order that ReadAvailabilityAPI2_0 uses.
        Dim lst As ObsaTo.Core.AvailabilityList = Nothing, lst2 As ObsaTo.Core.AvailabilityList = Nothing

        If RefreshFromServer Then
            ' The final False is passed the same way by every availability read in this module.
            blnReadOK = WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.Read(Form, WelroDex.Cloud.Session.modSession.Username, lst2, lst, ReEnableControlsOnSuccess, False)
            ' Only the to-change list feeds _comodFiles.Avail, and lst2 is not used after this
            ' point.
            _comodFiles.Avail = WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertToclAvailabilityForPrinting(lst)
        Else
            'For every object read (i.e. for every staff member), do this step:
            For iStaff As Integer = 0 To Avail.Count - 1
                'READ THE DAY OF THE WEEK WHERE CYCLE BEGINS
                If Avail(iStaff).StartingWeekDayIndex = -1 Then _
                    Avail(iStaff).StartingWeekDayIndex = GarviDex.StartingWeekDayIndex
                'Need the next check here, because we will filter it
                '  when setting all day availabilty in further function
                If Avail(iStaff).rawDays.Length < 13 Then
                    ' Only arrays shorter than 13 elements are widened, to 14 elements (indices 0
                    ' to 13). A 7-day array keeps days 0 to 6 and gains empty slots 7 to 13, which
                    ' the loop below fills.
                    ReDim Preserve Avail(iStaff).rawDays(13) 'times 2 weeks at a time to be displayed

                    'RE-LOAD PREVIOUS DAYS AVAILABILITY REQUIREMENTS FOR PREVIOUS WEEK AT START OF CYCLE
                    'Read the first days availability requirements into the next
                    '  available index
                    For j As Integer = 7 To 13 'first day with data will now be index 7 (8th day)
                        ' Each slot from 7 to 13 receives a clone of the day seven places earlier,
                        ' so day 7 mirrors day 0 and day 13 mirrors day 6, giving two identical
                        ' weeks.
                        Avail(iStaff).rawDays(j) = Clone(Avail(iStaff).rawDays(j - 7))
                    Next
                End If
            Next
            ' No read happens in this branch, so success is unconditional.
            blnReadOK = True
        End If

        Return blnReadOK

    End Function

    ''' <summary>
    ''' The result is the server read's outcome. Either way, Avail is rebuilt afterwards from the
    ''' to-change list, so printing matches what the caller is about to edit.
    ''' </summary>
    Public Function ReadAvailabilityAPI2_0(Form As Form,
                                           ByRef outOrigAvailability As ObsaTo.Core.AvailabilityList,
                                           ByRef outAvailabilityToChange As ObsaTo.Core.AvailabilityList,
                                           ReEnableControlsOnSuccess As Boolean,
                                           ExcludeEndDateBefore As Date) As Boolean

        ' A Date cannot be null, so passing Nothing gives the default Date. That value selects the
        ' plain Read, and any other date filters out entries whose end date falls before it.
        If ExcludeEndDateBefore <> Nothing Then

            ' Both branches fill outOrigAvailability and outAvailabilityToChange in that order.
            ReadAvailabilityAPI2_0 =
                WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ReadExcludingOldEntries(Form,
                                                                                                           WelroDex.Cloud.Session.modSession.Username,
                                                                                                           ExcludeEndDateBefore,
                                                                                                           outOrigAvailability,
                                                                                                           outAvailabilityToChange,
                                                                                                           ReEnableControlsOnSuccess,
                                                                                                           False)

        Else

            ReadAvailabilityAPI2_0 =
                WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.Read(Form,
                                                                                       WelroDex.Cloud.Session.modSession.Username,
                                                                                       outOrigAvailability,
                                                                                       outAvailabilityToChange,
                                                                                       ReEnableControlsOnSuccess,
                                                                                       False)
        End If

        'Our caller will immediate be writing the outAvailabilityToChange back to us.
        '  The print function is coming off the Avail() array.
        Avail = WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertToclAvailabilityForPrinting(outAvailabilityToChange)

    End Function

    ''' <summary>
    ''' Sends the original and changed lists to the API write. Avail is then refreshed from
    ''' ChangedAvailability, so later printing in this module reflects the changes whatever the
    ''' write did.
    ''' </summary>
    Public Sub WriteAvailabilityAPI2_0(Form As Form,
                                       RefreshLocalCopies As Boolean,
                                       ByRef OrigAvailability As ObsaTo.Core.AvailabilityList,
                                       ByRef ChangedAvailability As ObsaTo.Core.AvailabilityList,
                                       ReEnableControlsOnSuccess As Boolean)

        ' RefreshLocalCopies is forwarded unchanged, and the helper decides what it does with the
        ' ByRef lists.
        WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.Write(Form,
                                                                                WelroDex.Cloud.Session.modSession.Username,
                                                                                RefreshLocalCopies,
                                                                                OrigAvailability,
                                                                                ChangedAvailability,
                                                                                ReEnableControlsOnSuccess)

        'Keep global variables updated, since we could still use them here.
        Avail = WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertToclAvailabilityForPrinting(ChangedAvailability)

    End Sub
    Public Sub WriteTempTimesheet(subUse As clSubmitted)

    End Sub

    ''' <summary>
    ''' When a boundary-day argument is Nothing, the read is widened to fetch that extra day, which
    ''' is then moved out of the roster into the argument. Example, weekly with StartDate on the
    ''' 10th: PrevStartDate is the 9th, EndDate the 16th and NextStartDate the 17th. The 9th and the
    ''' 17th are extracted, leaving the 10th to the 16th. When an argument is already set, that side
    ''' is not widened and the caller's day is kept.
    ''' </summary>
    Public Function ReadRoster_APIWithPrevAndNextDay(Form As Form,
                                                     StartDate As Date,
                                                     stfAPI2_0 As ObsaTo.Core.StaffList,
                                                     ByRef outRosterToChangev2_0 As ObsaTo.Core.Roster,
                                                     ByRef inoutLastDayOfPrevRoster As ObsaTo.Core.Roster.Day,
                                                     ByRef inoutFirstDayOfNextRoster As ObsaTo.Core.Roster.Day,
                                                     Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        ' EndDate is the last day of the requested period, while PrevStartDate and NextStartDate
        ' are the actual bounds sent to the server.
        Dim blnReadOK As Boolean, PrevStartDate As Date, NextStartDate As Date, EndDate As Date

        'Read the current roster's info
        PrevStartDate = StartDate.AddDays(If(inoutLastDayOfPrevRoster Is Nothing, -1, 0))
        ' 13 extra days give a 14-day fortnight and 6 give a 7-day week, both counting StartDate
        ' itself.
        EndDate = StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))
        ' Fortnightly with StartDate on the 10th: EndDate is the 23rd and NextStartDate the 24th,
        ' which equals StartDate plus 14, as used below.
        NextStartDate = EndDate.AddDays(If(inoutFirstDayOfNextRoster Is Nothing, 1, 0))
        ' With an empty username the pre-submit reader is used instead, and the empty name is
        ' still passed to it.
        If WelroDex.Cloud.Session.modSession.Username = "" Then
            ' Nothing is passed for the original roster in both branches, so only
            ' outRosterToChangev2_0 is filled.
            blnReadOK =
                WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ReadPreSubmit(Form, WelroDex.Cloud.Session.modSession.Username, PrevStartDate, NextStartDate,
                    stfAPI2_0,
                    Nothing, outRosterToChangev2_0, ReEnableControlsOnSuccess)
        Else
            blnReadOK =
                WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.Read(Form, WelroDex.Cloud.Session.modSession.Username, PrevStartDate, NextStartDate,
                    stfAPI2_0,
                    Nothing, outRosterToChangev2_0, ReEnableControlsOnSuccess, True)
        End If

        'Pick up the previous roster outside of our date boundary, if requested
        If inoutLastDayOfPrevRoster Is Nothing Then
            ' The day before StartDate exists in the roster only because PrevStartDate was moved
            ' back one day above.
            inoutLastDayOfPrevRoster = outRosterToChangev2_0.Days(StartDate.AddDays(-1))
            ' Removal must follow the read-out, or the day would be lost. It also keeps the roster
            ' limited to the requested period.
            outRosterToChangev2_0.Days.Items.Remove(StartDate.AddDays(-1))
        End If

        'Pick up the next roster outside of our date boundary, if requested
        If inoutFirstDayOfNextRoster Is Nothing Then
            ' StartDate plus 7 or 14 is the same date as NextStartDate when widened, the day just
            ' past EndDate.
            inoutFirstDayOfNextRoster = outRosterToChangev2_0.Days(StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)))
            ' The same offset as the line above must be used here, or a different day would be
            ' removed than the one extracted.
            outRosterToChangev2_0.Days.Items.Remove(StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)))
        End If

        'Set the roster's own date range back to the requested period
        GetType(ObsaTo.Core.Roster).GetField("", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outRosterToChangev2_0, StartDate)
        ' The value written is StartDate plus 13 or 6, the same as EndDate, so the roster reports
        ' the requested period rather than the widened read range.
        GetType(ObsaTo.Core.Roster).GetField("", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outRosterToChangev2_0, StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))

        ' The result reflects only the server read. Boundary extraction does not change it.
        ReadRoster_APIWithPrevAndNextDay = blnReadOK

    End Function

    ''' <summary>
    ''' Builds a fresh one-day roster for ShiftDate and copies into it every shift on that day that
    ''' has at least one split. Each split is copied field by field, and the new Day is returned.
    ''' </summary>
    Private Function CopyDayShifts(SourceRoster As ObsaTo.Core.Roster, ShiftDate As Date) As ObsaTo.Core.Roster.Day

        Dim SourceDay As ObsaTo.Core.Roster.Day = SourceRoster.Days(ShiftDate)
        Dim NewRoster As New ObsaTo.Core.Roster(ShiftDate, ShiftDate)
        Dim nShift As ObsaTo.Core.Roster.Shift

        For iShift As Integer = 0 To SourceDay.Shifts.Count - 1
            ' Shifts with no splits are skipped, so staff with empty shifts are absent from the
            ' copy.
            If SourceDay.Shifts(iShift).Splits.Count > 0 Then
                ' The target shift on the new day is obtained for the source shift's StaffCode.
                nShift = Global.Rostering.Calculations.RosterCalculations2.FindOrAddShift(NewRoster.Days(ShiftDate), SourceDay.Shifts(iShift).StaffCode)
                For iSplit As Integer = 0 To SourceDay.Shifts(iShift).Splits.Count - 1
                    ' Each split gets a new Split object, so the copy holds no Split instances
                    ' from SourceRoster.
                    Dim nSplit As New ObsaTo.Core.Roster.Split
                    With SourceDay.Shifts(iShift).Splits(iSplit)
                        ' Only Department, Role, StartTime and EndTime are carried over. Any other
                        ' Split property keeps its default.
                        nSplit.Department = .Department
                        nSplit.Role = .Role
                        nSplit.StartTime = .StartTime
                        nSplit.EndTime = .EndTime
                    End With
                    nShift.Splits.Add(nSplit)
                Next
            End If
        Next

        ' The returned Day belongs to NewRoster, which was created with ShiftDate as both its
        ' start and end.
        Return NewRoster.Days(ShiftDate)

    End Function

    ''' <summary>
    ''' Reads StartDate through EndDate (6 or 13 days later) and returns the API read's outcome.
    ''' Unlike ReadRoster_APIWithPrevAndNextDay, it fills both outOrigRosterv2_0 and
    ''' outRosterToChangev2_0.
    ''' </summary>
    Public Function ReadRoster(Form As Form,
                                StartDate As Date,
                                stfUse As clStaff,
                                stfAPI2_0 As ObsaTo.Core.StaffList,
                                ByRef outOrigRosterv1_0 As SolriNia.Core.Roster,
                                ByRef outRosterToChangev1_0 As SolriNia.Core.Roster,
                                ByRef outOrigRosterv2_0 As ObsaTo.Core.Roster,
                                ByRef outRosterToChangev2_0 As ObsaTo.Core.Roster,
                                ByRef outRoster As clRoster, GetLock As Boolean,
                                AllowOpenReadOnly As Boolean,
                                ByRef outOpenedReadOnly As Boolean,
                        Optional ReEnableControlsOnSuccess As Boolean = True,
                        Optional RefreshFromServer As Boolean = True,
                        Optional SuppressAllErrorMessages As Boolean = False) As Boolean

        ' The trailing True matches the call in ReadRoster_APIWithPrevAndNextDay.
        Return WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.Read(Form,
            WelroDex.Cloud.Session.modSession.Username, StartDate, StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)),
                stfAPI2_0,
                outOrigRosterv2_0, outRosterToChangev2_0, ReEnableControlsOnSuccess, True)

    End Function

    ''' <summary>
    ''' Returns the API write's result, sending StartDate together with the original and changed
    ''' v2.0 rosters and the staff list.
    ''' </summary>
    Public Function WriteRoster(Form As Form,
                                StartDate As Date,
                                OrigRosterv1_0 As SolriNia.Core.Roster,
                                ChangedRosterv1_0 As SolriNia.Core.Roster,
                                RefreshLocalAPICopies As Boolean,
                                stfAPI2_0 As ObsaTo.Core.StaffList,
                                ByRef OrigRosterv2_0 As ObsaTo.Core.Roster,
                                ByRef ChangedRosterv2_0 As ObsaTo.Core.Roster,
                                useRoster As clRoster,
                                CopyBackToServer As Boolean,
                                ReleaseLock As Boolean,
                        Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Return WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.Write(Form,
            WelroDex.Cloud.Session.modSession.Username, StartDate, RefreshLocalAPICopies, stfAPI2_0, OrigRosterv2_0, ChangedRosterv2_0, ReEnableControlsOnSuccess)

    End Function

    ''' <summary>
    ''' The rotating read is selected by WeekNo and by the same 7- or 14-day range from StartDate,
    ''' and it fills both v2.0 copies.
    ''' </summary>
    Public Function ReadRotatingRoster(Form As Form,
                                       StartDate As Date,
                                       WeekNo As Integer,
                                       stfUse As clStaff,
                                       stfAPI2_0 As ObsaTo.Core.StaffList,
                                       ByRef outOrigRotatingv1_0 As SolriNia.Core.Roster,
                                       ByRef outRotatingToChangev1_0 As SolriNia.Core.Roster,
                                       ByRef outOrigRotatingv2_0 As ObsaTo.Core.Roster,
                                       ByRef outRotatingToChangev2_0 As ObsaTo.Core.Roster,
                                       ByRef outRotating As clRoster, GetLock As Boolean,
                                       AllowOpenReadOnly As Boolean,
                                       ByRef outOpenedReadOnly As Boolean,
                               Optional ReEnableControlsOnSuccess As Boolean = True,
                               Optional RefreshFromServer As Boolean = True) As Boolean

        Return WelroDex.RosterUtilsv2_0._Rotating.modAPIRotating.Read(Form,
                          WelroDex.Cloud.Session.modSession.Username,
                    StartDate, StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)),
                    WeekNo, stfAPI2_0, outOrigRotatingv2_0, outRotatingToChangev2_0, ReEnableControlsOnSuccess)

    End Function

    ''' <summary>
    ''' The rotating write is identified by WeekNo alone, with no StartDate passed to the helper.
    ''' </summary>
    Public Function WriteRotatingRoster(Form As Form,
                                        StartDate As Date,
                                        WeekNo As Integer,
                                        OrigRotatingv1_0 As SolriNia.Core.Roster,
                                        ChangedRotatingv1_0 As SolriNia.Core.Roster,
                                        RefreshLocalAPICopies As Boolean,
                                        stfAPI2_0 As ObsaTo.Core.StaffList,
                                        ByRef OrigRotatingv2_0 As ObsaTo.Core.Roster,
                                        ByRef ChangedRotatingv2_0 As ObsaTo.Core.Roster,
                                        useRoster As clRoster,
                                        CopyBackToServer As Boolean,
                                        ReleaseLock As Boolean,
                                Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Return WelroDex.RosterUtilsv2_0._Rotating.modAPIRotating.Write(Form,
            WelroDex.Cloud.Session.modSession.Username,
            WeekNo, RefreshLocalAPICopies, stfAPI2_0, OrigRotatingv2_0, ChangedRotatingv2_0, ReEnableControlsOnSuccess)

    End Function

    ''' <summary>
    ''' The template is read by Name over the 7- or 14-day range from StartDate, filling both v2.0
    ''' copies.
    ''' </summary>
    Public Function ReadTemplate(Form As Form,
                                StartDate As Date,
                                Name As String,
                                stfUse As clStaff,
                                stfAPI2_0 As ObsaTo.Core.StaffList,
                                ByRef outOrigTemplatev1_0 As SolriNia.Core.Roster,
                                ByRef outTemplateToChangev1_0 As SolriNia.Core.Roster,
                                ByRef outOrigTemplatev2_0 As ObsaTo.Core.Roster,
                                ByRef outTemplateToChangev2_0 As ObsaTo.Core.Roster,
                                ByRef outTemplate As clRoster, GetLock As Boolean,
                                AllowOpenReadOnly As Boolean,
                                ByRef outOpenedReadOnly As Boolean,
                        Optional ReEnableControlsOnSuccess As Boolean = True,
                        Optional RefreshFromServer As Boolean = True) As Boolean

        Return WelroDex.RosterUtilsv2_0._Template.modAPITemplate.Read(Form,
              WelroDex.Cloud.Session.modSession.Username, StartDate, StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), Name, stfAPI2_0, outOrigTemplatev2_0, outTemplateToChangev2_0, ReEnableControlsOnSuccess)

    End Function

    ''' <summary>
    ''' The template write is keyed by Name, and stfUse here is the v2.0 staff list forwarded as the
    ''' staff argument.
    ''' </summary>
    Public Function WriteTemplate(Form As Form,
                                  StartDate As Date,
                                  Name As String,
                                  OrigTemplatev1_0 As SolriNia.Core.Roster,
                                  ChangedTemplatev1_0 As SolriNia.Core.Roster,
                                  RefreshLocalAPICopies As Boolean,
                                  stfUse As ObsaTo.Core.StaffList,
                                  ByRef OrigTemplatev2_0 As ObsaTo.Core.Roster,
                                  ByRef ChangedTemplatev2_0 As ObsaTo.Core.Roster,
                                  useRoster As clRoster,
                                  CopyBackToServer As Boolean,
                                  ReleaseLock As Boolean,
                          Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Return WelroDex.RosterUtilsv2_0._Template.modAPITemplate.Write(Form,
            WelroDex.Cloud.Session.modSession.Username, Name, RefreshLocalAPICopies, stfUse, OrigTemplatev2_0, ChangedTemplatev2_0, ReEnableControlsOnSuccess)

    End Function

    ''' <summary>
    ''' Returns False as soon as the API read fails, leaving outStaff, _comodFiles.StaffAPI and
    ''' outStaffExt as they were. On success it fills all three from the lists just read.
    ''' </summary>
    Public Function ReadStaffAcrossSites(Form As Form,
                                         SiteName As String,
                                         ByRef outStaff As clStaff,
                                         ByRef outOrigStaff As ObsaTo.Core.StaffList,
                                         ByRef outStaffToChange As ObsaTo.Core.StaffList,
                           Optional ReEnableControlsOnSuccess As Boolean = True,
                           Optional SuppressAllErrorMessages As Boolean = False,
                           Optional ByRef outStaffExt As clStaffExt = Nothing) As Boolean

        ' "Company" or an empty site name both mean the account itself, so the session username is
        ' used as the site.
        If SiteName = "Company" OrElse SiteName = "" Then SiteName = Cloud.Session.modSession.Username

        '*** Do this for both APIs
        ReadStaffAcrossSites = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.Read(Form, SiteName, gbUsingSiteLevelDepartments, False, UserSettings.Clock.UseLocations,
                                                    outOrigStaff, outStaffToChange, ReEnableControlsOnSuccess, SuppressAllErrorMessages, False, False)
        ' Exit Function returns the False already assigned to the function name.
        If ReadStaffAcrossSites = False Then Exit Function
        ' The printable staff object is built from the to-change list, the copy the caller will
        ' edit.
        outStaff = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(outStaffToChange)
        'Caller will be able to immediately write this change back to us.  We just need to reload our local StaffAPI to match.
        If Not ObsaTo.Core.FASTER Then
            ' When ObsaTo.Core.FASTER is False, StaffAPI is rebuilt by serialising
            ' outStaffToChange to JSON and deserialising it again.
            _comodFiles.StaffAPI = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.StaffList)(ObsaTo.Core.JSONSerialise(outStaffToChange, New String() {}))
        Else
            ' When FASTER is True, APIClone is used instead of the JSON round trip.
            _comodFiles.StaffAPI = ObsaTo.Core.APIClone(outStaffToChange)
        End If
        ' The extended staff data is built from the resolved SiteName and the original list, not
        ' the to-change copy.
        outStaffExt = Global.RosterRules2.StaffRosterHelpers.BuildStaffExt(SiteName, outOrigStaff)

    End Function

End Module

End Namespace
