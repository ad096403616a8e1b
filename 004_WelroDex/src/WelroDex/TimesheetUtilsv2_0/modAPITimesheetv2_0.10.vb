' Checks timesheet roles against the pay group and moves timesheets to and from storage.
' ValidateRoles walks a fortnight of shifts and clears split roles that no longer apply, leaving
' the public-holiday and not-applicable-day tests to RoleAppliesToPublicHolidaySplit. Write and
' Replace fill a TimesheetRequest, run it through _comodLockForm.DoProcess, and report failure
' through their Boolean result and outError. GetLastTimesheet and the multi-week base builder read
' earlier periods. The last-four-week data is fetched only when a rule carries a
' WORKED_THIS_DAY_LAST_4_WEEKS exception.
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports WelroDex.TimeAndAttendanceUtilsv2_0
Imports WelroDex.LeaveUtilsv2_0
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.SiteUtilsv2_0
Imports WelroDex.PubHolsUtilsv2_0
Imports ObsaTo
Imports WelroDex.AwardUtilsv2_0


Namespace WelroDex.TimesheetUtilsv2_0
    Partial Public Module modAPITimesheetv2_0

        ''' <summary>
        ''' Clears the Role of any split whose role no longer fits the staff member's pay group, and
        ''' counts the clears in outNumRemoved. Splits are changed in place and never removed from
        ''' their shift.
        ''' </summary>
        Public Sub ValidateRoles(ByRef Timesheet As ObsaTo.Core.Timesheet, GarviDex As ObsaTo.Core.GarviDexSettings, UserSettings As ObsaTo.Core.UserSettings, stfUse As ObsaTo.Core.StaffList, ByVal payUse As ObsaTo.Core.PayGroup, ByVal PubHols As ObsaTo.Core.PubHols, ByVal LocHols As ObsaTo.Core.PubHols, StartDate As Date, ByRef outNumRemoved As Integer)
            outNumRemoved = 0

            ' Always covers 14 days from StartDate, so Timesheet.Days must hold an entry for each
            ' of those dates, even on a weekly timesheet.
            For d = 0 To 13
                Dim CurDate As Date = StartDate.AddDays(d)
                ' Shifts and splits are visited from the last index down to 0, and an empty list
                ' gives -1, so nothing runs for it.
                Dim numSh As Integer = Timesheet.Days(CurDate).Shifts.Count - 1

                Do While numSh >= 0
                    Dim shiftUse As ObsaTo.Core.Timesheet.Shift = Timesheet.Days(CurDate).Shifts(numSh)

                    Dim numSplits As Integer = shiftUse.Splits.Count - 1
                    Do While numSplits >= 0
                        ' A split with no role has nothing to check, and it is not counted.
                        If shiftUse.Splits(numSplits).Role = "" Then GoTo cont

                        ' If the staff member has no group in this pay group, none of their roles
                        ' can be matched, so the role is cleared.
                        Dim stfGrp As ObsaTo.Core.Group = StaffUtilsv2_0.modAPIStaffv2_0.GetPayGroup(stfUse, shiftUse.StaffCode, payUse)
                        If stfGrp Is Nothing Then
                            shiftUse.Splits(numSplits).Role = ""
                            outNumRemoved += 1
                            GoTo cont
                        End If

                        Dim index As Integer = modAPIPayGroupv2_0.IndexOfRole(payUse, shiftUse.Splits(numSplits).Role, stfGrp.Name)
                        ' A role missing from the group's pay items may still be a user allowance,
                        ' which is tried before clearing.
                        If index = -1 Then GoTo tryWagesPayItem 'has the pay item been removed from the current roster?

                        'does the staff member no longer have the qualifications?
                        If Not RoleAppliesToPublicHolidaySplit(GarviDex, PubHols, LocHols, StartDate, d, payUse, index, shiftUse.Splits(numSplits)) Then
                            shiftUse.Splits(numSplits).Role = ""
                            outNumRemoved += 1
                        End If

                        GoTo cont

tryWagesPayItem:
                        ' Allowances are matched by key exactly as the role text is stored, and a
                        ' match keeps the role.
                        If UserSettings.Allowances.ContainsKey(shiftUse.Splits(numSplits).Role) Then GoTo cont
                        shiftUse.Splits(numSplits).Role = ""
                        outNumRemoved += 1
cont:
                        numSplits -= 1
                    Loop

                    numSh -= 1
                Loop
            Next
        End Sub

        ''' <summary>
        ''' Returns False when the role's public-holiday setting or its not-applicable days rule out
        ''' this split; otherwise returns True.
        ''' </summary>
        Private Function RoleAppliesToPublicHolidaySplit(GarviDex As ObsaTo.Core.GarviDexSettings, PubHols As ObsaTo.Core.PubHols, LocHols As ObsaTo.Core.PubHols, StartDate As Date, IndexOfDay As Integer, payUse As ObsaTo.Core.PayGroup, IndexOfPayItem As Integer, Split As ObsaTo.Core.Timesheet.Split) As Boolean
            Dim IsPH As Boolean
            ' The PH parts come from the day at IndexOfDay, so a split that crosses midnight is
            ' compared only with the holiday parts of its start day.
            Dim PHParts As List(Of ObsaTo.Core.Timesheet.PHPart) = PubHolsUtilsv2_0.modAPIPubHolsv2_0.GetPHPartsForDay(StartDate.AddDays(IndexOfDay), PubHols, LocHols, True, GarviDex)

            'Is this a public holiday?
            If payUse.Roles(IndexOfPayItem).ApplicPHOnly Then
                '(applic PH only)
                IsPH = False
                For numD2 As Integer = 0 To PHParts.Count - 1
                    ' ApplicPHOnly needs a single PH part that wholly contains the split. For
                    ' example, a part from 00:00 to 23:59 accepts a 09:00 to 17:00 split but not a
                    ' 22:00 to 06:00 one.
                    If PHParts(numD2).StartDate <= Split.StartTime Then
                        If PHParts(numD2).EndDate >= Split.EndTime Then
                            IsPH = True
                            Exit For
                        End If
                    End If
                Next

                If Not IsPH Then Return False
            ElseIf payUse.Roles(IndexOfPayItem).ApplicNotPH Then
                ' ApplicNotPH rejects the split if it shares even one minute with any PH part.
                For numD2 As Integer = 0 To PHParts.Count - 1
                    If OverlapMinutes(PHParts(numD2).StartDate, PHParts(numD2).EndDate, Split.StartTime, Split.EndTime) > 0 Then Return False
                Next
            End If

            'check the not applicable days for the pay item
            Dim TSDays As Integer = CInt((Split.StartTime.Date - StartDate.Date).TotalDays)
            ' Day offsets of the split's start and end dates from the period start. For example, a
            ' 22:00 to 06:00 split starting on day 3 gives 3 and 4, and both days are tested.
            Dim TSDaysOfSplit As Integer = CInt((Split.EndTime.Date - StartDate.Date).TotalDays)

            ' NADays is indexed Monday-based, so the period offset is converted using the site's
            ' starting weekday.
            If payUse.Roles(IndexOfPayItem).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, TSDays)) Then
                'We no longer need to apply this day..
                Return False
            End If

            If payUse.Roles(IndexOfPayItem).NADays(_comodMain.ConvertDayIndexToMondayBasedDayIndex(GarviDex.StartingWeekDayIndex, TSDaysOfSplit)) Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Saves the original/changed timesheet pair for one period and refreshes both ByRef
        ''' timesheets afterwards. Returns False when the process gives nothing back or is refused.
        ''' </summary>
        Public Function Write(WL As ObsaTo.Core, SiteGarviDex As ObsaTo.Core.GarviDexSettings, SiteName As String, Type As ObsaTo.Core.TimesheetType, StartDate As Date, ByRef OrigTimesheet As ObsaTo.Core.Timesheet, ByRef ChangedTimesheet As ObsaTo.Core.Timesheet, ByRef outError As String) As Boolean
            Dim args As New TimesheetRequest
            Dim outRet As TimesheetRequest

            args.CopyTitle = SiteName
            args.PeriodStart = StartDate
            ' Without an original, the period end is derived. For example, a start on the 1st
            ' gives the 14th when fortnightly and the 7th otherwise.
            args.PeriodEnd = If(OrigTimesheet Is Nothing, StartDate.AddDays(If(SiteGarviDex.FortnightlyTimesheet, 13, 6)), OrigTimesheet.EndDate)
            args.SourceTimesheet = OrigTimesheet
            args.TargetTimesheet = ChangedTimesheet
            args.TimesheetType = Type
            args.Site = WL
            args.Refresh = New ObsaTo.Core.LocalCopyRefresh(True)

            outRet = _comodLockForm.DoProcess(Nothing, AddressOf SaveTimesheet, args, "", "", False, True, False)

            ' A Nothing result returns False and leaves outError untouched.
            If outRet Is Nothing Then
                Write = False
                Exit Function
            End If

            If Not outRet.IsEnabled Then
                outError = outRet.CopyReason
                Write = False
                Exit Function
            End If

            ' If the local-copy refresh failed, both timesheets are re-read from storage instead
            ' of taken from the reply.
            If outRet.Refresh.RefreshFailed Then
                If Not Read(WL, SiteName, Type, StartDate, ChangedTimesheet.EndDate, OrigTimesheet, ChangedTimesheet, outError) Then
                    outError = "" & outError
                End If
            Else
                OrigTimesheet = outRet.SourceTimesheet
                ChangedTimesheet = outRet.TargetTimesheet
            End If

            ' Request errors are joined into outError and overwrite any message from the re-read,
            ' yet the method still returns True.
            If outRet.Errors.Count > 0 Then
                Dim errText As String = ""
                For numErr As Integer = 0 To outRet.Errors.Count - 1
                    errText = errText & If(errText = "", "", "") & outRet.Errors(numErr)
                Next
                outError = errText
            End If

            Write = True
        End Function


        ''' <summary>
        ''' Overwrites the stored timesheet of this type with Replacement. Only a refusal sets
        ''' outError, and a Nothing result returns False silently.
        ''' </summary>
        Public Function Replace(WL As ObsaTo.Core, SiteName As String, Type As ObsaTo.Core.TimesheetType, Replacement As ObsaTo.Core.Timesheet, ByRef outError As String) As Boolean
            Dim outRet As TimesheetRequest

            Dim args As New TimesheetRequest()

            args.Site = WL
            args.CopyTitle = SiteName
            args.TimesheetType = Type
            args.TargetTimesheet = Replacement

            outRet = _comodLockForm.DoProcess(Nothing, AddressOf ReplaceTimesheetData, args, "", "", False, True, False)

            If outRet Is Nothing Then
                Replace = False
                Exit Function
            End If

            If outRet.IsEnabled Then
                Replace = True
                Exit Function
            Else
                outError = outRet.CopyReason
            End If

            Replace = False
        End Function


        ''' <summary>
        ''' Loads the ORIGINAL timesheet of the period just before StartDateOfThisPeriod.
        ''' </summary>
        Public Function GetLastTimesheet(WL As ObsaTo.Core, SiteName As String, ByVal StartDateOfThisPeriod As Date, ByVal IsFortnightly As Boolean, ByRef outError As String) As ObsaTo.Core.Timesheet
            ' For example, a fortnightly period starting on the 15th gives a previous period from
            ' the 1st to the 14th.
            Dim oldTSDate As Date = StartDateOfThisPeriod.AddDays(-If(IsFortnightly, 14, 7))
            Dim oldTSEDate As Date = oldTSDate.AddDays(If(IsFortnightly, 13, 6))
            Dim OldTS As ObsaTo.Core.Timesheet = Nothing

            ' Read's Boolean result is ignored, so failure shows only through outError and the
            ' returned OldTS, which starts as Nothing.
            Read(WL, SiteName, Core.TimesheetType.ORIGINAL, oldTSDate, oldTSEDate, OldTS, Nothing, outError)

            Return OldTS
        End Function

        ''' <summary>
        ''' Fills only the multi-week windows the pay group enables, leaving the other members of
        ''' the result at their defaults. Every call shares outError, so a later failure overwrites
        ''' an earlier message.
        ''' </summary>
        Public Function GetEightWeekOrFourWeekOr2WeekBaseTS_NEW(ByVal BridaToAPI As ObsaTo.Core, ByVal WeekStartDate As Date, ByVal WeekEndDate As Date, ForRosterCosting As Boolean, ByVal forPayrollSubmittion As Boolean, SiteName As String, ByVal IsWeekly As Boolean, ByVal SitePayGroup As ObsaTo.Core.PayGroup, ByRef outError As String, Optional ByVal OnlyForStaffCode As String = "") As modAPIAwardv2_0.EightFourTwoWeekBaseTS
            Dim WkBaseTS As New modAPIAwardv2_0.EightFourTwoWeekBaseTS

            With WkBaseTS
                ' The two-week window is collected only for weekly periods.
                If SitePayGroup.UseTwoWkOT Then
                    If IsWeekly Then 'twoweek previous weeks
                        ' Formatting to "dd MMM yyyy" and converting back to Date drops any time
                        ' of day from the configured start.
                        Dim FirstDate As Date = Format(SitePayGroup.TwoWkOTStart, "dd MMM yyyy")
                        Dim numDays As Integer = 14
                        .TwoWeekTS = GetCollatedRows(BridaToAPI, SiteName, FirstDate, numDays, WeekStartDate, WeekEndDate, ForRosterCosting, forPayrollSubmittion, IsWeekly, OnlyForStaffCode, outError)
                    End If
                End If
                If SitePayGroup.UseFourWkOT Then
                    Dim FirstDate As Date = Format(SitePayGroup.FourWkOTStart, "dd MMM yyyy")
                    Dim numDays As Integer = 28
                    .FourWeekTS = GetCollatedRows(BridaToAPI, SiteName, FirstDate, numDays, WeekStartDate, WeekEndDate, ForRosterCosting, forPayrollSubmittion, IsWeekly, OnlyForStaffCode, outError)
                End If
                If SitePayGroup.UseEightWkOT Then
                    Dim FirstDate As Date = Format(SitePayGroup.EightWkOTStart, "dd MMM yyyy")
                    Dim numDays As Integer = 56
                    .EightWeekTS = GetCollatedRows(BridaToAPI, SiteName, FirstDate, numDays, WeekStartDate, WeekEndDate, ForRosterCosting, forPayrollSubmittion, IsWeekly, OnlyForStaffCode, outError)
                End If
                ' The four weeks just before WeekStartDate are built only when some rule needs
                ' worked-this-day history.
                If HasAnyApplicableRule(SitePayGroup) Then

                    .LastFourWeekTS = BuildStaffDays(BridaToAPI, SiteName, WeekStartDate.AddDays(-28), ForRosterCosting, forPayrollSubmittion, OnlyForStaffCode, outError)
                End If
            End With
            Return WkBaseTS

        End Function
        ''' <summary>
        ''' Scans each group's Rules and PHRules and each role's Rules, OTRules and OTPHRules,
        ''' stopping at the first WORKED_THIS_DAY_LAST_4_WEEKS exception.
        ''' </summary>
        Private Function HasAnyApplicableRule(ByVal SitePayGroup As ObsaTo.Core.PayGroup) As Boolean
            With SitePayGroup
                For G As Integer = 0 To .Groups.Count - 1
                    With .Groups(G)
                        If HasWorkedLast4WeeksException(.Rules) Then Return True
                        If HasWorkedLast4WeeksException(.PHRules) Then Return True
                    End With

                    For r As Integer = 0 To .Roles.Count - 1
                        If HasWorkedLast4WeeksException(.Roles(r).Rules) Then Return True
                        If HasWorkedLast4WeeksException(.Roles(r).OTRules) Then Return True
                        If HasWorkedLast4WeeksException(.Roles(r).OTPHRules) Then Return True
                    Next
                Next
            End With

            Return False
        End Function
        Private Function HasWorkedLast4WeeksException(ByVal listRules As List(Of ObsaTo.Core.Rule)) As Boolean
            For r As Integer = 0 To listRules.Count - 1
                ' A Nothing Excep list sets the upper bound to -1, so the inner loop is skipped
                ' instead of failing.
                For rE As Integer = 0 To If(listRules(r).Excep Is Nothing, -1, listRules(r).Excep.Count - 1)
                    If listRules(r).Excep(rE).Type = ObsaTo.Core.ExceptType.WORKED_THIS_DAY_LAST_4_WEEKS Then Return True
                Next
            Next

            Return False
        End Function

    End Module
End Namespace
