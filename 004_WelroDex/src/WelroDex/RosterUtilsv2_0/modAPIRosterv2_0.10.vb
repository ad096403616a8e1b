' Cleans up a two-week roster against site settings: splits in each shift are put in start-time
' order, cut back to the site's business hours, and have their role cleared when the staff
' member's active pay group no longer allows it. Each roster-wide routine walks fourteen days from
' a start date and visits each day's shifts from last to first. ConsolidateValidateRoster runs the
' department, trimming, per-day cleanup and role steps shift by shift in one pass, while
' ValidateDepartmentsAndSplitTimes and ValidateRoles each run one step over the whole roster.
' Public-holiday parts are fetched and merged only for dated rosters, so template or rotating
' rosters skip the holiday-based role check.
Imports System.Windows.Forms
Imports ObsaTo
Imports WelroDex.PayGroupsUtilsv2_0.modAPIPayGroupsv2_0
Imports WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0
Imports WelroDex.PayRunUtilsv2_0.modAPIPayRunv2_0
Imports WelroDex.PubHolsUtilsv2_0.modAPIPubHolsv2_0
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0
Imports WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0

Namespace WelroDex.RosterUtilsv2_0
    Partial Public Module modAPIRosterv2_0

#Region "Shared Procedures"
        ''' <summary>
        ''' Expects outRoster.Days to hold an entry for each of the fourteen dates from
        ''' outRoster.StartDate. Business hours are read once, as hour and minute only, and then
        ''' applied to every day.
        ''' </summary>
        Public Sub ValidateDepartmentsAndSplitTimes(ByRef outRoster As ObsaTo.Core.Roster, ByVal SiteCode As String, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteUserSettings As ObsaTo.Core.UserSettings)
            Dim zDeps As ObsaTo.Core.APIOrderedDictionaryList(Of String, ObsaTo.Core.Department) = SiteUserSettings.Departments.Items ' Dept Rollcall entire roster
            Dim sStart As WelroDex.clTime ' Business start time
            Dim sEnd As WelroDex.clTime
            Dim nDate As Date
            Dim oShift As ObsaTo.Core.Roster.Shift
            Dim iStaff As Integer
            Dim sKey As String
            Dim aList As List(Of String)

            sStart = New WelroDex.clTime(SiteGarviDex.BusinessHours.Span.StartTime.Hour, SiteGarviDex.BusinessHours.Span.StartTime.Minute)
            sEnd = New WelroDex.clTime(SiteGarviDex.BusinessHours.Span.EndTime.Hour, SiteGarviDex.BusinessHours.Span.EndTime.Minute)

            ' Fourteen days, offsets 0 to 13, make up the roster period.
            For iDay As Integer = 0 To 13
                nDate = outRoster.StartDate.AddDays(iDay)

                For iShift As Integer = outRoster.Days(outRoster.StartDate.AddDays(iDay)).Shifts.Count - 1 To 0 Step -1
                    oShift = outRoster.Days(nDate).Shifts(iShift)

                    ' Order the splits by start time since they may be out of order due to being inserted and deleted.
                    oShift.Splits.Sort(Function(split1, split2) split1.StartTime.CompareTo(split2.StartTime))

                    ' Departments - build the staff member's list of departments
                    If zDeps.Count > 0 Then
                        ' GetStaffIndex gives -1 when the staff code is not found, and then no
                        ' department list is built for the shift.
                        iStaff = GetStaffIndex(SiteStaffList, oShift.StaffCode, True)
                        sKey = zDeps.Keys(0)
                        aList = New List(Of String)

                        If iStaff <> -1 Then
                            If SiteStaffList IsNot Nothing Then
                                For k As Integer = 0 To SiteStaffList.Items(iStaff).SiteInfo(SiteCode).Departments.Count - 1
                                    aList.Add(SiteStaffList.Items(iStaff).SiteInfo(SiteCode).Departments(k))
                                Next
                                ' A staff member with no departments at this site falls back to
                                ' the first department in the user settings.
                                If aList.Count = 0 Then aList.Add(sKey)
                            Else
                                aList = New List(Of String)
                            End If

                            ' The list can only be empty here through the Nothing branch; sKey
                            ' then keeps the first user-settings department and is added, so the
                            ' list always ends with at least one entry.
                            If aList.Count > 0 Then sKey = aList(0)

                            ' Avoid giving a staff member the same dept twice
                            If Not aList.Contains(sKey) Then aList.Add(sKey)
                        End If
                    End If

                    ' Take splits outside of business hours off and trim the rest to business hours.
                    ' Reverse loop due to possible deletion of entry.
                    For iSplit As Integer = oShift.Splits.Count - 1 To 0 Step -1
                        ' With business hours 09:00 to 17:00, a split from 07:00 to 08:30 is
                        ' removed, 16:00 to 18:00 becomes 16:00 to 17:00, and 17:00 to 18:00 is
                        ' removed because a start equal to closing time counts as outside.
                        If New WelroDex.clTime(nDate, oShift.Splits(iSplit).EndTime) <= sStart OrElse New WelroDex.clTime(nDate, oShift.Splits(iSplit).StartTime) >= sEnd Then
                            oShift.Splits.RemoveAt(iSplit)
                        Else
                            ' Only the ends that fall outside business hours are moved, so a split
                            ' from 07:00 to 18:00 becomes 09:00 to 17:00 and keeps its place in
                            ' the start-time order.
                            If New WelroDex.clTime(nDate, oShift.Splits(iSplit).StartTime) < sStart Then
                                oShift.Splits(iSplit).StartTime = sStart.ToDate(nDate, False)
                            End If
                            If New WelroDex.clTime(nDate, oShift.Splits(iSplit).EndTime) > sEnd Then
                                oShift.Splits(iSplit).EndTime = sEnd.ToDate(nDate, False)
                            End If
                        End If
                    Next
                    oShift = Nothing
                Next
            Next

        End Sub

        ''' <summary>
        ''' Days are looked up with StartDate rather than outRoster.StartDate, so StartDate must
        ''' match the roster's first day or the Days lookup will not find the dates.
        ''' </summary>
        Public Sub ValidateRoles(ByRef outRoster As ObsaTo.Core.Roster, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal SitePayGroups As ObsaTo.Core.PayGroups, ByVal SitePubHols As ObsaTo.Core.PubHols, ByVal SiteLocHols As ObsaTo.Core.PubHols, ByVal StartDate As Date, ByVal IsTemplateorRotating As Boolean)

            ' Activate Pay Groups
            UpdateActiveAt(SitePayGroups, StartDate)

            Dim phPartList As List(Of ObsaTo.Core.Timesheet.PHPart)

            ' Pay groups are activated once for StartDate before the loop, and every day is then
            ' checked against that same state.
            For iDay As Integer = 0 To 13
                Dim nDate As Date = StartDate.AddDays(iDay)

                phPartList = New List(Of ObsaTo.Core.Timesheet.PHPart)

                ' Template and rotating rosters get an empty part list, because they are not tied
                ' to real dates and their roles are not checked against holidays.
                If Not IsTemplateorRotating Then
                    phPartList = PubHolsUtilsv2_0.modAPIPubHolsv2_0.GetPHPartsForDay(nDate, SitePubHols, SiteLocHols, True, SiteGarviDex)

                    ' Join the parts for the day that follow on from each other.
                    For iPart = phPartList.Count - 1 To 1 Step -1
                        ' Going backwards lets a chain collapse into one part: parts 08:00-12:00,
                        ' 12:00-15:00 and 15:00-18:00 first become 08:00-12:00 and 12:00-18:00,
                        ' then a single 08:00-18:00.
                        If phPartList(iPart - 1).EndDate = phPartList(iPart).StartDate Then
                            phPartList(iPart - 1).EndDate = phPartList(iPart).EndDate
                            phPartList.RemoveAt(iPart)
                        End If
                    Next
                End If

                ' Shifts are visited from last to first, the same order the other passes use.
                For iShift As Integer = outRoster.Days(nDate).Shifts.Count - 1 To 0 Step -1
                    ValidateRolesForShift(outRoster.Days(nDate).Shifts(iShift), iDay, SiteGarviDex, SiteUserSettings, SiteStaffList, SitePayGroups, phPartList, StartDate, IsTemplateorRotating)
                    ' Splits are re-sorted after the role pass, so each shift leaves this routine
                    ' with its splits in start-time order.
                    outRoster.Days(nDate).Shifts(iShift).Splits.Sort(Function(split1, split2) split1.StartTime.CompareTo(split2.StartTime))
                Next
            Next

        End Sub

        ''' <summary>
        ''' One pass per shift does the work of both roster-wide routines plus the per-day cleanup,
        ''' so each shift is trimmed before its roles are checked. Days are keyed from
        ''' Roster.StartDate, while role checks use the StartDate argument.
        ''' </summary>
        Public Sub ConsolidateValidateRoster(ByRef Roster As ObsaTo.Core.Roster, ByVal SiteCode As String, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal SiteStaffList As ObsaTo.Core.StaffList, _
                                ByVal SitePayGroups As ObsaTo.Core.PayGroups, ByVal SitePubHols As ObsaTo.Core.PubHols, ByVal SiteLocHols As ObsaTo.Core.PubHols, ByVal StartDate As Date, ByVal IsTemplateorRotating As Boolean)

            Dim phPartList As List(Of ObsaTo.Core.Timesheet.PHPart)
            Dim nDate As Date
            Dim bKilled As Boolean

            For iDay As Integer = 0 To 13

                nDate = Roster.StartDate.AddDays(iDay)

                phPartList = New List(Of ObsaTo.Core.Timesheet.PHPart)

                If Not IsTemplateorRotating Then
                    phPartList = PubHolsUtilsv2_0.modAPIPubHolsv2_0.GetPHPartsForDay(nDate, SitePubHols, SiteLocHols, True, SiteGarviDex)

                    ' Join the parts for the day that follow on from each other.
                    For iPart = phPartList.Count - 1 To 1 Step -1
                        If phPartList(iPart - 1).EndDate = phPartList(iPart).StartDate Then
                            phPartList(iPart - 1).EndDate = phPartList(iPart).EndDate
                            phPartList.RemoveAt(iPart)
                        End If
                    Next
                End If

                ' Counting down means that if the day's shift list shrinks at or above iShift
                ' during the cleanup call, the shifts still to visit keep their indexes.
                For iShift As Integer = Roster.Days(Roster.StartDate.AddDays(iDay)).Shifts.Count - 1 To 0 Step -1

                    ' Splits are sorted before trimming because the single-shift routine does not
                    ' sort them itself.
                    Roster.Days(nDate).Shifts(iShift).Splits.Sort(Function(split1, split2) split1.StartTime.CompareTo(split2.StartTime))

                    ' Trimming runs before the cleanup call, so a split squeezed to nothing by the
                    ' business-hours clamp is already in its final shape when the cleanup sees it.
                    ValidateDepartmentsAndSplitTimesForShift(Roster, nDate, iShift, SiteCode, SiteStaffList, SiteGarviDex, SiteUserSettings)

                    ' Cleared before every call so that a value set for an earlier shift cannot
                    ' skip the role check for this one.
                    bKilled = False
                    KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudgetForDay(Roster.Days(nDate), bKilled, iShift)

                    ' When the cleanup call reports a kill, iShift may no longer point at the
                    ' shift that was trimmed, so the role check is skipped for that index.
                    If Not bKilled Then
                        ValidateRolesForShift(Roster.Days(nDate).Shifts(iShift), iDay, SiteGarviDex, SiteUserSettings, SiteStaffList, SitePayGroups, phPartList, StartDate, IsTemplateorRotating)
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' Single-shift form of ValidateDepartmentsAndSplitTimes, indexed by day and shift
        ''' position; it does not sort the splits, so the caller must sort them first.
        ''' </summary>
        Public Sub ValidateDepartmentsAndSplitTimesForShift(ByRef outRoster As ObsaTo.Core.Roster, ByVal tDay As Date, ByVal iShift As Integer, ByVal SiteCode As String, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteUserSettings As ObsaTo.Core.UserSettings)
            Dim zDeps As ObsaTo.Core.APIOrderedDictionaryList(Of String, ObsaTo.Core.Department) = SiteUserSettings.Departments.Items
            Dim sStart As WelroDex.clTime ' Business start time
            Dim sEnd As WelroDex.clTime
            Dim oShift As ObsaTo.Core.Roster.Shift
            Dim iStaff As Integer
            Dim sKey As String
            Dim aList As List(Of String)

            sStart = New WelroDex.clTime(SiteGarviDex.BusinessHours.Span.StartTime.Hour, SiteGarviDex.BusinessHours.Span.StartTime.Minute)
            sEnd = New WelroDex.clTime(SiteGarviDex.BusinessHours.Span.EndTime.Hour, SiteGarviDex.BusinessHours.Span.EndTime.Minute)

            oShift = outRoster.Days(tDay).Shifts(iShift)

            ' Unlike the roster-wide routine, shifts with no staff code skip the department
            ' lookup, although their splits are still trimmed below.
            If oShift.StaffCode <> "" Then
                If zDeps.Count > 0 Then
                    iStaff = GetStaffIndex(SiteStaffList, oShift.StaffCode, True)
                    sKey = zDeps.Keys(0)
                    aList = New List(Of String)

                    If iStaff <> -1 Then
                        If SiteStaffList IsNot Nothing Then
                            For k As Integer = 0 To SiteStaffList.Items(iStaff).SiteInfo(SiteCode).Departments.Count - 1
                                aList.Add(SiteStaffList.Items(iStaff).SiteInfo(SiteCode).Departments(k))
                            Next
                            If aList.Count = 0 Then aList.Add(sKey)
                        Else
                            aList = New List(Of String)
                        End If

                        If aList.Count > 0 Then sKey = aList(0)

                        ' Avoid giving a staff member the same dept twice
                        If Not aList.Contains(sKey) Then aList.Add(sKey)
                    End If
                End If
            End If

            ' Take splits outside of business hours off and trim the rest to business hours.
            ' Reverse loop due to possible deletion of entry.
            For iSplit As Integer = oShift.Splits.Count - 1 To 0 Step -1
                ' Same rule as the roster-wide version: a split touching the business window only
                ' at an edge is removed, and one that overlaps it is clamped to it.
                If New WelroDex.clTime(tDay, oShift.Splits(iSplit).EndTime) <= sStart OrElse New WelroDex.clTime(tDay, oShift.Splits(iSplit).StartTime) >= sEnd Then
                    oShift.Splits.RemoveAt(iSplit)
                Else
                    If New WelroDex.clTime(tDay, oShift.Splits(iSplit).StartTime) < sStart Then
                        oShift.Splits(iSplit).StartTime = sStart.ToDate(tDay, False)
                    End If
                    If New WelroDex.clTime(tDay, oShift.Splits(iSplit).EndTime) > sEnd Then
                        oShift.Splits(iSplit).EndTime = sEnd.ToDate(tDay, False)
                    End If
                End If
            Next
            oShift = Nothing

        End Sub

        ' Clears the role of a split where the role is no longer valid for the staff member.
        Public Sub ValidateRolesForShift(ByRef RosterShift As ObsaTo.Core.Roster.Shift, ByVal iDay As Integer, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal SiteStaffList As ObsaTo.Core.StaffList, ByVal SitePayGroups As ObsaTo.Core.PayGroups, ByVal phParts As List(Of ObsaTo.Core.Timesheet.PHPart), ByVal StartDate As Date, ByVal IsTemplateorRotating As Boolean)

            Dim iPayGroup As ObsaTo.Core.PayGroup

            ' The pay group active at the roster's start date is used for every day of the roster,
            ' whatever the day offset.
            iPayGroup = ActiveAt(SitePayGroups, StartDate)
            With RosterShift
                ' Ignore Shifts without staff allocated
                If .StaffCode <> "" Then

                    ' Reverse loop due to possible deletion of split
                    For iSplit As Integer = .Splits.Count - 1 To 0 Step -1
                        ' Splits with no role are left alone, so only roles already set can be
                        ' cleared.
                        If .Splits(iSplit).Role <> "" Then
                            Dim oGroup As ObsaTo.Core.Group = GetPayGroup(SiteStaffList, .StaffCode, iPayGroup)
                            ' GetPayGroup is looked up again for each split with a role, using the
                            ' same staff code and active pay group, so every split in a shift gets
                            ' the same result.
                            If oGroup Is Nothing Then
                                ' Staff member has no pay group, clear the role
                                .Splits(iSplit).Role = ""
                            Else
                                ' A role not found in the staff member's group survives only if
                                ' its name is an allowance key in the user settings. A role that
                                ' is found is kept on template or rotating rosters, and otherwise
                                ' only while IsRoleAvailableForSplit accepts it for that day
                                ' offset and the merged holiday parts.
                                Dim iRole As Integer = IndexOfRole(iPayGroup, .Splits(iSplit).Role, oGroup.Name)
                                ' Check to see if the role exists
                                If iRole = -1 Then
                                    ' Clear the role if it is not an allowance in the user settings
                                    If Not SiteUserSettings.Allowances.ContainsKey(.Splits(iSplit).Role) Then
                                        .Splits(iSplit).Role = ""
                                    End If
                                ElseIf Not IsTemplateorRotating AndAlso Not IsRoleAvailableForSplit(SiteGarviDex, phParts, StartDate, iDay, iPayGroup, iRole, .Splits(iSplit)) Then
                                    .Splits(iSplit).Role = ""
                                End If
                            End If
                        End If
                    Next
                End If
            End With

        End Sub
#End Region

    End Module
End Namespace
