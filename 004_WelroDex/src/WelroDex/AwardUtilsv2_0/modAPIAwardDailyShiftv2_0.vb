' Groups a timesheet row's time splits into shifts for each day of a 14-day period, then measures
' the breaks inside and between those shifts. DailyShiftList drives the work. For each day it
' filters and orders the splits, then either lets GetShiftDetailsFromSplitDetails cut the day into
' shifts wherever a gap exceeds SplitBreakDifferential, linking chains across the day boundary, or
' lets GetShiftDetailsFromEntireDay fold the whole day into one shift. Each ShiftStruct keeps its
' whole span, its ordered ContainedSplits and per-role minute totals. Each day's ShiftList is then
' sorted and abutting splits merged, and it answers the minute-total and longest-break queries.
Imports ObsaTo
Imports WelroDex.GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0
Namespace WelroDex.AwardUtilsv2_0
    Public Module modAPIAwardDailyShiftv2_0

        ''' <summary>
        ''' Splits must be in start order. A split joins the current shift when the gap from the
        ''' previous split's end is at most SplitBreakDifferential minutes; otherwise it opens a new
        ''' shift. A chain at the end of PrevDay that reaches the first split is prepended to shift
        ''' 0. The last shift is dropped from this day when it runs on into NextDay, leaving that
        ''' run to the following day's call, which receives this day as its PrevDay.
        ''' </summary>
        Public Function GetShiftDetailsFromSplitDetails(BusinessHours As clPeriod, SplitBreakDifferential As Integer, CurrentDate As Date, ByVal CurrentDay As Core.APIIDList(Of Core.Timesheet.Split), ByVal PrevDay As Core.APIIDList(Of Core.Timesheet.Split), ByVal NextDay As Core.APIIDList(Of Core.Timesheet.Split)) As ShiftList
            Dim RetVal As New ShiftList
            ' Records that shift 0 absorbed previous-day splits, so the trailing trim below skips
            ' a day whose only shift is that one.
            Dim ShiftBreakPopulated As Boolean = False

            'If the roster day doesn't have an entry do nothing
            If CurrentDay.Count > 0 Then
                'Populate the first shift
                RetVal.Add(New ShiftStruct(CurrentDay(0)))

                'Is there a Previous Day? If so, does the first shift connect to the last shift from yesterday (with the split break difference)?
                If PrevDay IsNot Nothing AndAlso PrevDay.Count > 0 Then
                    ' Example with a differential of 30: the previous day ends at 23:50 and this
                    ' day starts at 00:10, a gap of 20 minutes, so the two join.
                    If (CurrentDay(0).StartTime - PrevDay(PrevDay.Count - 1).EndTime).TotalMinutes <= SplitBreakDifferential Then
                        'The first shift joins on. Add these minutes in
                        ShiftBreakPopulated = True

                        ' Only the start moves back, to the earliest joined previous-day split;
                        ' the end stays at this day's first split.
                        RetVal(0).EntireShift.StartTime = PrevDay(PrevDay.Count - 1).StartTime
                        ' The True flag inserts the split at the front of ContainedSplits and also
                        ' counts its minutes in MinutesFromPreviousDay.
                        RetVal(0).AddMinutes(PrevDay(PrevDay.Count - 1), True)

                        ' Walks PrevDay backward from its last split and stops at the first gap
                        ' above the differential, so only an unbroken chain is pulled in.
                        For ctr As Integer = PrevDay.Count - 1 To 1 Step -1
                            If (PrevDay(ctr).StartTime - PrevDay(ctr - 1).EndTime).TotalMinutes > SplitBreakDifferential Then
                                Exit For
                            End If

                            RetVal(0).EntireShift.StartTime = PrevDay(ctr - 1).StartTime
                            RetVal(0).AddMinutes(PrevDay(ctr - 1), True)
                        Next
                    End If
                End If

                'Calculate all the other shifts
                Dim ShiftCtr As Integer = 0
                ' ShiftCtr indexes the shift being grown in RetVal and DayCtr the next split to
                ' read; shift 0 already exists, so the first pass adds nothing.
                Dim DayCtr As Integer = 0

                Do While DayCtr < CurrentDay.Count
                    'If this isn't the first split, determine whether it connects to the previous split our if we need to add to the shift list
                    If DayCtr > 0 Then
                        ShiftCtr += 1
                        RetVal.Add(New ShiftStruct(CurrentDay(DayCtr)))
                    End If

                    DayCtr += 1

                    ' Example with a differential of 30: 08:00-12:00, 12:20-16:00, 18:00-20:00
                    ' gives gaps of 20 and 120, so the result is shifts 08:00-16:00 and
                    ' 18:00-20:00.
                    Do While (DayCtr < CurrentDay.Count) AndAlso ((CurrentDay(DayCtr).StartTime - CurrentDay(DayCtr - 1).EndTime).TotalMinutes <= SplitBreakDifferential)
                        RetVal(ShiftCtr).EntireShift.EndTime = CurrentDay(DayCtr).EndTime
                        RetVal(ShiftCtr).AddMinutes(CurrentDay(DayCtr), False)
                        DayCtr += 1
                    Loop
                Loop

                'Does this day have a shift that joins on with the following day?
                If RetVal.Count <> 1 OrElse Not ShiftBreakPopulated Then
                    ' Trimming needs a non-Nothing PrevDay and a non-empty NextDay. A Nothing
                    ' PrevDay, as passed for plain 24-hour shifts or a missing prior timesheet,
                    ' never trims.
                    If PrevDay IsNot Nothing AndAlso NextDay IsNot Nothing AndAlso NextDay.Count > 0 Then
                        With RetVal(RetVal.Count - 1)
                            ' The last shift is only considered when the business-hours end, less
                            ' the last contained split's end placed on CurrentDate, is within the
                            ' differential.
                            If BusinessHours.EndTime - New clTime(CurrentDate, .ContainedSplits(.ContainedSplits.Count - 1).EndTime) <= SplitBreakDifferential Then
                                Dim minMins As Integer = CInt((NextDay(0).StartTime - .ContainedSplits(.ContainedSplits.Count - 1).EndTime).TotalMinutes)

                                ' minMins starts as the gap to the next day's first split. Each
                                ' pass removes the last split and takes the gap that split had to
                                ' its predecessor, or 0 when none is left. Splits in one shift
                                ' were joined only across gaps within the differential, so with a
                                ' non-negative differential the loop goes on until the shift
                                ' itself is removed.
                                Do While minMins <= SplitBreakDifferential
                                    minMins = CInt(If(.ContainedSplits.Count < 2, 0, (.ContainedSplits(.ContainedSplits.Count - 1).StartTime - .ContainedSplits(.ContainedSplits.Count - 2).EndTime).TotalMinutes))
                                    .ContainedSplits.RemoveAt(.ContainedSplits.Count - 1)

                                    If .ContainedSplits.Count = 0 Then
                                        RetVal.RemoveAt(RetVal.Count - 1)
                                        Exit Do
                                    End If
                                Loop
                            End If
                        End With
                    End If
                End If
            End If

            Return RetVal
        End Function

        ''' <summary>
        ''' Folds every split into a single shift, whatever the gaps between them. The start stays
        ''' at the first split's start, so the list must be in start order; ProcessDays sorts before
        ''' filtering, and filtering keeps that order.
        ''' </summary>
        Public Function GetShiftDetailsFromEntireDay(ByVal CurrentDay As Core.APIIDList(Of Core.Timesheet.Split)) As ShiftList
            Dim RetVal As New ShiftList

            'If the roster day doesn't have an entry do nothing
            If CurrentDay.Count > 0 Then
                'For non exception break groups everything links together
                RetVal.Add(New ShiftStruct(CurrentDay(0)))

                For ctr As Integer = 1 To CurrentDay.Count - 1
                    ' Keeps the latest end seen, so a split nested inside an earlier one does not
                    ' pull the end back.
                    If CurrentDay(ctr).EndTime > RetVal(0).EntireShift.EndTime Then
                        RetVal(0).EntireShift.EndTime = CurrentDay(ctr).EndTime
                    End If

                    RetVal(0).AddMinutes(CurrentDay(ctr), False)
                Next
            End If

            Return RetVal
        End Function

