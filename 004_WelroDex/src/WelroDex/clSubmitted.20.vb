' Adds up a row's wage and minute figures over days 0 to 13 by calling the matching method on each
' entry of Days. It also gives clDay helpers that merge touching paid splits, find the longest
' unbroken run of minutes, and count or mark overtime. Most row totals round each day's figure to
' two decimals before adding it, while GetLocWage rounds only the final sum. The merge routines
' work on clones, so PaidSplits is left unchanged. They and MaxMinutesWithNoBreak compare only
' neighbouring entries, so they depend on the order that SortPaidSplits sets.
Namespace WelroDex
Partial Public Class clSubmitted
    Partial Class clRow 'Submitted values

        ''' <summary>
        ''' Holds a day's index together with its public-holiday, Saturday and Sunday flags, all set
        ''' once by the constructor.
        ''' </summary>
        Public Class DayDet
            Public DayIndex As Integer, IsPubHol As Boolean, IsSaturday As Boolean, IsSunday As Boolean

            Public Sub New(DayIndex As Integer, IsPubHol As Boolean, IsSaturday As Boolean, IsSunday As Boolean)
                Me.DayIndex = DayIndex
                Me.IsPubHol = IsPubHol
                Me.IsSaturday = IsSaturday
                Me.IsSunday = IsSunday
            End Sub
        End Class

        ''' <summary>
        ''' Sums Days(0) to Days(13), so Days must hold at least fourteen entries. Each day is
        ''' rounded to two decimals before it is added, so two days of 10.004 give 20.00 rather than
        ''' the 20.01 that rounding the raw total would give.
        ''' </summary>
        Public ReadOnly Property GetWage(IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clSubmitted.clColumn)) As Single
            Get
                Dim mWageTotal As Single = 0
                For i = 0 To 13
                    mWageTotal += Math.Round(Days(i).GetWage(IncludeDespiteHideInBudget, subColumns), 2)
                Next
                Return mWageTotal
            End Get
        End Property

        ''' <summary>
        ''' Returns the total wages for the Row for the specified column.
        ''' Cannot handle multiple rates per day because it processes each column
        ''' </summary>
        Public ReadOnly Property GetColumnWage(ColumnIndex As Integer, IncludeDespiteHideOnBudget As Boolean,
                                               subColumns As List(Of clSubmitted.clColumn),
                                               siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                               Optional DayIndex As Integer = -1, Optional Department As String = "") As Single
            Get
                Dim mWageTotal As Single = 0
                Dim mDayIndex As Integer = 0
                ' With DayIndex at -1 this walks all fourteen days. Otherwise the first pass
                ' replaces mDayIndex with DayIndex and the loop exits after one addition, so
                ' DayIndex 3 returns only the rounded wage of Days(3).
                While mDayIndex <= 13
                    If DayIndex <> -1 Then
                        mDayIndex = DayIndex
                    End If
                    mWageTotal += Math.Round(Days(mDayIndex).GetColumnWage(ColumnIndex, IncludeDespiteHideOnBudget, subColumns, siteCustomisedAward, Department), 2)
                    If DayIndex <> -1 Then Exit While
                    mDayIndex += 1
                End While
                Return mWageTotal
            End Get
        End Property

        ''' <summary>
        ''' Returns the total wages for the Row for the specified column.
        ''' Cannot handle multiple rates per day because it processes each column
        ''' </summary>
        Public ReadOnly Property GetColumnWage(ColumnIndex As Integer, IncludeDespiteHideOnBudget As Boolean,
                                               subColumns As List(Of clSubmitted.clColumn),
                                               siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                               Optional DayIndex As Integer = -1, Optional Departments As List(Of String) = Nothing) As Single
            Get
                ' Replaces Nothing with an empty list so that each day's call always receives a
                ' list object.
                If Departments Is Nothing Then Departments = New List(Of String)
                Dim mWageTotal As Single = 0
                Dim mDayIndex As Integer = 0
                While mDayIndex <= 13
                    If DayIndex <> -1 Then
                        mDayIndex = DayIndex
                    End If
                    mWageTotal += Math.Round(Days(mDayIndex).GetColumnWage(ColumnIndex, IncludeDespiteHideOnBudget, subColumns, siteCustomisedAward, Departments), 2)
                    If DayIndex <> -1 Then Exit While
                    mDayIndex += 1
                End While
                Return mWageTotal
            End Get
        End Property

        ''' <summary>The row's minutes in one column over the fortnight, every department.</summary>
        Public ReadOnly Property TotalColumnMinutes(ColumnIndex As Integer) As Single
            Get
                ' Passes an empty department and leaves the day index at its default of -1, which
                ' covers all fourteen days.
                Return TotalColumnMinutes(ColumnIndex, "")
            End Get
        End Property

        Public ReadOnly Property TotalColumnMinutes(ColumnIndex As Integer, Department As String, Optional DayIndex As Integer = -1) As Single
            Get
                Dim mTotalColumnMinutes As Single = 0
                Dim mDayIndex As Integer = 0
                ' Uses the same single-day or all-days loop as GetColumnWage, adding each day's
                ' split-column minutes after rounding them to two decimals.
                While mDayIndex <= 13
                    If DayIndex <> -1 Then
                        mDayIndex = DayIndex
                    End If
                    mTotalColumnMinutes += Math.Round(Days(mDayIndex).GetSplitColumnMinutes(ColumnIndex, Department), 2)
                    If DayIndex <> -1 Then Exit While
                    mDayIndex += 1
                End While
                Return mTotalColumnMinutes
            End Get
        End Property


        ''' <summary>
        ''' Adds the fourteen days' wages for one department, rounding each day before adding it, as
        ''' GetWage does.
        ''' </summary>
        Public ReadOnly Property GetDepartmentWage(Department As String, IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clSubmitted.clColumn)) As Single
            Get
                Dim mWageTotal As Single = 0
                For i = 0 To 13
                    mWageTotal += Math.Round(Days(i).GetDepartmentWage(Department, IncludeDespiteHideInBudget, subColumns), 2)
                Next
                Return mWageTotal
            End Get
        End Property

        ''' <summary>
        ''' Works like the single-department version but passes the whole department list to each
        ''' day.
        ''' </summary>
        Public ReadOnly Property GetDepartmentWage(Departments As List(Of String), IncludeDespiteHideInBudget As Boolean, subColumns As List(Of clSubmitted.clColumn)) As Single
            Get
                Dim mWageTotal As Single = 0
                For i = 0 To 13
                    mWageTotal += Math.Round(Days(i).GetDepartmentWage(Departments, IncludeDespiteHideInBudget, subColumns), 2)
                Next
                Return mWageTotal
            End Get
        End Property

        Public ReadOnly Property GetLocWage(ReallocatedFromSiteName As String, Department As String, ColumnIndex As Integer, IncludeDespiteHideInBudget As Boolean,
                                            subColumns As List(Of clSubmitted.clColumn),
                                            siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
            Get
                Dim mWageTotal As Single = 0
                ' The day figures are added unrounded and only the sum is rounded, so this total
                ' can differ by a cent from adding per-day rounded values.
                For i = 0 To 13
                    mWageTotal += Days(i).GetLocWage(ReallocatedFromSiteName, Department, ColumnIndex, IncludeDespiteHideInBudget, subColumns, siteCustomisedAward)
                Next
                Return Math.Round(mWageTotal, 2)
            End Get
        End Property

    End Class

    <Serializable()>
    Partial Public Class clDay
        Public PaidSplits As List(Of clPaidSplit) 'Just in a list, includes wastage in one entry

        ''' <summary>
        ''' PaidSplits starts as an empty list, so Count and the loops in this class work on a newly
        ''' built day.
        ''' </summary>
        Public Sub New()
            PaidSplits = New List(Of clPaidSplit)
        End Sub

        Public Overrides Function ToString() As String
            ' Joins the split count with message text 1036150 from the string table.
            Return PaidSplits.Count.ToString & StringTable.StringTable.GetMessageText(1036150)
        End Function

        ''' <summary>
        ''' Clones every split so that later edits to spans and columns leave PaidSplits unchanged.
        ''' It then walks backwards, merging split i into split i-1 when i starts exactly where i-1
        ''' ends and their department, role type and allowance name match. Walking backwards lets a
        ''' chain collapse: with 9:00-10:00, 10:00-11:00 and 11:00-12:00, i=2 first makes
        ''' 10:00-12:00, then i=1 makes 9:00-12:00.
        ''' </summary>
        Public Function GetMergedSplits(Columns As List(Of clColumn)) As List(Of clPaidSplit)
            Dim mMergedSplits As New List(Of clPaidSplit)

            For i = 0 To PaidSplits.Count - 1
                mMergedSplits.Add(Clone(PaidSplits(i)))
            Next

            For i = mMergedSplits.Count - 1 To 1 Step -1
                If mMergedSplits(i).Span.StartTime = mMergedSplits(i - 1).Span.EndTime AndAlso mMergedSplits(i).Department = mMergedSplits(i - 1).Department AndAlso mMergedSplits(i).RoleType = mMergedSplits(i - 1).RoleType AndAlso mMergedSplits(i).AllowanceName = mMergedSplits(i - 1).AllowanceName Then
                    ' Builds a new clTime from the later end time rather than keeping a reference
                    ' to the object of the split about to be removed.
                    mMergedSplits(i - 1).Span.EndTime = New clTime(mMergedSplits(i).Span.EndTime)
                    For j = 0 To Columns.Count - 1
                        ' Only manual columns carry minutes outside the span. Both splits are
                        ' padded with empty columns so index j exists before the minutes are
                        ' added. Nothing is added when neither split has any columns.
                        If Columns(j).IsManual AndAlso (mMergedSplits(i - 1).rawTSColumns.Count > 0 OrElse mMergedSplits(i).rawTSColumns.Count > 0) Then
                            While j >= mMergedSplits(i - 1).rawTSColumns.Count
                                mMergedSplits(i - 1).rawTSColumns.Add(New clTSCol)
                            End While
                            While j >= mMergedSplits(i).rawTSColumns.Count
                                mMergedSplits(i).rawTSColumns.Add(New clTSCol)
                            End While
                            mMergedSplits(i - 1).rawTSColumns(j).rawMinsNoSpan += mMergedSplits(i).rawTSColumns(j).rawMinsNoSpan
                        End If
                    Next

                    ' Removing index i is safe here because the loop descends, so entries still to
                    ' be visited keep their positions.
                    mMergedSplits.RemoveAt(i)
                End If
            Next

            Return mMergedSplits
        End Function
        ''' <summary>
        ''' Keeps only splits whose ReallocatedFrom equals SiteName. Its merge test leaves out
        ''' AllowanceName, so touching splits with different allowances merge and keep the earlier
        ''' split's allowance.
        ''' </summary>
        Public Function GetMergedSplitsAtSite(SiteName As String, Columns As List(Of clColumn)) As List(Of clPaidSplit)
            Dim mMergedSplits As New List(Of clPaidSplit)

            For i = 0 To PaidSplits.Count - 1
                If PaidSplits(i).ReallocatedFrom = SiteName Then
                    mMergedSplits.Add(Clone(PaidSplits(i)))
                End If
            Next

            For i = mMergedSplits.Count - 1 To 1 Step -1
                If mMergedSplits(i).Span.StartTime = mMergedSplits(i - 1).Span.EndTime AndAlso mMergedSplits(i).Department = mMergedSplits(i - 1).Department AndAlso mMergedSplits(i).RoleType = mMergedSplits(i - 1).RoleType Then
                    mMergedSplits(i - 1).Span.EndTime = New clTime(mMergedSplits(i).Span.EndTime)
                    For j = 0 To Columns.Count - 1
                        If Columns(j).IsManual AndAlso (mMergedSplits(i - 1).rawTSColumns.Count > 0 OrElse mMergedSplits(i).rawTSColumns.Count > 0) Then
                            While j >= mMergedSplits(i - 1).rawTSColumns.Count
                                mMergedSplits(i - 1).rawTSColumns.Add(New clTSCol)
                            End While
                            While j >= mMergedSplits(i).rawTSColumns.Count
                                mMergedSplits(i).rawTSColumns.Add(New clTSCol)
                            End While
                            mMergedSplits(i - 1).rawTSColumns(j).rawMinsNoSpan += mMergedSplits(i).rawTSColumns(j).rawMinsNoSpan
                        End If
                    Next

                    mMergedSplits.RemoveAt(i)
                End If
            Next

            Return mMergedSplits
        End Function

        ''' <summary>
        ''' An empty Departments list keeps every split, and a non-empty one keeps only splits in
        ''' the listed departments. Departments must not be Nothing because Count is read at once.
        ''' Merging follows the same rules as the unfiltered overload.
        ''' </summary>
        Public Function GetMergedSplits(Columns As List(Of clColumn), Departments As List(Of String)) As List(Of clPaidSplit)
            Dim mMergedSplits As New List(Of clPaidSplit)

            For i = 0 To PaidSplits.Count - 1
                If Departments.Count = 0 OrElse Departments.Contains(PaidSplits(i).Department) Then
                    mMergedSplits.Add(Clone(PaidSplits(i)))
                End If
            Next

            For i = mMergedSplits.Count - 1 To 1 Step -1
                If mMergedSplits(i).Span.StartTime = mMergedSplits(i - 1).Span.EndTime AndAlso mMergedSplits(i).Department = mMergedSplits(i - 1).Department AndAlso mMergedSplits(i).RoleType = mMergedSplits(i - 1).RoleType AndAlso mMergedSplits(i).AllowanceName = mMergedSplits(i - 1).AllowanceName Then
                    mMergedSplits(i - 1).Span.EndTime = New clTime(mMergedSplits(i).Span.EndTime)
                    For j = 0 To Columns.Count - 1
                        If Columns(j).IsManual AndAlso (mMergedSplits(i - 1).rawTSColumns.Count > 0 OrElse mMergedSplits(i).rawTSColumns.Count > 0) Then
                            While j >= mMergedSplits(i - 1).rawTSColumns.Count
                                mMergedSplits(i - 1).rawTSColumns.Add(New clTSCol)
                            End While
                            While j >= mMergedSplits(i).rawTSColumns.Count
                                mMergedSplits(i).rawTSColumns.Add(New clTSCol)
                            End While
                            mMergedSplits(i - 1).rawTSColumns(j).rawMinsNoSpan += mMergedSplits(i).rawTSColumns(j).rawMinsNoSpan
                        End If
                    Next

                    mMergedSplits.RemoveAt(i)
                End If
            Next

            Return mMergedSplits
        End Function


        ''' <summary>
        ''' Sorts PaidSplits in place with PaidSplitStartComparer. The merge and run routines
        ''' compare neighbours, so splits that touch merge or join a run only when they sit next to
        ''' each other in the list.
        ''' </summary>
        Public Sub SortPaidSplits()
            PaidSplits.Sort(New PaidSplitStartComparer())
        End Sub

        ''' <summary>
        ''' Sums one column's minutes over the splits whose department is empty. mraw is a new zero
        ''' local for each split that is passed to rawGetMinutes, and it is not read afterwards.
        ''' </summary>
        Public Function GetSplitColumnMinutesWithNoDepartment(ColIndex As Integer) As Single
            Dim mSplitColumnMinutesWithNoDepartment As Single = 0
            For Split As Integer = 0 To PaidSplits.Count - 1
                If PaidSplits(Split).Department = "" Then
                    Dim mraw As Single = 0
                    mSplitColumnMinutesWithNoDepartment += PaidSplits(Split).SplitColumnMinutes(ColIndex).rawGetMinutes(mraw)
                End If
            Next


            Return mSplitColumnMinutesWithNoDepartment
        End Function

        ''' <summary>
        ''' Goes through the Paid Splits and returns the maximum minutes for merged splits where the next split starts where the previous split has ended
        ''' </summary>
        ''' <param name="RolesToInclude">List of roles to work out basic hours for. Blank list for all roles</param>
        Default Public ReadOnly Property MaxMinutesWithNoBreak(RolesToInclude As List(Of String)) As Long
            Get
                ' A single split returns its span minutes when it is included. An excluded single
                ' split and an empty list both fall through to return 0.
                If PaidSplits.Count = 1 Then
                    If PaidSplits(0).RoleType = "" OrElse RolesToInclude.Count = 0 OrElse RolesToInclude.Contains(PaidSplits(0).RoleType) Then
                        Return PaidSplits(0).Span.Minutes
                    End If
                ElseIf PaidSplits.Count > 1 Then
                    Dim TotalMax As Long = 0
                    Dim RunningTotal As Long = 0
                    ' Seeding with the first split's start lets an included split 0 begin the run
                    ' by addition. If split 0 is excluded, the first included split takes the
                    ' reset branch and the result is the same.
                    Dim lastEndTime As clTime = PaidSplits(0).Span.StartTime

                    For i = 0 To PaidSplits.Count - 1
                        Dim mSplit As clPaidSplit = PaidSplits(i)
                        ' A split with no role always counts; others count when their role is
                        ' listed or the list is empty.
                        If mSplit.RoleType = "" OrElse RolesToInclude.Count = 0 OrElse RolesToInclude.Contains(mSplit.RoleType) Then
                            ' An excluded split does not update lastEndTime, so it breaks the run.
                            ' For example, included 8:00-10:00, excluded 10:00-11:00 and included
                            ' 11:00-12:00 give 120, not 240.
                            If mSplit.Span.StartTime = lastEndTime Then
                                RunningTotal += mSplit.Span.Minutes
                            Else
                                If RunningTotal > TotalMax Then TotalMax = RunningTotal
                                RunningTotal = mSplit.Span.Minutes
                            End If
                            ' Checking after every step records the last run, which the loop would
                            ' otherwise never compare. For 8:00-10:00, 10:00-12:00 and 13:00-14:00
                            ' the result is 240.
                            If RunningTotal > TotalMax Then TotalMax = RunningTotal
                            lastEndTime = mSplit.Span.EndTime
                        End If
                    Next

                    Return TotalMax
                End If

                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Returns the overtime minutes counted, and sets IsOT or splits shifts only when
        ''' ActuallyDoMarking is True, so False gives a count without changes. Splits that
        ''' ProcessSplitAccordingToPHRule rejects are skipped. Without wrapping, whole splits count.
        ''' With wrapping, either the part before clTime 1440 or only the part from 1440 counts,
        ''' chosen by ProcessNextDayPortionOnly.
        ''' </summary>
        Public Function MarkAllSplitsOT(ActuallyDoMarking As Boolean, SplitsToProcess As modEnums.enmBreakdownFlag,
                                        Split24HrWrapOntoNextDay As Boolean, ProcessNextDayPortionOnly As Boolean) As Integer
            Dim mCount As Integer = 0

            For i = 0 To PaidSplits.Count - 1
                If Not ProcessSplitAccordingToPHRule(PaidSplits(i).IsPH, SplitsToProcess) Then Continue For

                If Not Split24HrWrapOntoNextDay Then
                    If ActuallyDoMarking Then
                        PaidSplits(i).IsOT = True
                    End If
                    mCount += PaidSplits(i).Span.Minutes
                ElseIf Not ProcessNextDayPortionOnly Then
                    ' A split that starts at or after 1440 belongs to the next day, so it is
                    ' neither counted nor marked in this mode.
                    If PaidSplits(i).Span.StartTime >= New clTime(1440) Then Continue For

                    If PaidSplits(i).Span.EndTime > New clTime(1440) Then 'Split shift wraps over Midnight, only the portion on this day is processed
                        '2880 = midnight on the following day
                        Dim mWorkedOnNextDay As Integer = MarkOffRta(PaidSplits(i).Span, New clPeriod(New clTime(1440), New clTime(2880))).Minutes
                        ' The MarkOffRta result against 1440 to 2880 is taken as the next-day
                        ' minutes. For a 1320-1560 split of 240 minutes, a next-day figure of 120
                        ' leaves 120 counted here. If that figure is 0, the split adds nothing and
                        ' is left unmarked.
                        If mWorkedOnNextDay > 0 Then
                            Dim mWorkedOnThisDay As Integer = PaidSplits(i).Span.Minutes - mWorkedOnNextDay
                            mCount += mWorkedOnThisDay
                            If ActuallyDoMarking Then
                                SplitShiftIntoOvertime(i, PaidSplits(i).Span.StartTime, mWorkedOnThisDay)
                            End If
                        End If
                    Else
                        If ActuallyDoMarking Then
                            PaidSplits(i).IsOT = True
                        End If
                        mCount += PaidSplits(i).Span.Minutes
                    End If
                Else
                    ' In this mode, splits wholly at or after 1440 count in full. Wrapping splits
                    ' count only their after-midnight part, and splits ending by 1440 add nothing.
                    If PaidSplits(i).Span.StartTime >= New clTime(1440) Then
                        If ActuallyDoMarking Then
                            PaidSplits(i).IsOT = True
                        End If
                        mCount += PaidSplits(i).Span.Minutes
                    ElseIf PaidSplits(i).Span.EndTime > New clTime(1440) Then 'Split shift wraps over Midnight, only the portion on the next day is processed
                        '2880 = midnight on the following day
                        Dim mWorkedOnNextDay As Integer = MarkOffRta(PaidSplits(i).Span, New clPeriod(New clTime(1440), New clTime(2880))).Minutes
                        If mWorkedOnNextDay > 0 Then
                            mCount += mWorkedOnNextDay
                            If ActuallyDoMarking Then
                                ' The next-day part starts at EndTime minus its minutes, so the
                                ' 1320-1560 split with 120 next-day minutes is split from 1440 for
                                ' 120 minutes.
                                SplitShiftIntoOvertime(i, PaidSplits(i).Span.EndTime - mWorkedOnNextDay, mWorkedOnNextDay)
                            End If
                        End If
                    End If
                End If
            Next

            Return mCount
        End Function

        ''' <summary>
        ''' Passes both values unchanged to AvailabilityForm.IsTimeGreaterThan and returns its
        ''' answer.
        ''' </summary>
        Friend Shared Function IsTimeGreaterThan(ByVal first As Object, ByVal second As Object) As Boolean
            Return Global.Availability.Dialogs.AvailabilityForm.IsTimeGreaterThan(first, second)
        End Function

        ''' <summary>
        ''' Passes the time and minutes to RosterStripAPIv1_0.SubtractMinutesFromTime and returns
        ''' its result.
        ''' </summary>
        Friend Shared Function SubtractMinutesFromTime(ByVal a As Object, ByVal Minutes As Integer) As Object
            Return Global.WelroDex.RosterStripAPIv1_0.SubtractMinutesFromTime(a, Minutes)
        End Function
    End Class

End Class


End Namespace
