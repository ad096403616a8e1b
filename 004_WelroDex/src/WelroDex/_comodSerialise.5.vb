Imports ObsaTo.Core
Imports System.IO

Imports System.Reflection
Imports System.Text

Imports Rostering.Calculations

Imports WelroDex.clGroups

Namespace WelroDex
Partial Public Module _comodSerialise

    ''' <summary>
    ''' Fills the two out days with the day just before and just after the given period. If the read
    ''' fails, the sub exits and both out values stay as the caller passed them. A date with no
    ''' confirmed or submitted timesheet and no rostered shifts also leaves its out value unchanged.
    ''' </summary>
    Public Sub GetLastDayOfPrevRosterOrTSAndFirstDayOfNextRosterOrTS_PureAPI(ByVal Form As System.Windows.Forms.Form,
                                                                                ByVal CurrentStartDate As Date,
                                                                                ByVal CurrentEndDate As Date,
                                                                                ByRef outLastDayOfPrevRosterOrTSAPIv2_0 As ObsaTo.Core.Roster.Day,
                                                                                ByRef outFirstDayOfNextRosterOrTSAPIv2_0 As ObsaTo.Core.Roster.Day,
                                                                                Optional ByVal ReEnableControlsOnSuccess As Boolean = True)

        '*** modAPIRosterv2_0.ReadShiftsOnlyWithTimesheetShiftsFor2Dates
        Dim Shifts As RosterShiftsList = Nothing
        Dim TimesheetShifts As TimesheetShiftsList = Nothing

        ' The time part is dropped so whole dates can be compared. For a period from the 1st to
        ' the 7th, the dates are the last day of the previous month and the 8th.
        Dim PrevDate As Date = CurrentStartDate.AddDays(-1).Date
        Dim NextDate As Date = CurrentEndDate.AddDays(1).Date

        '*** Read the Roster and Timesheet shifts of the day before and the day after the current period.
        If RosterUtilsv2_0.modAPIRosterv2_0.ReadShiftsOnlyWithTimesheetShiftsFor2Dates(Form, Cloud.Session.modSession.Username, PrevDate, NextDate, Shifts, TimesheetShifts, ReEnableControlsOnSuccess) = False Then Exit Sub

        '*** A confirmed or submitted Timesheet day is used ahead of the Roster day.
        For CheckTimesheetDayLoop = 0 To TimesheetShifts.Count - 1
            With TimesheetShifts(CheckTimesheetDayLoop)
                ' The rostered shifts of a confirmed or submitted date are removed before the
                ' roster loop runs, so the roster can never override that timesheet day.
                If .IsConfirmed OrElse .IsSubmitted Then

                    If .Date.Date = PrevDate Then
                        outLastDayOfPrevRosterOrTSAPIv2_0 = _comodSerialise.BuildTimesheetDay(.Shifts, .Date)
                    ElseIf .Date = NextDate Then
                        outFirstDayOfNextRosterOrTSAPIv2_0 = _comodSerialise.BuildTimesheetDay(.Shifts, .Date)
                    End If

                    '*** Remove the Rostered Shifts of the same date.
                    For RemoveRosterDayLoop = Shifts.Count - 1 To 0 Step -1
                        If Shifts(RemoveRosterDayLoop).Date.Date = .Date.Date Then
                            Shifts.RemoveAt(RemoveRosterDayLoop)
                        End If
                    Next

                End If
            End With
        Next

        '*** Rostered Shifts that are left give the day before or after the current period.
        For CheckRosterDayLoop = 0 To Shifts.Count - 1
            ' Only rostered shifts on dates without a confirmed or submitted timesheet remain at
            ' this point.
            With Shifts(CheckRosterDayLoop)
                If .Date.Date = PrevDate Then
                    outLastDayOfPrevRosterOrTSAPIv2_0 = _comodSerialise.BuildRosterDay(.Shifts, .Date)
                ElseIf .Date = NextDate Then
                    outFirstDayOfNextRosterOrTSAPIv2_0 = _comodSerialise.BuildRosterDay(.Shifts, .Date)
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Builds a one-day roster holding the timesheet shifts of DateToReturn and returns that day.
    ''' Shifts with no splits are skipped.
    ''' </summary>
    Private Function BuildTimesheetDay(ByVal TimesheetShifts As List(Of ObsaTo.Core.TimesheetShift),
                                       ByVal DateToReturn As DateTime) As ObsaTo.Core.Roster.Day

        Dim TestRoster As New ObsaTo.Core.Roster(DateToReturn, DateToReturn)
        Dim CurrentShift As ObsaTo.Core.Roster.Shift

        With TimesheetShifts

            '*** Iterate the For/Next loop for the number of Timesheet Shifts.
            For CheckTimesheetShiftLoop = 0 To TimesheetShifts.Count - 1

                '*** Only check Timesheet Shifts that have at least 1 Split.
                If TimesheetShifts(CheckTimesheetShiftLoop).Splits.Count > 0 Then

                    '*** Over-write the "CurrentShift" with the current Shift on the Roster. If the current Shift does not exist it will be created and assigned to the Roster...
                    CurrentShift = Rostering.Calculations.RosterCalculations2.FindOrAddShift(TestRoster.Days(DateToReturn), TimesheetShifts(CheckTimesheetShiftLoop).StaffCode)

                    '*** Iterate the For/Next loop for the number of "Splits" of the "Shift" in question.
                    For CheckSplitLoop = 0 To TimesheetShifts(CheckTimesheetShiftLoop).Splits.Count - 1

                        '*** This check is to make sure we never create a "Shift" with an "Invalid" number of hours... 9:00am - 9:00am for example.
                        If TimesheetShifts(CheckTimesheetShiftLoop).Splits(CheckSplitLoop).EndTime > TimesheetShifts(CheckTimesheetShiftLoop).Splits(CheckSplitLoop).StartTime Then

                            '*** Create a temporary "Split". This "Split" will mimic the actual Timesheet Shift Split information in every way except it will be of type ObsaTo.Core.Roster.Split()...
                            Dim NewSplit As New ObsaTo.Core.Roster.Split
                            With NewSplit

                                '*** Copy the Timesheet Split details to the WageLochAPI Split...
                                With TimesheetShifts(CheckTimesheetShiftLoop).Splits(CheckSplitLoop)
                                    NewSplit.Department = .Department
                                    NewSplit.Role = .Role
                                    NewSplit.StartTime = .StartTime
                                    NewSplit.EndTime = .EndTime
                                End With

                                '*** Add the newly created "Split" to the "Shift".
                                CurrentShift.Splits.Add(NewSplit)

                            End With

                        End If

                    Next

                End If

            Next

        End With
        Return TestRoster.Days(DateToReturn)

    End Function


    ''' <summary>
    ''' Builds a one-day roster from rostered shifts in the same way as BuildTimesheetDay, with the
    ''' same split rules.
    ''' </summary>
    Private Function BuildRosterDay(ByVal Shifts As List(Of ObsaTo.Core.RosterShift),
                                    ByVal DateToReturn As DateTime) As ObsaTo.Core.Roster.Day

        Dim TestRoster As New ObsaTo.Core.Roster(DateToReturn, DateToReturn)
        Dim CurrentShift As ObsaTo.Core.Roster.Shift

        With Shifts

            '*** Iterate the For/Next loop for the number of Shifts.
            For CheckShiftLoop = 0 To Shifts.Count - 1

                '*** Only check Shifts that have at least 1 Split.
                If Shifts(CheckShiftLoop).Splits.Count > 0 Then

                    '*** Over-write the "CurrentShift" with the current Shift on the Roster. If the current Shift does not exist it will be created and assigned to the Roster...
                    CurrentShift = Rostering.Calculations.RosterCalculations2.FindOrAddShift(TestRoster.Days(DateToReturn), Shifts(CheckShiftLoop).StaffCode)

                    '*** Iterate the For/Next loop for the number of "Splits" of the "Shift" in question.
                    For CheckSplitLoop = 0 To Shifts(CheckShiftLoop).Splits.Count - 1

                        '*** This check is to make sure we never create a "Shift" with an "Invalid" number of hours... 9:00am - 9:00am for example.
                        If Shifts(CheckShiftLoop).Splits(CheckSplitLoop).EndTime > Shifts(CheckShiftLoop).Splits(CheckSplitLoop).StartTime Then

                            '*** Create a temporary "Split". This "Split" will mimic the actual Roster Shift Split information in every way except it will be of type ObsaTo.Core.Roster.Split()...
                            Dim NewSplit As New ObsaTo.Core.Roster.Split
                            With NewSplit

                                '*** Copy the Roster Split details to the WageLochAPI Split...
                                With Shifts(CheckShiftLoop).Splits(CheckSplitLoop)
                                    NewSplit.Department = .Department
                                    NewSplit.Role = .Role
                                    NewSplit.StartTime = .StartTime
                                    NewSplit.EndTime = .EndTime
                                End With

                                '*** Add the newly created "Split" to the "Shift".
                                CurrentShift.Splits.Add(NewSplit)

                            End With

                        End If

                    Next

                End If

            Next

        End With
        Return TestRoster.Days(DateToReturn)

    End Function

    ''' <summary>
    ''' Reads the original and editable timesheets with one extra day on each side, returns those
    ''' two days separately, and trims both timesheets back to the requested period. The read result
    ''' is returned as is.
    ''' </summary>
    Public Function ReadSubmitted_APIWithPrevAndNextDay(ByVal Form As Windows.Forms.Form,
                                            ByVal SiteName As String,
                                            ByVal StartDate As Date,
                                            ByVal EndDate As Date,
                                            ByVal stfAPI2_0 As StaffList,
                                            ByRef outOrigTimesheetv2_0 As Timesheet,
                                            ByRef outTimesheetToChangev2_0 As Timesheet,
                                            ByRef outLastDayOfPrevTimesheet As Roster.Day,
                                            ByRef outFirstDayOfNextTimesheet As Roster.Day,
                                            Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim Result As Boolean

        '*** No End Date given, so work it out from the Timesheet length.
        If EndDate = Nothing Then
            ' An unset Date equals Nothing. A fortnightly timesheet starting on the 1st then ends
            ' on the 14th, and a weekly one ends on the 7th.
            EndDate = StartDate.AddDays(If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))
        End If

        '*** Read the Timesheet with the day before and the day after.
        If SiteName = "" OrElse RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username) Then
            ' The read spans StartDate - 1 to EndDate + 1 so the neighbouring days arrive with the
            ' timesheet.
            Result = TimesheetUtilsv2_0.modAPITimesheetv2_0.ReadPreSubmit(Form, SiteName, ObsaTo.Core.TimesheetType.ORIGINAL,
                                                                           StartDate.AddDays(-1), EndDate.AddDays(1), outOrigTimesheetv2_0, outTimesheetToChangev2_0, ReEnableControlsOnSuccess)
        Else
            Result = TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(Form, SiteName, ObsaTo.Core.TimesheetType.ORIGINAL,
                                                                  StartDate.AddDays(-1), EndDate.AddDays(1), outOrigTimesheetv2_0, outTimesheetToChangev2_0, ReEnableControlsOnSuccess)
        End If

        If Result = False Then Return Result

        Dim InvalidRoleCount As Integer = 0
        '*** Copy of the Timesheet before the Roles are validated.
        Dim OriginalTimesheetOrigv2_0 As Timesheet = Nothing

        If SiteName <> "" Then
            If ObsaTo.Core.FASTER Then
                ' A snapshot is taken before ValidateRoles runs on the timesheet, so it can be put
                ' back if roles turn out to be invalid. The JSON round trip gives an object
                ' separate from the original.
                OriginalTimesheetOrigv2_0 = ObsaTo.Core.APIClone(Of ObsaTo.Core.Timesheet)(outTimesheetToChangev2_0)
            Else
                OriginalTimesheetOrigv2_0 = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(outTimesheetToChangev2_0))
            End If
        End If

        TimesheetUtilsv2_0.modAPITimesheetv2_0.ValidateRoles(outTimesheetToChangev2_0, stfAPI2_0, StartDate, InvalidRoleCount)

        If InvalidRoleCount > 0 AndAlso SiteName <> "" Then

            '*** Send the details of the invalid Roles by e-mail.
            Try
                Dim StackTraceText As String = ""
                ' If the stack trace cannot be read, the e-mail is sent with empty trace text.
                Try
                    StackTraceText = CStr(GetStackTraceText())
                Catch StackEx As Exception
                End Try

                Dim Email As New ObsaTo.Core.EmailMessage("", "", CStr(InvalidRoleCount) & "" & Cloud.Session.modSession.Username,
                                                                   "" & SiteName & "" & CStr(DateToString(StartDate)) & "" & StackTraceText & "" & My.Application.Info.Version.ToString() & "",
                                                                   "", "", "", False)

                Dim StaffJson As String = ""
                If stfAPI2_0 IsNot Nothing Then
                    StaffJson = ObsaTo.Core.JSONSerialise(stfAPI2_0)
                End If

                Dim PayGroup As clGroups.clPayGroup = CType(GetGroupForDate(_comodFiles.Groups, StartDate), clGroups.clPayGroup)

                ' The e-mail is sent only when the pay group for StartDate has at least one role.
                If PayGroup.Roles.Count > 0 Then

                    Dim PayGroupJson As String = ""
                    If PayGroup IsNot Nothing Then
                        PayGroupJson = ObsaTo.Core.JSONSerialise(PayGroup)
                    End If

                    Using StaffStream As New MemoryStream(Encoding.ASCII.GetBytes(StaffJson), False)
                        Email.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment("", StaffStream))
                        StaffStream.Close()
                    End Using

                    Using PayGroupStream As New MemoryStream(Encoding.ASCII.GetBytes(PayGroupJson), False)
                        Email.Attachments.Add(New ObsaTo.Core.EmailMessage.Attachment("", PayGroupStream))
                        PayGroupStream.Close()
                    End Using

                    EmailUtilsv2_0.modAPIEmailsv2_0.Send(_comodMain.BridaToAPIv2_0, Cloud.Session.modSession.Username, Email, "", 0)

                End If

            Catch ex As Exception
            End Try

            '*** Put the Timesheet back as it was before the Roles were validated.
            If ObsaTo.Core.FASTER Then
                ' This restore happens only when roles were invalid and a site was given, so the
                ' changes made by ValidateRoles are dropped then and kept otherwise.
                outTimesheetToChangev2_0 = ObsaTo.Core.APIClone(Of ObsaTo.Core.Timesheet)(OriginalTimesheetOrigv2_0)
            Else
                outTimesheetToChangev2_0 = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(OriginalTimesheetOrigv2_0))
            End If

        End If

        ' The timesheet now covers the widened range, so one day is trimmed from each end before
        ' judging its length. A read of the 31st to the 15th is judged on the 1st to the 14th.
        Dim IsFortnightly As Boolean = _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, outTimesheetToChangev2_0.StartDate.AddDays(1), outTimesheetToChangev2_0.EndDate.AddDays(-1))

        '*** Take the day before and the day after from the Timesheet.
        outLastDayOfPrevTimesheet = CType(GetTimesheetForDate(outTimesheetToChangev2_0, StartDate.AddDays(-1)), ObsaTo.Core.Roster.Day)
        ' The day after the period is taken as StartDate plus 7 or 14 days rather than from
        ' EndDate. For a weekly timesheet starting on the 1st, this is the 8th.
        outFirstDayOfNextTimesheet = CType(GetTimesheetForDate(outTimesheetToChangev2_0, StartDate.AddDays(If(IsFortnightly, 14, 7))), ObsaTo.Core.Roster.Day)

        '*** Remove the extra days and set the Timesheet dates back to the requested period.
        outOrigTimesheetv2_0.Days.Items.Remove(StartDate.AddDays(-1))
        outOrigTimesheetv2_0.Days.Items.Remove(StartDate.AddDays(If(IsFortnightly, 14, 7)))
        GetType(ObsaTo.Core.Timesheet).GetField("", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheetv2_0, StartDate)
        GetType(ObsaTo.Core.Timesheet).GetField("", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outOrigTimesheetv2_0, StartDate.AddDays(If(IsFortnightly, 13, 6)))

        outTimesheetToChangev2_0.Days.Items.Remove(StartDate.AddDays(-1))
        outTimesheetToChangev2_0.Days.Items.Remove(StartDate.AddDays(If(IsFortnightly, 14, 7)))
        GetType(ObsaTo.Core.Timesheet).GetField("", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outTimesheetToChangev2_0, StartDate)
        GetType(ObsaTo.Core.Timesheet).GetField("", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(outTimesheetToChangev2_0, StartDate.AddDays(If(IsFortnightly, 13, 6)))

        Return Result

    End Function

End Module

End Namespace