#Region "Class ShiftList"
        ''' <summary>
        ''' Holds one day's shifts in build order; each query below scans them in that order.
        ''' </summary>
        <Serializable()>
        Public Class ShiftList
            Inherits List(Of ShiftStruct)

            Public Sub SortContainedSplits()
                Dim LastInd As Integer = Me.Count - 1
                Dim Ind As Integer = 0

                Do While Ind <= LastInd
                    Me(Ind).SortContainedSplits()
                    Ind += 1
                Loop
            End Sub

            Public Sub JoinContainedSplits(ByVal JoinDifferentDepartments As Boolean)
                Dim ShiftCtr As Integer = 0
                Dim LastInd As Integer = Me.Count - 1

                Do While ShiftCtr <= LastInd
                    Me(ShiftCtr).JoinContainedSplits(JoinDifferentDepartments)
                    ShiftCtr += 1
                Loop
            End Sub

            ''' <summary>
            ''' Returns the index of the first shift whose whole span covers StartTime..EndTime,
            ''' inclusive at both ends, or -1 when none does or the list is empty.
            ''' </summary>
            Public Function ShiftSpanning(ByVal StartTime As Date, ByVal EndTime As Date) As Integer
                Dim retVal As Integer = -1

                For ctr As Integer = 0 To Me.Count - 1
                    If Me(ctr).EntireShift.StartTime <= StartTime AndAlso Me(ctr).EntireShift.EndTime >= EndTime Then
                        retVal = ctr
                        Exit For
                    End If
                Next

                Return retVal
            End Function

            ''' <summary>
            ''' Adds each shift's Minutes for the given roles; minutes with an empty role are
            ''' counted whatever IncludeRoles holds.
            ''' </summary>
            Public Function TotalMinutes(ByVal IncludeRoles As List(Of String)) As Integer
                Dim retVal As Integer

                For ctr As Integer = 0 To Me.Count - 1
                    retVal += Me(ctr).Minutes(IncludeRoles)
                Next

                Return retVal
            End Function

            ''' <summary>
            ''' Returns the longest gap between consecutive contained splits inside any one shift
            ''' that exceeds the differential, or 0. It relies on the order set by
            ''' SortContainedSplits. Example with a differential of 30: 09:00-12:00 role A,
            ''' 12:10-13:00 role B, 13:10-17:00 role A. With B not worked, B is dropped, leaving a
            ''' 70-minute gap, so 70 is returned.
            ''' </summary>
            Public Function BrokenShiftBreakMinutes(ByVal SiteGarviDex As clGarviDexSettings, ByVal WorkedRoles As List(Of String), ByVal CheckRolesAreWorked As Boolean) As Integer
                Dim RetVal As Integer = 0

                For shiftCtr As Integer = 0 To Me.Count - 1
                    ' Removals are made on the list returned by Clone rather than on the shift's
                    ' ContainedSplits.
                    Dim arrContainedSplits As List(Of ContainedSplit) = Clone(Me(shiftCtr).ContainedSplits)

                    'Remove any contained splits that don't fall within the roles that were worked if required
                    If CheckRolesAreWorked Then
                        ' Walks backward so RemoveAt does not shift splits that are still to be
                        ' checked. Splits with an empty role are always kept.
                        For ctr As Integer = arrContainedSplits.Count - 1 To 0 Step -1
                            If arrContainedSplits(ctr).Role <> "" AndAlso Not WorkedRoles.Contains(arrContainedSplits(ctr).Role) Then
                                arrContainedSplits.RemoveAt(ctr)
                            End If
                        Next
                    End If

                    'Is the gap between the entries greater than the required gap?
                    For containedSplitCtr As Integer = 0 To arrContainedSplits.Count - 2
                        'Calculate the shift gap
                        Dim shiftGap As Integer = CInt(Math.Round((arrContainedSplits(containedSplitCtr + 1).StartTime - arrContainedSplits(containedSplitCtr).EndTime).TotalMinutes))

                        If shiftGap > SiteGarviDex.SplitBreakDifferential Then
                            'is this the longest break that we've found so far (and greater than the allowed break)
                            If shiftGap > RetVal Then
                                RetVal = shiftGap
                            End If
                        End If
                    Next
                Next

                Return RetVal
            End Function

            ''' <summary>
            ''' Measures the gap between each pair of neighbouring shifts instead of inside them.
            ''' The gap runs from the later shift's first qualifying split to the earlier shift's
            ''' last qualifying split. The longest gap above the differential is returned, and 0
            ''' when the list has fewer than two shifts. Example: one shift ends at 12:00 and the
            ''' next starts at 14:00, giving 120.
            ''' </summary>
            Public Function BrokenShiftBreakMinutes24Hour(ByVal SiteGarviDex As clGarviDexSettings, ByVal WorkedRoles As List(Of String), ByVal CheckRolesAreWorked As Boolean) As Integer
                Dim RetVal As Integer = 0
                Dim LastShiftInd As Integer = Me.Count - 2

                For ctr As Integer = 0 To LastShiftInd
                    Dim NextShiftStartedAt As Date? = Nothing
                    Dim LastShiftEndedAt As Date? = Nothing

                    'What roles did the next shift start at
                    For SplInd As Integer = 0 To Me(ctr + 1).ContainedSplits.Count - 1
                        ' A split qualifies when roles are not checked, its role is empty, or its
                        ' role was worked; a pair with no qualifying split on either side is
                        ' skipped.
                        If Not CheckRolesAreWorked OrElse Me(ctr + 1).ContainedSplits(SplInd).Role = "" OrElse WorkedRoles.Contains(Me(ctr + 1).ContainedSplits(SplInd).Role) Then
                            NextShiftStartedAt = Me(ctr + 1).ContainedSplits(SplInd).StartTime
                            Exit For
                        End If
                    Next

                    If NextShiftStartedAt.HasValue Then
                        'What roles did the last shift end at
                        For SplInd As Integer = Me(ctr).ContainedSplits.Count - 1 To 0 Step -1
                            If Not CheckRolesAreWorked OrElse Me(ctr).ContainedSplits(SplInd).Role = "" OrElse WorkedRoles.Contains(Me(ctr).ContainedSplits(SplInd).Role) Then
                                LastShiftEndedAt = Me(ctr).ContainedSplits(SplInd).EndTime
                                Exit For
                            End If
                        Next

                        If LastShiftEndedAt.HasValue Then
                            ' Rounded to whole minutes before comparing, as in
                            ' BrokenShiftBreakMinutes.
                            Dim BreakMins As Integer = CInt(Math.Round((NextShiftStartedAt.Value - LastShiftEndedAt.Value).TotalMinutes))

                            If BreakMins > SiteGarviDex.SplitBreakDifferential Then
                                'is this the longest break that we've found so far (and greater than the allowed break)
                                If BreakMins > RetVal Then
                                    RetVal = BreakMins
                                End If
                            End If
                        End If
                    End If
                Next

                Return RetVal
            End Function

        End Class
#End Region

#Region "Class Shift + Contained Split"
        <Serializable()>
        Public Class ShiftStruct
            ''' <summary>
            ''' A new Split that runs from the earliest joined start to the latest joined end; it is
            ''' not one of the input splits.
            ''' </summary>
            Public EntireShift As Core.Timesheet.Split
            ''' <summary>
            ''' Kept in time order while building, because previous-day splits are inserted at the
            ''' front.
            ''' </summary>
            Public ContainedSplits As List(Of ContainedSplit)

            ''' <summary>
            ''' One entry per distinct role, holding that role's summed minutes.
            ''' </summary>
            Private rawMinutes As List(Of RawMinute)

            ''' <summary>
            ''' A shift opened on its first split: the whole-shift span starts as a copy of that
            ''' split's times.
            ''' </summary>
            Public Sub New(ByVal Split As Core.Timesheet.Split)
                ContainedSplits = New List(Of ContainedSplit)
                EntireShift = New Core.Timesheet.Split
                EntireShift.StartTime = Split.StartTime
                EntireShift.EndTime = Split.EndTime
                rawMinutes = New List(Of RawMinute)
                ' Seeds ContainedSplits and rawMinutes with the opening split.
                AddMinutes(Split, False)
            End Sub

            ''' <summary>
            ''' Moves the span and every contained split back one calendar day; the minute totals
            ''' are left unchanged.
            ''' </summary>
            Public Sub MoveToPreviousDay()
                EntireShift.StartTime = EntireShift.StartTime.AddDays(-1)
                EntireShift.EndTime = EntireShift.EndTime.AddDays(-1)

                For ctr As Integer = 0 To ContainedSplits.Count - 1
                    With ContainedSplits(ctr)
                        .StartTime = .StartTime.AddDays(-1)
                        .EndTime = .EndTime.AddDays(-1)
                    End With
                Next
            End Sub

            Public Sub SortContainedSplits()
                ContainedSplits.Sort(Function(s1, s2) s1.StartTime.CompareTo(s2.StartTime))
            End Sub

            ''' <summary>
            ''' Walks backward and merges a split into its predecessor when it starts exactly at the
            ''' predecessor's end, has the same role and, unless JoinDifferentDepartments is set,
            ''' the same department. Removing at a higher index leaves lower ones in place, so
            ''' chains cascade: 08-10, 10-12 and 12-14 become 08-14. The list must be sorted first.
            ''' </summary>
            Public Sub JoinContainedSplits(ByVal JoinDifferentDepartments As Boolean)
                Dim LastContainedSplitInd As Integer = ContainedSplits.Count - 1

                'If we want to join differenting group types then make sure that the roles are the same as well
                Dim contSplInd As Integer = LastContainedSplitInd

                Do While contSplInd >= 1
                    If (JoinDifferentDepartments OrElse ContainedSplits(contSplInd).Department = ContainedSplits(contSplInd - 1).Department) AndAlso ContainedSplits(contSplInd).StartTime = ContainedSplits(contSplInd - 1).EndTime AndAlso ContainedSplits(contSplInd).Role = ContainedSplits(contSplInd - 1).Role Then
                        'Shift connects
                        ContainedSplits(contSplInd - 1).EndTime = ContainedSplits(contSplInd).EndTime

                        'We need to merge the cost centers together
                        AllowanceHelpers.AllowanceUtils.MergeInputs(ContainedSplits(contSplInd - 1).Opt, ContainedSplits(contSplInd).Opt)

                        ' An allowance list left empty after the merge is replaced by Nothing.
                        If ContainedSplits(contSplInd - 1).Opt IsNot Nothing AndAlso ContainedSplits(contSplInd - 1).Opt.Count = 0 Then
                            ContainedSplits(contSplInd - 1).Opt = Nothing
                        End If

                        ContainedSplits.RemoveAt(contSplInd)
                    End If

                    contSplInd -= 1
                Loop
            End Sub

            ''' <summary>
            ''' Return the number of minutes worked for the roles
            ''' </summary>
            ''' <param name="IncludeRoles">Which roles to worked to be included in total minuts</param>
            Default Public ReadOnly Property Minutes(ByVal IncludeRoles As List(Of String)) As Integer
                Get
                    ' This is the default property, so ShiftList reads it as
                    ' Me(ctr).Minutes(roles). Minutes with an empty role are always counted.
                    Dim retVal As Integer = 0

                    For ctr As Integer = 0 To rawMinutes.Count - 1
                        If rawMinutes(ctr).Role2 = "" OrElse IncludeRoles.Contains(rawMinutes(ctr).Role2) Then
                            retVal += rawMinutes(ctr).Minutes
                        End If
                    Next

                    Return retVal
                End Get
            End Property

            ''' <summary>
            ''' Return the total number of minutes worked in the shift
            ''' </summary>
            Public ReadOnly Property TotalMinutes As Integer
                Get
                    ' Sums every role, with no filtering.
                    Dim RetVal As Integer = 0

                    For ctr As Integer = 0 To rawMinutes.Count - 1
                        RetVal += rawMinutes(ctr).Minutes
                    Next

                    Return RetVal
                End Get
            End Property

            ''' <summary>
            ''' Return the 'Minutes' from the previous day that was added into this shift (Before midnight)
            ''' </summary>
            ''' <param name="IncludeRoles">Which roles to include?</param>
            ''' <returns>Minutes that were worked before midnight the previous day and added to this shift</returns>
            Public ReadOnly Property MinutesFromPreviousDay(ByVal IncludeRoles As List(Of String)) As Integer
                Get
                    ' Uses the same role filter as Minutes, applied to the share that came from
                    ' previous-day splits.
                    Dim RetVal As Integer = 0

                    For ctr As Integer = 0 To rawMinutes.Count - 1
                        If rawMinutes(ctr).Role2 = "" OrElse IncludeRoles.Contains(rawMinutes(ctr).Role2) Then
                            RetVal += rawMinutes(ctr).MinutesFromPreviousDay
                        End If
                    Next

                    Return RetVal
                End Get
            End Property

            ''' <summary>
            ''' Records a split as contained and adds its length in minutes to the total for its
            ''' role. When the split came from the previous day, it goes to the front and is also
            ''' counted as previous-day minutes.
            ''' </summary>
            Public Sub AddMinutes(ByVal Split As Core.Timesheet.Split, ByVal CameFromPreviousDay As Boolean)
                If CameFromPreviousDay Then
                    ' Previous-day splits arrive latest first, so inserting each one at index 0
                    ' leaves the list in time order.
                    ContainedSplits.Insert(0, New ContainedSplit(Split.StartTime, Split.EndTime, Split.Department, Split.Role, Split.Opt))
                Else
                    ContainedSplits.Add(New ContainedSplit(Split.StartTime, Split.EndTime, Split.Department, Split.Role, Split.Opt))
                End If

                For ctr As Integer = 0 To rawMinutes.Count - 1
                    ' Roles are compared with VB string equality, so Nothing and "" count as the
                    ' same role; at most one entry per role exists, hence Exit Sub.
                    If rawMinutes(ctr).Role2 = Split.Role Then
                        rawMinutes(ctr).Minutes += (Split.EndTime - Split.StartTime).TotalMinutes

                        If CameFromPreviousDay Then
                            rawMinutes(ctr).MinutesFromPreviousDay += (Split.EndTime - Split.StartTime).TotalMinutes
                        End If

                        Exit Sub
                    End If
                Next

                ' The first split of a role creates its entry.
                Dim NewRaw As New RawMinute(Split.Role, (Split.EndTime - Split.StartTime).TotalMinutes)
                If CameFromPreviousDay Then
                    NewRaw.MinutesFromPreviousDay = NewRaw.Minutes
                End If
                rawMinutes.Add(NewRaw)
            End Sub

        End Class

        ''' <summary>
        ''' Holds the per-role running total for one shift, split into all minutes and the part
        ''' taken from the previous day.
        ''' </summary>
        <Serializable()>
        Private Class RawMinute
            Public Role2 As String
            Public Minutes As Integer
            Public MinutesFromPreviousDay As Integer

            Public Sub New(ByVal Role As String, ByVal Minutes As Integer)
                Me.Role2 = Role
                Me.Minutes = Minutes
            End Sub
        End Class
#End Region

#Region "Class ContainedSplit"
        ''' <summary>
        ''' Holds a copy of one split's times, department, role and allowance inputs.
        ''' JoinContainedSplits and MoveToPreviousDay edit the times in place.
        ''' </summary>
        <Serializable()>
        Public Class ContainedSplit
            Public StartTime As Date
            Public EndTime As Date

            Public Department As String
            Public Role As String

            ''' <summary>
            ''' Stores the list object passed in, not a copy of it.
            ''' </summary>
            Public Opt As List(Of Core.OptAllowance.Input)

            Public Sub New(ByVal StartTime As Date, ByVal EndTime As Date, ByVal Department As String, ByVal Role As String, ByVal OptAllow As List(Of Core.OptAllowance.Input))
                Me.StartTime = StartTime
                Me.EndTime = EndTime

                Me.Department = Department
                Me.Role = Role

                Me.Opt = OptAllow
            End Sub

        End Class
