' Supplies roster-editing helpers for a partial user control: picking a default department for a
' staff member, fetching a staff member's shift on the neighbouring day, building a combined
' warning text for a proposed span, and repainting a row's shift colours and overtime indicators.
' CheckValidity calls GetNextDayInfo and GetPrevDayInfo to collect the neighbouring days' splits
' for its break-between-shifts check. The methods share the control's roster state: mRoster, the
' boundary days mLastDayOfPrevRosterOrTS and mFirstDayOfNextRosterOrTS, the costed timesheet
' mtshCost and the row controls mroShift. That state must be loaded before any of these methods
' runs. Warning texts are joined with a combining separator, so an empty result means no check
' raised a problem.
Imports System.Collections.Generic
Imports WelroDex
Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0
Imports ObsaTo.Core
Imports WelroDex.clRoster
Imports App
Imports RosterRules2
Imports Rostering.Calculations

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl

    ''' <summary>
    ''' Returns "" unless site departments are in use, the site has at least one department, and the
    ''' staff code is found. Example: the staff member's departments at the site are {A, B} and the
    ''' filter is {B}, so the result is B; with an empty filter the result is A.
    ''' </summary>
    Public Function GetDefaultDepartment(ByVal SiteCode As String, ByVal StaffCode As String, ByVal DepartmentFilter As List(Of String), ByVal SiteDepts As Departments) As String

        ' Assigning to the function name sets the value returned at every exit, so "" is the
        ' result whenever no branch below assigns a department.
        GetDefaultDepartment = ""

        If SiteDepts.Use AndAlso SiteDepts.Items.Count > 0 Then
            Dim iIndex As Integer = -1
            ' This is a linear search that stops at the first match, so if a staff code appears
            ' more than once, the earliest entry is used.
            For i As Integer = 0 To _comodFiles.StaffAPI.Items.Count - 1
                If _comodFiles.StaffAPI.Items(i).Code = StaffCode Then
                    iIndex = i
                    Exit For
                End If
            Next i

            If iIndex <> -1 Then
                If _comodFiles.StaffAPI.Items(iIndex).SiteInfo(SiteCode).Departments.Count = 0 Then
                    'no departments for this person so assign the user to a department based on a set criteria
                    If SiteDepts.Items.Count > 0 Then
                        ' The first key of the site's department collection is the fallback for
                        ' staff with no departments of their own.
                        GetDefaultDepartment = SiteDepts.Items.Keys(0)
                    End If

                    'a department filter may be in use too...
                    If DepartmentFilter.Count > 0 Then
                        ' When a filter is active and excludes the site fallback, the first filter
                        ' entry is used instead; nothing checks that this entry is one of the
                        ' site's departments.
                        If Not DepartmentFilter.Contains(GetDefaultDepartment) Then
                            'use the department in the list
                            GetDefaultDepartment = DepartmentFilter.Item(0)
                        End If
                    End If
                Else
                    For iDeptCount As Integer = 0 To _comodFiles.StaffAPI.Items(iIndex).SiteInfo(SiteCode).Departments.Count - 1
                        Dim sDepartmentCode As String = _comodFiles.StaffAPI.Items(iIndex).SiteInfo(SiteCode).Departments.Item(iDeptCount)

                        ' Departments are tried in the staff member's own order. An empty filter
                        ' accepts the first one. If a filter is set and none of the staff member's
                        ' departments is in it, the result stays "".
                        If DepartmentFilter.Contains(sDepartmentCode) OrElse DepartmentFilter.Count = 0 Then
                            GetDefaultDepartment = sDepartmentCode
                            Exit For
                        End If
                    Next iDeptCount
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns a new Shift rather than Nothing when the staff code is blank or no shift is found.
    ''' Day 0 reads the last day of the previous roster. Any other index reads the roster day at
    ''' RosterDate plus DayIndex-1; for example, DayIndex 3 reads RosterDate+2.
    ''' </summary>
    Public Function GetPrevDayInfo(ByVal StaffCode As String, ByVal DayIndex As Integer) As Roster.Shift
        Dim iPos As Integer
        Dim iLastDayPos As Integer

        GetPrevDayInfo = New Roster.Shift

        If StaffCode = "" Then Exit Function

        If DayIndex = 0 Then
            'need to use the last day from the previous roster
            iLastDayPos = RosterCalculations2.IndexOfShiftByStaff(mLastDayOfPrevRosterOrTS, StaffCode)
            If iLastDayPos <> -1 Then GetPrevDayInfo = mLastDayOfPrevRosterOrTS.Shifts(iLastDayPos)
        Else
            'need to use the previous day in this roster
            iPos = RosterCalculations2.IndexOfShiftByStaff(mRoster.Days(RosterHelpers.RosterDate.AddDays((DayIndex - 1))), StaffCode)
            If iPos <> -1 Then GetPrevDayInfo = mRoster.Days(RosterHelpers.RosterDate.AddDays((DayIndex - 1))).Shifts(iPos)
        End If

    End Function

    ''' <summary>
    ''' Mirrors GetPrevDayInfo. The last day index is 13 for a fortnightly roster and 6 for a weekly
    ''' one, and at that index the first day of the next roster is read. For example, weekly
    ''' DayIndex 2 reads RosterDate+3, while DayIndex 6 reads mFirstDayOfNextRosterOrTS.
    ''' </summary>
    Public Function GetNextDayInfo(ByVal StaffCode As String, ByVal DayIndex As Integer) As Roster.Shift
        Dim iPos As Integer
        Dim iFirstDayPos As Integer

        GetNextDayInfo = New Roster.Shift

        If StaffCode = "" Then Exit Function

        If DayIndex = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
            'need to use the first day from the next roster
            iFirstDayPos = RosterCalculations2.IndexOfShiftByStaff(mFirstDayOfNextRosterOrTS, StaffCode)
            If iFirstDayPos <> -1 Then GetNextDayInfo = mFirstDayOfNextRosterOrTS.Shifts(iFirstDayPos)
        Else
            'need to use the next day in this roster
            iPos = RosterCalculations2.IndexOfShiftByStaff(mRoster.Days(RosterHelpers.RosterDate.AddDays((DayIndex + 1))), StaffCode)
            If iPos <> -1 Then GetNextDayInfo = mRoster.Days(RosterHelpers.RosterDate.AddDays((DayIndex + 1))).Shifts(iPos)
        End If

    End Function

    ''' <summary>
    ''' Builds one message from every failed check; "" means no problem was found. The availability,
    ''' leave, roster-match and qualification checks run only for normal rosters. The split-length,
    ''' maximum hours, minimum hours and break checks run for every roster type.
    ''' </summary>
    Private Function CheckValidity(ByVal CheckDate As Date, ByVal CheckDayIndex As Integer, ByVal CheckSpan As clPeriod, ByVal Role As String, ByVal StaffRec As clStaff.Entry, ByVal CurSplits As List(Of clPeriod), _
        ByVal StartDate As Date, ByVal SpanIndex As Integer, ByVal ControlIndex As Integer, ByVal ShiftQualifications As APIUnorderedUniqueList(Of String)) As String
        Dim sAllProblems As String = ""
        Dim lstSplitRoles As New List(Of String)

        If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then

            '------------------------------
            'check availability
            '------------------------------
            If Role <> "" Then
                ' The list of roles counted in worked hours is fetched only when a role is given,
                ' because an empty role is always checked for availability.
                lstSplitRoles = _comodMain.GetRolesCountedInWorkedHours(mpayUse, False, True)
            End If

            ' The availability check runs for an empty role or a role counted in worked hours. Its
            ' result replaces sAllProblems rather than being appended to it.
            If Role = "" OrElse lstSplitRoles.Contains(Role) Then
                'staff member is doing a split that counts towards worked hours so we need to check the availability...
                sAllProblems = _comodFiles.Avail.Available(CheckDate, CheckDayIndex, CheckSpan, StaffRec.Code, _comodMain.StaffName(RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, StaffRec.Code, True, False, "", False))
            End If

            '------------------------------
            'check staff leave (if enabled)
            '------------------------------
            Dim sSource As String = ""
            Dim sSugestion As String = ""

            If _comodFiles.Access.IncludeAvailability Then
                ' Staff leave is checked only when availability produced no message, so at most
                ' one of these two messages appears.
                If sAllProblems = "" Then
                    'availability is fine, so check staff leave...
                    sAllProblems = RosterHelpers.BuildAvailabilityConflictMessage(CheckDate, CheckDayIndex, CheckSpan, StaffRec.Code, _comodMain.StaffName(RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, StaffRec.Code, True, False, "", False), StaffRec.ExternalPayrollCode)
                End If
            End If

            '------------------------------
            'check max hours in span
            '------------------------------
            If RosterHelpers.FindRosterMatch(sSugestion, sSource, CheckSpan, CheckDayIndex, StaffRec.Code, StaffRec.ExternalPayrollCode) Then
                ' FindRosterMatch fills sSugestion and sSource by reference. When it returns True,
                ' only this message is returned, so the availability or leave text gathered so far
                ' is dropped and all later checks are skipped.
                Return StaffRec.FullName(Not _comodFiles.LocOpts.ShowSurnameLast, True, False, False) & StringTable.StringTable.GetMessageText(1006734) & sSugestion & StringTable.StringTable.GetMessageText(189260) & sSource
            End If


            '------------------------------------------------------
            'check qualifications
            '------------------------------------------------------
            Dim UserQualifications As APIDictionaryList(Of String, Qualification) = StaffRosterHelpers.GetQualifications(Cloud.Session.modSession.Username, StaffRec.Code)

            If Not UserQualifications Is Nothing Then

                For ii As Integer = 0 To ShiftQualifications.Count - 1
                    ' A shift qualification is examined only if the staff member holds it and it
                    ' appears in the qualification list; a qualification the staff member lacks
                    ' adds no message here.
                    If UserQualifications.ContainsKey(ShiftQualifications.Item(ii)) AndAlso _comodFiles.Qualification.IndexOf(ShiftQualifications.Item(ii)) <> -1 Then
                        Dim QualificationInfo As Qualification = UserQualifications.Item(ShiftQualifications.Item(ii))
                        ' The comparison is strict, so a qualification that expires on the check
                        ' date itself is not reported as expired.
                        If QualificationInfo.Expiry.Set AndAlso CheckDate > QualificationInfo.Expiry.Value Then
                            sAllProblems = sAllProblems & If(sAllProblems = "", "", _LangTable.zVar_Combo_Add()) & "The staff member has a " & ShiftQualifications.Item(ii) & " qualification that has expired"
                        End If
                        QualificationInfo = Nothing
                    End If
                Next ii
            End If
        End If

        ' The limit is held in minutes but shown in hours; for example, a 630-minute span against
        ' a limit of 600 adds the warning with 10 as the hour figure.
        If CheckSpan.Minutes > _comodFiles.GlobalSettings.Roster.MaxSplitMinutes And _comodFiles.GlobalSettings.Roster.EnableAlertForMaxSplitHours Then
            sAllProblems = sAllProblems & If(sAllProblems = "", "", _LangTable.zVar_Combo_Add()) & _LangTable.zVar_The_Maximum_Split_length_that & _comodFiles.GlobalSettings.Roster.MaxSplitMinutes / 60 & _LangTable.zVar_Has_been_exceeded
        End If

        If StaffRosterHelpers.HasMaxHours(StaffRec) Then
            Dim fSpanLimit As Single
            Dim fMinutesRostered As Single

            fSpanLimit = StaffRosterHelpers.GetMaxHours(StaffRec)
            ' A maximum of zero or less turns this check off.
            If fSpanLimit > 0 Then
                'check staff member will not work to many hours on this day
                fMinutesRostered = RosterUtilsv2_0.modAPIRosterv2_0.MinutesRosteredForStaffMemberInDepartment(mRoster, RosterHelpers.RosterDate, StaffRec.Code, "", _comodMain.GetRolesCountedInWorkedHours(mpayUse, True, False), _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) / 60
                ' The rostered minutes are divided by 60 before comparing. Only roles counted in
                ' worked hours are totalled here. Example: 2,700 minutes is 45 hours, which
                ' against a limit of 40 gives "exceeded by 5".
                If fMinutesRostered > fSpanLimit Then
                    sAllProblems = sAllProblems & If(sAllProblems = "", "", _LangTable.zVar_Combo_Add()) & _LangTable.zVar_The_staff_member_has_been_RP & If(_comodFiles.GarviDex.FortnightlyRoster, _LangTable.Recommendation_Span, _LangTable.extended_Week_Span) & _LangTable.zVar_Over_the_recommended & fSpanLimit & _LangTable.zVar_has_been_exceeded_by & fMinutesRostered - fSpanLimit & _LangTable.zVar_Hours
                End If
            End If
        End If

        If StaffRosterHelpers.HasMinHours(StaffRec) Then
            Dim fRangeLimit As Single
            Dim fMinutesRostered As Single
            fRangeLimit = StaffRosterHelpers.GetMinHours(StaffRec)
            If fRangeLimit > 0 Then

                fMinutesRostered = RosterUtilsv2_0.modAPIRosterv2_0.MinutesRosteredForStaffMemberInDepartment(mRoster, RosterHelpers.RosterDate, StaffRec.Code, "", _comodMain.GetAllRoles(mpayUse), _comodFiles.SiteSettings.Breaks.Use, _comodFiles.SiteSettings.Breaks.InsertWhenLongerThan, _comodFiles.SiteSettings.Breaks.InsertMinutes) / 60
                ' Unlike the maximum check, this total counts all roles. Example: a limit of 20
                ' with 1,080 minutes rostered (18 hours) reports a shortfall of 2.
                If fMinutesRostered < fRangeLimit Then
                    sAllProblems = sAllProblems & If(sAllProblems = "", "", _LangTable.zVar_Combo_Add()) & _LangTable.Zvar_The_staff_member_has_been & fRangeLimit & _LangTable.zVar_of_hours_rostered_this & If(_comodFiles.GarviDex.FortnightlyRoster, _LangTable.Fortnight, _LangTable.zVar_Week) & _LangTable.zVar_The_Required_number_of & fRangeLimit - fMinutesRostered & _LangTable.zVar_Hours
                End If
            End If
        End If

        ' The break check runs only when a span index is supplied. The pay group set is taken for
        ' the current time, not for CheckDate.
        If SpanIndex <> -1 Then
            Dim grp As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)
            Dim iGroup As Integer
            Dim shftNext As Roster.Shift
            Dim shftPrev As Roster.Shift

            iGroup = grp.IndexOfGroup(StaffRec.PayGroup)

            If iGroup <> -1 Then
                ' A minimum break between shifts is assessed only for pay groups that enable it.
                If grp.Groups(iGroup).BreakBetweenShifts Then
                    'check if a minimum break length will be applied
                    shftNext = GetNextDayInfo(StaffRec.Code, CheckDayIndex)
                    shftPrev = GetPrevDayInfo(StaffRec.Code, CheckDayIndex)

                    Dim NextSplits As New clSplits
                    ' The neighbouring splits are rebuilt as periods dated StartDate plus
                    ' CheckDayIndex±1, so they can be compared with CheckSpan on real dates. For
                    ' example, CheckDayIndex 0 dates the previous day's splits at StartDate-1, and
                    ' those splits come from the previous roster.
                    For iSplit As Integer = 0 To shftNext.Splits.Count - 1
                        NextSplits.Add(New clSplit(New clPeriod(StartDate.AddDays(CheckDayIndex + 1), shftNext.Splits(iSplit).StartTime, shftNext.Splits(iSplit).EndTime), shftNext.Splits(iSplit).Role, shftNext.Splits(iSplit).Department, shftNext.Splits(iSplit).EndShiftType, shftNext.Splits(iSplit).Opt))
                    Next iSplit
                    Dim PrevSplits As New clSplits
                    For iSplit As Integer = 0 To shftPrev.Splits.Count - 1
                        PrevSplits.Add(New clSplit(New clPeriod(StartDate.AddDays(CheckDayIndex - 1), shftPrev.Splits(iSplit).StartTime, shftPrev.Splits(iSplit).EndTime), shftPrev.Splits(iSplit).Role, shftPrev.Splits(iSplit).Department, shftPrev.Splits(iSplit).EndShiftType, shftPrev.Splits(iSplit).Opt))
                    Next iSplit

                    ' The break warning is appended after a separator whenever earlier problems
                    ' exist.
                    sAllProblems = sAllProblems & If(sAllProblems = "", "", _LangTable.zVar_Combo_Add()) & RosterHelpers.BuildBreakWarning(NextSplits, PrevSplits, CheckSpan, StaffRec, grp.Groups(iGroup), CurSplits, SpanIndex)
                End If
            End If
        End If
        Return sAllProblems
    End Function

    ''' <summary>
    ''' With no department filter, the standard colours are applied and the method exits early, so
    ''' button colouring is skipped. With a filter, the staff member's department colours are used
    ''' if that department is in the filter; otherwise the colours of the first filter department
    ''' are used. A blank department is passed to GetDeptColours as is.
    ''' </summary>
    Private Sub RefreshShiftColours(ByVal Index As Integer, ByVal StaffCode As String)
        Dim bf As Color
        Dim dfc As Color
        Dim dept As String = ""


        'set his/her shift bg colour to the default department based on the staff filter if applicable.
        If msNewDepartmentFilter.Count = 0 Then
            'use the standard shift colours
            dfc = Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftFillColour)
            bf = Color.FromArgb(_comodFiles.Colours.Standard.StandardShiftTextColour)
            mroShift(Index).RefreshColours(bf, dfc)
            Exit Sub
        Else
            dept = GetStaffDepartment(Cloud.Session.modSession.Username, StaffCode)
            If dept <> "" Then
                If Not msNewDepartmentFilter.Contains(dept) Then
                    _comodFiles.Colours.GetDeptColours(msNewDepartmentFilter(0), bf, dfc)
                Else
                    _comodFiles.Colours.GetDeptColours(dept, bf, dfc)
                End If
            Else
                'get first dept in departments list / the default dept
                _comodFiles.Colours.GetDeptColours(dept, bf, dfc)
            End If
        End If

        If _comodFiles.GarviDex.colourCodeButtons Then
            ' The shift button is located by a name built from a message text plus the row index.
            Dim btnShift As Button = CType(GetShiftControlParent().Controls(StringTable.StringTable.GetMessageText(1005792) & CStr(Index)), Button)
            btnShift.BackColor = dfc
            btnShift.ForeColor = bf
        End If

        mroShift(Index).RefreshColours(bf, dfc)
    End Sub

    ''' <summary>
    ''' Works out the day and staff member for a row. Old indicators are then cleared, and an
    ''' indicator is added for each overtime split's timesheet column that has spans and a
    ''' configured overtime colour.
    ''' </summary>
    Private Sub UpdateOvertimeIndicator(ByVal Index As Integer)
        Dim iThisDay As Integer

        Dim dtThisDay As Date
        Dim iShiftIndex As Integer
        Dim iNoOfSplits As Integer
        Dim sStaffCode As String
        Dim s As Timesheet.Split
        Dim i As Integer
        Dim col As Integer
        Dim colOT As Object
        Dim bColColourFound As Boolean

        iThisDay = 0
        sStaffCode = ""

        If mbRosterByEmployee Then
            iThisDay = miTopVisibleLine + Index
            If iThisDay >= 0 AndAlso iThisDay <= IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                sStaffCode = GetStaffCodeForRosterByEmployee()
            End If
        Else
            iThisDay = GetCurrentDayIndex()
            If iThisDay <= IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6) Then
                ' Rows past the filtered row count leave sStaffCode empty. Otherwise the code is
                ' read late-bound from the row's ShiftRef property through CallByName.
                If miTopVisibleLine + Index < miFilteredRowCount Then
                    sStaffCode = CallByName(mroShift(Index).ShiftRef, StringTable.StringTable.GetMessageText(67442), CallType.Get)
                End If
            End If
        End If

        dtThisDay = RosterHelpers.RosterDate.AddDays(iThisDay)
        ' The shift is looked up in the costed timesheet mtshCost because the overtime flags and
        ' columns live on its splits.
        iShiftIndex = GetShiftIndex(mtshCost.Days(dtThisDay), sStaffCode)

        ' Clearing happens before the early exit, so a row whose staff member has no shift that
        ' day loses any indicators left from earlier.
        mroShift(Index).ClearIndicators()

        If iShiftIndex = -1 Then Exit Sub 'the staff member has not been rostered to work on this day. exit now.

        iNoOfSplits = mtshCost.Days(dtThisDay).Shifts(iShiftIndex).Splits.Count - 1
        For iSplit As Integer = 0 To iNoOfSplits
            s = mtshCost.Days(dtThisDay).Shifts(iShiftIndex).Splits(iSplit)

            'check if its a overtime split
            If s.IsOT Then
                For i = 0 To s.TSColumns.Count - 1
                    col = s.TSColumns.Keys(i)

                    ' GoTo NextColumn jumps to the label just before Next, acting as a continue
                    ' for columns with no spans.
                    If s.TSColumns(col).Spans Is Nothing Then GoTo NextColumn
                    If s.TSColumns(col).Spans.Count > 0 Then
                        bColColourFound = False
                        ' The column's name is looked up through the pay groups' columns by key.
                        ' bColColourFound is set by reference, and columns without a configured
                        ' overtime colour get no indicator.
                        colOT = _comodFiles.Colours.GetOTColColour(mtshCost.PayGroups.Columns(col).Name, bColColourFound)

                        If bColColourFound = False Then GoTo NextColumn

                        mroShift(Index).AddIndicator(s.TSColumns(col).Spans, colOT)
                    End If
NextColumn:
                Next i
            End If

            s = Nothing
        Next iSplit

        ' The redraw happens only when a shift was found; the early exit above leaves a cleared
        ' row to be redrawn elsewhere.
        mroShift(Index).Refresh()
    End Sub
End Class
End Namespace
