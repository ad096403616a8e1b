' Gives back a site-specific view of payroll and rostering data, keeping only records that belong
' to the current SiteCode. A staff list or staff-item list is filtered on each item's Sites
' collection. Clockings, rosters, leave, availability and accruals are filtered against a staff
' list that first goes through this same function, and timesheets against their own Staff member,
' each matched by staff code through GetIndex_ByStaffCode. Each branch clones the input with
' _comodMain.Clone and then removes entries from the clone. Any input whose type is not handled,
' or that fails the site and settings checks, comes back as it was passed in.
Namespace WelroDex
Partial Public Class clsSiteFiles

#Region "Centralised"
    ''' <summary>
    ''' Dispatches on the exact runtime type of WhichObject, so a subclass of a handled type matches
    ''' no branch and is returned unchanged at the end.
    ''' </summary>
    Function AdjustForDummysites_FromCentralised(ByVal WhichObject As Object) As Object
        ' Nothing in gives Nothing out, before GetType is ever called on the object.
        If WhichObject Is Nothing Then : Return Nothing : End If

        ' Filtering only happens for a SiteCode that has an entry in PageIndexes; any other site
        ' gets WhichObject back untouched.
        If CompilerShims.RosterHelpers.PageIndexes.ContainsKey(SiteCode) Then
            If True Or CompilerShims.RosterHelpers.PageIndexes(SiteCode).ParentSiteCode <> SiteCode Then
                ' VB evaluates And before Or, so this reads as (CentralisedPayrollBureau And
                ' ThisLocationIsPayrollBureau) Or PrintSubSitesSeperatelty; either part alone is
                ' enough to filter.
                If GlobalSettings2.CentralisedPayrollBureau And GlobalSettings2.ThisLocationIsPayrollBureau Or GlobalSettings2.PrintSubSitesSeperatelty Then

                    Dim WhichType As Type = WhichObject.GetType
                    If WhichType = GetType(ObsaTo.Core.StaffList) Then
                        Dim m_StaffList As ObsaTo.Core.StaffList
                        ' Removals are made on what Clone returns, not on WhichObject itself.
                        m_StaffList = _comodMain.Clone(Of ObsaTo.Core.StaffList)(CType(WhichObject, ObsaTo.Core.StaffList))
                        '**** RETURN ONLY THOSE STAFF WHO APPEAR IN THIS SITE'S STAFF LIST
                        For tdStIDX As Integer = m_StaffList.Items.Count - 1 To 0 Step -1
                            ' The loop runs from the last index down so that RemoveAt never shifts
                            ' an item that has not been checked yet; removing index 3 of 5 leaves
                            ' indices 0 to 2 in place.
                            If m_StaffList.Items(tdStIDX).Sites.Contains(SiteCode) = False Then
                                m_StaffList.Items.RemoveAt(tdStIDX)
                            End If
                        Next
                        Return m_StaffList
                        '********************************************************************************************'

                    ElseIf WhichType = GetType(List(Of ObsaTo.Core.StaffListItem)) Then
                        '**** VALIDATE STAFF LIST ARE INCLUDED IN THIS SITE ****'
                        Dim m_Stafflist As List(Of ObsaTo.Core.StaffListItem)
                        ' Same rule as the StaffList branch, applied to a bare list of staff
                        ' items: an item is kept only if its Sites contains SiteCode.
                        m_Stafflist = _comodMain.Clone(Of List(Of ObsaTo.Core.StaffListItem))(CType(WhichObject, List(Of ObsaTo.Core.StaffListItem)))
                        For STIDX As Integer = m_Stafflist.Count - 1 To 0 Step -1
                            If m_Stafflist(STIDX).Sites.Contains(SiteCode) = False Then
                                m_Stafflist.RemoveAt(STIDX)
                            End If
                        Next
                        Return m_Stafflist
                        '***************************************'

                    ElseIf WhichType = GetType(ObsaTo.Core.ClockTimes) Then
                        Dim m_ClockTimes As ObsaTo.Core.ClockTimes
                        m_ClockTimes = _comodMain.Clone(Of ObsaTo.Core.ClockTimes)(CType(WhichObject, ObsaTo.Core.ClockTimes))

                        ' The recursive call runs Site_Stafflist through the staff-list branches
                        ' above, so pStaffList only holds staff of this site when those branches
                        ' apply to it; otherwise it is Site_Stafflist unchanged.
                        Dim pStaffList = AdjustForDummysites_FromCentralised(Site_Stafflist)

                        '**** REMOVE THE CLOCKINGS OF STAFF WHO ARE NOT IN THIS SITE'S STAFF LIST ****'
                        Dim dEnd As Integer = m_ClockTimes.Days.Count - 1
                        ' Days is read by date, not by position: index 0 maps to the first day and
                        ' each later index to one day after it. For 7 days starting on a Monday,
                        ' DYIDX 0 to 6 reads Monday to Sunday.
                        For DYIDX As Integer = 0 To dEnd
                            Dim dStart As Date = GetFirstDayOfClockTimes(m_ClockTimes)
                            Dim dDate As Date = dStart.AddDays(DYIDX)
                            ' A date that yields Nothing, or a day with no entries, is skipped by
                            ' the check below.
                            Dim m_DayClocking As ObsaTo.Core.ClockTimes.Day = m_ClockTimes.Days(dDate)
                            If m_DayClocking IsNot Nothing AndAlso m_DayClocking.Entries.Count > 0 Then
                                For STIDX As Integer = m_DayClocking.Entries.Count - 1 To 0 Step -1
                                    Dim ClkStaffId As String = m_DayClocking.Entries(STIDX).StaffId
                                    ' A negative index means the clocking's StaffId was not found
                                    ' in the site's staff list, so that clocking is dropped.
                                    If GetIndex_ByStaffCode(pStaffList, ClkStaffId, True) < 0 Then
                                        m_DayClocking.Entries.RemoveAt(STIDX)
                                    End If
                                Next
                            End If
                        Next
                        Return m_ClockTimes
                        '********************************************************************************************'

                    ElseIf WhichType = GetType(ObsaTo.Core.Timesheet) Then
                        Dim m_Timesheets As ObsaTo.Core.Timesheet
                        m_Timesheets = _comodMain.Clone(Of ObsaTo.Core.Timesheet)(CType(WhichObject, ObsaTo.Core.Timesheet))

                        ' Timesheets are matched against the staff carried in the timesheet
                        ' itself, after that list is filtered to this site by the recursive call.
                        Dim pStaffList = AdjustForDummysites_FromCentralised(m_Timesheets.Staff)

                        '**** REMOVE THE SHIFTS OF STAFF WHO ARE NOT IN THIS SITE'S STAFF LIST ****'
                        Dim dEnd As Integer = m_Timesheets.Days.Count - 1
                        For DYIDX As Integer = 0 To dEnd
                            Dim dStart As Date = GetFirstDayOfTimesheet(m_Timesheets)
                            Dim dDate As Date = dStart.AddDays(DYIDX)
                            Dim TS As ObsaTo.Core.Timesheet.Day = m_Timesheets.Days(dDate)
                            If TS IsNot Nothing AndAlso TS.Shifts.Count > 0 Then
                                For SHIDX As Integer = TS.Shifts.Count - 1 To 0 Step -1
                                    Dim WhichShift As ObsaTo.Core.Timesheet.Shift = TS.Shifts(SHIDX)
                                    If GetIndex_ByStaffCode(pStaffList, WhichShift.StaffCode, True) < 0 Then
                                        TS.Shifts.RemoveAt(SHIDX)
                                    End If
                                Next
                            End If
                        Next

                        '**** MUST CREATE A NEW DICTIONARY OBJECT - IT IS READ-ONLY ********'
                        Dim NewAdjustments As ObsaTo.Core.APIDictionaryList(Of String, List(Of ObsaTo.Core.Timesheet.Adjustment))
                        ' The filtered adjustments are built into a new dictionary and then
                        ' assigned back, rather than by removing keys from the existing one.
                        NewAdjustments = New ObsaTo.Core.APIDictionaryList(Of String, List(Of ObsaTo.Core.Timesheet.Adjustment))

                        '**** RETURN ONLY THOSE ADJUSTMENTS RELATED TO THE SELECTED SITE ****'
                        Dim zEnd As Integer = m_Timesheets.Adjustments.Count - 1
                        For ZIDX As Integer = 0 To zEnd
                            ' Each adjustment key is looked up as a staff code. Only keys found in
                            ' the site's staff list are copied across, together with their whole
                            ' adjustment list.
                            Dim WhichZone As String = m_Timesheets.Adjustments.Keys(ZIDX)
                            If GetIndex_ByStaffCode(pStaffList, WhichZone, True) >= 0 Then
                                NewAdjustments(WhichZone) = m_Timesheets.Adjustments(WhichZone)
                            End If
                        Next
                        ' Replaces the adjustments wholesale, so any key not copied above is gone
                        ' from the returned timesheet.
                        m_Timesheets.Adjustments = NewAdjustments

                        Return m_Timesheets
                        '********************************************************************************************'

                    ElseIf WhichType = GetType(ObsaTo.Core.Roster) Then
                        Dim m_Roster As ObsaTo.Core.Roster
                        m_Roster = _comodMain.Clone(Of ObsaTo.Core.Roster)(CType(WhichObject, ObsaTo.Core.Roster))
                        '**** RETURN ONLY THOSE ROSTERED JOBS APPLICABLE TO THIS SITE

                        Dim pStaffList = AdjustForDummysites_FromCentralised(Site_Stafflist)

                        ' Same day walk as for clockings: the position from the start date gives
                        ' each roster date, and shifts for staff outside the site are removed from
                        ' the last one back.
                        Dim tt As Integer = m_Roster.Days.Count - 1
                        For DD As Integer = 0 To tt
                            Dim dStart As Date = GetFirstDayOfRoster(m_Roster)
                            Dim tDate As Date = dStart.AddDays(DD)
                            ' As in the other day loops, the first day is worked out again on each
                            ' pass, and Days is then indexed by the resulting date.
                            Dim ONDAY As ObsaTo.Core.Roster.Day = m_Roster.Days(tDate)

                            If ONDAY IsNot Nothing AndAlso ONDAY.Shifts.Count > 0 Then
                                For tdShiftIdx As Integer = ONDAY.Shifts.Count - 1 To 0 Step -1
                                    Dim SH As ObsaTo.Core.Roster.Shift = ONDAY.Shifts(tdShiftIdx)
                                    If GetIndex_ByStaffCode(pStaffList, SH.StaffCode, True) < 0 Then
                                        ONDAY.Shifts.RemoveAt(tdShiftIdx)
                                    End If
                                Next
                            End If
                        Next

                        Return m_Roster
                        '********************************************************************************************'

                    ElseIf WhichType = GetType(clLeave) Then
                        Dim pLeave As clLeave
                        pLeave = _comodMain.Clone(Of clLeave)(CType(WhichObject, clLeave))
                        '**** RETURN ONLY THOSE STAFF WHO APPEAR IN THIS SITE'S STAFF LIST

                        Dim pStaffList = AdjustForDummysites_FromCentralised(Site_Stafflist)

                        ' Leave entries are kept only when their StaffCode is found in the site's
                        ' staff list. Walking downward keeps the remaining indices valid as
                        ' entries are removed.
                        For LV_ST As Integer = pLeave.Items.Count - 1 To 0 Step -1
                            Dim LVT As clLeave.Entry = pLeave.Items(LV_ST)
                            If GetIndex_ByStaffCode(pStaffList, LVT.StaffCode, True) < 0 Then
                                pLeave.Items.RemoveAt(LV_ST)
                            End If
                        Next

                        Return pLeave

                    ElseIf WhichType = GetType(clAvailability) Then
                        Dim pAvailability As clAvailability
                        pAvailability = _comodMain.Clone(Of clAvailability)(CType(WhichObject, clAvailability))
                        '**** RETURN ONLY THOSE STAFF WHO APPEAR IN THIS SITE'S STAFF LIST

                        Dim pStaffList = AdjustForDummysites_FromCentralised(Site_Stafflist)

                        ' The availability object is indexed and trimmed directly through its own
                        ' Count, Item and RemoveAt rather than through an inner list.
                        For AVIDX As Integer = pAvailability.Count - 1 To 0 Step -1
                            Dim WhichAV As clAvailability.Entry = pAvailability(AVIDX)
                            If GetIndex_ByStaffCode(pStaffList, WhichAV.StaffCode, True) < 0 Then
                                pAvailability.RemoveAt(AVIDX)
                            End If
                        Next

                        Return pAvailability

                    ElseIf WhichType = GetType(clAccruals) Then
                        '**** RETURN ONLY THOSE STAFF WHO APPEAR IN THIS SITE'S STAFF LIST
                        Dim pAccruals As clAccruals
                        pAccruals = _comodMain.Clone(Of clAccruals)(CType(WhichObject, clAccruals))

                        Dim pStaffList = AdjustForDummysites_FromCentralised(Site_Stafflist)

                        ' Accrual entries are filtered by StaffCode in the same way as leave and
                        ' availability.
                        For pAIdx As Integer = pAccruals.Entries.Count - 1 To 0 Step -1
                            Dim pA As clAccruals.clEntry = pAccruals.Entries(pAIdx)
                            If GetIndex_ByStaffCode(pStaffList, pA.StaffCode, True) < 0 Then
                                pAccruals.Entries.RemoveAt(pAIdx)
                            End If
                        Next

                        Return pAccruals

                    End If
                End If
            End If
        End If

        ' Reached when WhichObject is not filtered: the site is not in PageIndexes, the settings
        ' check fails, or the type matches no branch.
        Return WhichObject
    End Function
#End Region

End Class
End Namespace