#End Region

#Region "Daily Shift List Class"
        ''' <summary>
        ''' Builds the shifts for all 14 days of a row once. A second set, which leaves out the
        ''' roles excluded from exceptions, is built only when such roles are given.
        ''' </summary>
        <Serializable()>
        Public Class DailyShiftList
            ''' <summary>
            ''' Index n is StartDate plus n days; a day with no shift holds an empty ShiftList.
            ''' </summary>
            Public Days(13) As ShiftList
            ''' <summary>
            ''' Left as Nothing entries when no roles are excluded.
            ''' </summary>
            Public DaysExcludingExceptedRoles(13) As ShiftList
            Public UseDaysExcludingExceptedRolesForExceptions As Boolean 'to speed up processing, only populate Days List once, if the role is not excepted then no need to populate a second list

            ''' <summary>
            ''' Row is passed ByRef, and ProcessDays sorts its day splits in place.
            ''' </summary>
            Public Sub New(ByVal BusinessHours As clPeriod, ByVal SplitBreakDifferential As Integer, ByVal StartDate As Date, ByVal PayGroup As Core.PayGroup, ByRef Row As CollatedTimesheetRow, ByVal LastDayOfPreviousTimesheet As Core.APIIDList(Of Core.Timesheet.Split), ByVal JoinDifferentDepartments As Boolean, ByVal isWeekly As Boolean, ByVal RolesToExcludeFromExceptions As List(Of String))
                'Process days for all
                ProcessDays(Days, BusinessHours, SplitBreakDifferential, StartDate, PayGroup, Row, LastDayOfPreviousTimesheet, JoinDifferentDepartments, isWeekly, New List(Of String))

                'Process days now for for Exceptions only
                UseDaysExcludingExceptedRolesForExceptions = (RolesToExcludeFromExceptions.Count > 0)
                If UseDaysExcludingExceptedRolesForExceptions Then
                    ProcessDays(DaysExcludingExceptedRoles, BusinessHours, SplitBreakDifferential, StartDate, PayGroup, Row, LastDayOfPreviousTimesheet, JoinDifferentDepartments, isWeekly, RolesToExcludeFromExceptions)
                End If
            End Sub

            ''' <summary>
            ''' Rebuilds all 14 entries of the given array. The mode for each day depends on whether
            ''' business hours span at least 24 hours and whether the pay group uses 24-hour shifts.
            ''' </summary>
            Private Sub ProcessDays(ByRef ShiftListToUse() As ShiftList, ByVal BusinessHours As clPeriod, ByVal SplitBreakDifferential As Integer, ByVal StartDate As Date, ByVal PayGroup As Core.PayGroup, ByRef Row As CollatedTimesheetRow, ByVal LastDayOfPreviousTimesheet As Core.APIIDList(Of Core.Timesheet.Split), ByVal JoinDifferentDepartments As Boolean, ByVal isWeekly As Boolean, ByVal RolesToExcludeFromExceptions As List(Of String))
                'First make a day list for each of the 14 days
                For ctr As Integer = 0 To 13
                    ' Every day starts with an empty list, so days without a shift still yield a
                    ' list rather than Nothing.
                    ShiftListToUse(ctr) = New ShiftList
                Next

                'Start cycling through the days
                For ctr As Integer = 0 To 13
                    'Get the date for each Day
                    Dim CurDate As Date = StartDate.AddDays(ctr)

                    'Only process a day if there is an entry
                    If Row.Days(ctr).Shift IsNot Nothing Then
                        'Sort the Splits
                        Row.Days(ctr).Shift.Splits.Sort(Function(x, y) x.StartTime.CompareTo(y.StartTime))

                        'Get the sorted out splits for the next day
                        Dim NextDaySplitLst As New Core.APIIDList(Of Core.Timesheet.Split)
                        ' The next-day list stays empty on day 13 or when the next day has no
                        ' shift, and an empty list disables the trailing trim.
                        If ctr < 13 AndAlso Row.Days(ctr + 1).Shift IsNot Nothing Then
                            ' The fortnight bound of 13 is never met here because ctr < 13 already
                            ' holds. For a weekly row, days 6 and later get Nothing, which also
                            ' turns off the trim.
                            NextDaySplitLst = If(ctr >= If(isWeekly, 6, 13), Nothing, KillZeroLengthSplitsAndExcludedRoles(Row.Days(ctr + 1).Shift.Splits, RolesToExcludeFromExceptions))
                        End If

                        'Build the minutes for each day
                        Dim BusinessHrsStartTime As New Core.Time(BusinessHours.StartTime.Hour, BusinessHours.StartTime.Minute)
                        ' Only the hour and minute of the business hours are kept for the span
                        ' test.
                        Dim BusinessHrsEndTime As New Core.Time(BusinessHours.EndTime.Hour, BusinessHours.EndTime.Minute)

                        If GarviDexSettingsUtilsv2_0.modAPIGarviDexSettingsv2_0.BusinessHoursSpanAtLeast24Hours(BusinessHrsStartTime, BusinessHrsEndTime) AndAlso PayGroup.Shifts24Hr Then
                            ' Day 0 links back to the last day of the previous timesheet; when
                            ' that is Nothing, there is neither a backward join nor a trailing
                            ' trim.
                            If ctr = 0 Then
                                Dim LastDaySplitLst As Core.APIIDList(Of Core.Timesheet.Split) = If(LastDayOfPreviousTimesheet Is Nothing, Nothing, KillZeroLengthSplitsAndExcludedRoles(LastDayOfPreviousTimesheet, RolesToExcludeFromExceptions))

                                'Only one shift
                                ShiftListToUse(ctr) = GetShiftDetailsFromSplitDetails(BusinessHours, SplitBreakDifferential, CurDate, KillZeroLengthSplitsAndExcludedRoles(Row.Days(ctr).Shift.Splits, RolesToExcludeFromExceptions), LastDaySplitLst, NextDaySplitLst)
                            Else
                                ' This list is empty rather than Nothing when the previous day has
                                ' no shift, so no backward join happens but the trailing trim can
                                ' still run.
                                Dim PrevDaySplitLst As New Core.APIIDList(Of Core.Timesheet.Split)
                                If Row.Days(ctr - 1).Shift IsNot Nothing Then
                                    ' The previous day's splits are passed through
                                    ' KillZeroLengthSplitsAndExcludedRoles, like the other days.
                                    PrevDaySplitLst = KillZeroLengthSplitsAndExcludedRoles(Row.Days(ctr - 1).Shift.Splits, RolesToExcludeFromExceptions)
                                End If

                                ShiftListToUse(ctr) = GetShiftDetailsFromSplitDetails(BusinessHours, SplitBreakDifferential, CurDate, KillZeroLengthSplitsAndExcludedRoles(Row.Days(ctr).Shift.Splits, RolesToExcludeFromExceptions), PrevDaySplitLst, NextDaySplitLst)
                            End If
                        ElseIf PayGroup.Shifts24Hr Then
                            ' Passing Nothing as the previous day turns off both the join to the
                            ' previous day and the trim against the next day.
                            ShiftListToUse(ctr) = GetShiftDetailsFromSplitDetails(BusinessHours, SplitBreakDifferential, CurDate, KillZeroLengthSplitsAndExcludedRoles(Row.Days(ctr).Shift.Splits, RolesToExcludeFromExceptions), Nothing, NextDaySplitLst)
                        Else
                            ' Without 24-hour shifts, the whole day is one shift.
                            ShiftListToUse(ctr) = GetShiftDetailsFromEntireDay(KillZeroLengthSplitsAndExcludedRoles(Row.Days(ctr).Shift.Splits, RolesToExcludeFromExceptions))
                        End If

                        'Now sort out the splits
                        ShiftListToUse(ctr).SortContainedSplits()

                        'Add split breaks if required
                        ShiftListToUse(ctr).JoinContainedSplits(JoinDifferentDepartments)
                    End If
                Next
            End Sub

            ''' <summary>
            ''' Keeps each split with a non-zero length whose role is not excluded, in its original
            ''' order, adding the result of Clone for each.
            ''' </summary>
            Private Function KillZeroLengthSplitsAndExcludedRoles(ByVal splUse As Core.APIIDList(Of Core.Timesheet.Split), ByVal ExcludedRoles As List(Of String)) As Core.APIIDList(Of Core.Timesheet.Split)
                Dim RetVal As New Core.APIIDList(Of Core.Timesheet.Split)

                For ctr As Integer = 0 To splUse.Count - 1
                    If splUse(ctr).StartTime <> splUse(ctr).EndTime AndAlso Not ExcludedRoles.Contains(splUse(ctr).Role) Then
                        RetVal.Add(Clone(splUse(ctr)))
                    End If
                Next

                Return RetVal
            End Function
        End Class
#End Region

    End Module
End Namespace
