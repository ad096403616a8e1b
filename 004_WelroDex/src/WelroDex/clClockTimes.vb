' Holds one week of staff clock records: seven clDay objects, each with a clEntries list of
' per-staff clEntry records whose ClockTimes lists hold clClock punches. Punches are appended
' through clDay.ClockStaffMember and read back with LatestClockTime, IsClockedIn and the clEntry
' counters, some of which infer in/out state from position parity in the list rather than from the
' IsClockIn flags. MergeClockTimes folds another week into this one day by day, then sorts and
' re-flags the merged lists. When the settings ask for it, it then uses NextClockOutTime to copy
' department and role from each clock-out back onto its clock-in.
Imports _comodMain
Imports ObsaTo

Namespace WelroDex
<Serializable()> Public Class clClockTimes
    Public Const CLOCKFILE_DATE_FORMAT As String = "yyyy-MM-dd"
    Public Const CLOCKFILE_EXTENSION As String = "clk"

    Public SoftwareVersion As String

    <Serializable()> Public Class clDay
        Public Entries As clEntries

        Public Sub New()
            Entries = New clEntries
        End Sub

        ''' <summary>
        ''' Looks only at the last punch of each entry, not the largest, so it relies on lists being
        ''' in time order. Ties keep the earlier entry because the test is strict. With no entries,
        ''' or none later than clTime(0), it returns clTime(0) and sets outStaffCode to "".
        ''' </summary>
        Function LatestClockTime(ByRef outStaffCode As String) As clTime
            outStaffCode = ""
            LatestClockTime = New clTime(0)
            For x As Integer = 0 To Entries.Count - 1
                Dim ClockList As List(Of clClock) = Entries.Item(x).ClockTimes
                If ClockList.Count > 0 Then
                    If ClockList.Item(ClockList.Count - 1).Time > LatestClockTime Then
                        LatestClockTime = New clTime(ClockList.Item(ClockList.Count - 1).Time)
                        outStaffCode = Entries(x).StaffCode
                    End If
                End If
            Next
        End Function 'LatestClockTime


        ''' <summary>
        ''' An unknown staff code counts as not clocked in. Otherwise the answer comes from the
        ''' entry's default ClockedIn property, which works from punch counts and the settings
        ''' cutoff.
        ''' </summary>
        Function IsClockedIn(ByVal lsUse As clGarviDexSettings, ByVal StaffCode As String) As Boolean
            Dim x As Integer
            Dim theEntry As clEntry

            x = Entries.IndexOf(StaffCode)
            If x = -1 Then
                Return False
            Else
                theEntry = Entries.Item(x)
                Return theEntry.ClockedIn(lsUse)
            End If
        End Function

        ''' <summary>
        ''' Finds or creates the staff member's entry and appends one punch at the end of the list
        ''' without sorting. The seven arguments pick the role-taking clClock constructor, so
        ''' ClockOnDept becomes Department, IsAdded is False and OptAllow is Nothing.
        ''' </summary>
        Sub ClockStaffMember(ByVal StaffCode As String, ByVal ClockTime As clTime, ByVal IsClockIn As Boolean, ByVal LocID As Integer, Optional ByVal SelectedRole As String = "", Optional ClockOnDept As String = "")
            Dim oAll As List(Of ObsaTo.Core.OptAllowance.Input) = Nothing
            Dim iEntry As Integer
            Dim theEntry As clEntry

            iEntry = Entries.IndexOf(StaffCode)
            If iEntry <> -1 Then
                theEntry = Entries.Item(iEntry)
            Else
                theEntry = Entries.Add(StaffCode)
            End If

            theEntry.ClockTimes.Add(New clClock(ClockTime, ClockOnDept, IsClockIn, False, LocID, SelectedRole, oAll))
        End Sub
    End Class

    <Serializable()> Public Class clEntries
        Inherits List(Of clEntry)
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Linear search that returns the first entry whose StaffCode matches exactly, or -1.
        ''' Callers use it to avoid adding duplicates, because Add itself does not check.
        ''' </summary>
        Overloads Function IndexOf(ByVal StaffCode As String) As Integer
            Dim lVal As Integer = Me.Count - 1
            Dim liVal As Integer

            For liVal = 0 To lVal
                If Me.Item(liVal).StaffCode = StaffCode Then
                    Return liVal
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Always appends a new entry, even if the staff code already exists, and returns it so the
        ''' caller can add punches.
        ''' </summary>
        Overloads Function Add(ByVal StaffCode As String) As clEntry
            Dim theEntry As New clEntry
            theEntry.StaffCode = StaffCode
            MyBase.Add(theEntry)
            Return theEntry
        End Function

    End Class

    <Serializable()> Public Class clEntry
        Public StaffCode As String
        Public ClockTimes As List(Of clClock)
        Public OptAllow As List(Of Core.OptAllowance.Input)

        Public Sub New()
            ClockTimes = New List(Of clClock)
            OptAllow = Nothing
        End Sub

        ''' <summary>
        ''' Counts the grid columns needed when columns alternate IN, OUT, IN, and so on. A punch
        ''' whose flag does not match its slot skips one column. For example, Out then In: the Out
        ''' lands in an IN slot, so iCnt becomes 1 and then 2. The In then fits slot 2, so the
        ''' result is 3.
        ''' </summary>
        Function NumClockTimeColsStartingWithIN() As Integer
            Dim iCnt As Integer = 0
            Dim x As Integer
            Dim ShouldBeIn As Boolean

            For x = 0 To ClockTimes.Count - 1
                ShouldBeIn = (iCnt Mod 2 = 0)
                If ClockTimes.Item(x).IsClockIn <> ShouldBeIn Then
                    iCnt += 1
                End If
                iCnt += 1
            Next
            Return iCnt
        End Function

        ''' <summary>
        ''' Counts punches strictly earlier than BeforeTime. An empty Department counts all
        ''' departments, and a Nothing list gives 0.
        ''' </summary>
        Function ClockTimesBefore(ByVal BeforeTime As clTime, ByVal Department As String) As Integer
            Dim x As Integer
            Dim cnt As Integer = 0
            If ClockTimes Is Nothing Then Return 0
            For x = 0 To ClockTimes.Count - 1
                If Department = "" OrElse ClockTimes(x).Department = Department Then
                    If ClockTimes.Item(x).Time < BeforeTime Then
                        cnt += 1
                    End If
                End If
            Next
            Return cnt
        End Function

        ''' <summary>
        ''' List.Sort is not stable, so punches with equal times may swap order.
        ''' </summary>
        Sub SortClockTimes()
            ClockTimes.Sort(New TimeSorter)
        End Sub

        ''' <summary>
        ''' Treats index 0 as a clock-in and each later odd/even pair as out then back in, summing
        ''' the gaps. With 4 punches it adds only Time(2) minus Time(1). With 5 it also adds Time(4)
        ''' minus Time(3). A trailing unpaired punch is ignored.
        ''' </summary>
        Function TotalBreakMinutes() As Integer
            Dim x As Integer
            Dim Val As Integer = 0
            For x = 1 To ClockTimes.Count - 1 Step 2
                If x + 1 < ClockTimes.Count Then
                    Val += ClockTimes(x + 1).Time - ClockTimes(x).Time
                End If
            Next
            Return Val
        End Function

        <Serializable()> Private Class TimeSorter
            Implements IComparer(Of clClock)

            Public Function Compare(ByVal x As clClock, ByVal y As clClock) As Integer Implements System.Collections.Generic.IComparer(Of WelroDex.clClockTimes.clClock).Compare
                If x.Time = y.Time Then
                    Return 0
                ElseIf x.Time > y.Time Then
                    Return 1
                Else
                    Return -1
                End If
            End Function
        End Class

        ''' <summary>
        ''' Ignores the IsClockIn flags. The result is True when the number of punches at or after
        ''' the cutoff is odd; if every punch is before the cutoff, it is True when the total count
        ''' is even. Example: 3 punches with 1 before the cutoff gives cti 1, which is odd, and 3
        ''' Mod 2 is not 0, so False. With none before the cutoff, it gives True.
        ''' </summary>
        Default ReadOnly Property ClockedIn(ByVal lsUse As clGarviDexSettings) As Boolean
            Get
                If ClockTimes.Count <= 0 Then Return False
                Dim cti As Integer = ClockTimesBefore(lsUse.BusinessHours.ClockBeforeThisTimeIsClockOff, "")

                If cti = ClockTimes.Count Then
                    Return ClockTimes.Count Mod 2 = 0
                ElseIf cti Mod 2 = 1 Then
                    Return ClockTimes.Count Mod 2 = 0
                Else
                    Return ClockTimes.Count Mod 2 = 1
                End If
            End Get
        End Property

    End Class

    <Serializable()> Public Class clClock
        Implements IComparable
        Public Time As clTime
        Public Department As String
        Public IsClockIn As Boolean
        Public IsAdded As Boolean
        Public LocID As Integer
        Public IsMobile As Boolean
        Public IsMobileManual As Boolean
        Public GPSx As Single
        Public GPSy As Single
        Public MobileTimeDiffMins As Integer
        Public ClockedIntoRole As String = ""
        Public MobileManualLocation As String = ""
        Public OptAllow As List(Of Core.OptAllowance.Input) = Nothing

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The IsModified argument is stored in IsAdded in this and the other constructors.
        ''' </summary>
        Sub New(ByVal Time As clTime, ByVal Department As String, ByVal IsClockIn As Boolean, ByVal IsModified As Boolean, ByVal LocID As Integer, ByVal OptAllow As List(Of ObsaTo.Core.OptAllowance.Input))
            Me.Time = Time
            Me.Department = Department
            Me.IsClockIn = IsClockIn
            Me.IsAdded = IsModified
            Me.LocID = LocID
            Me.ClockedIntoRole = ""
            Me.OptAllow = OptAllow
        End Sub

        ''' <summary>
        ''' Unlike the other overloads, Location comes third and is stored in MobileManualLocation.
        ''' </summary>
        Sub New(ByVal Time As clTime, ByVal Department As String, ByVal Location As String, ByVal IsClockIn As Boolean, ByVal IsModified As Boolean, ByVal LocID As Integer, ByVal optAllow As List(Of ObsaTo.Core.OptAllowance.Input))
            Me.Time = Time
            Me.Department = Department
            Me.IsClockIn = IsClockIn
            Me.IsAdded = IsModified
            Me.LocID = LocID
            Me.MobileManualLocation = Location
            Me.ClockedIntoRole = ""
            Me.OptAllow = optAllow
        End Sub

        Sub New(ByVal Time As clTime, ByVal Department As String, ByVal IsClockIn As Boolean, ByVal IsModified As Boolean, LocID As Integer, ByVal ClockinRole As String, OptAllow As List(Of ObsaTo.Core.OptAllowance.Input))
            Me.Time = Time
            Me.Department = Department
            Me.IsClockIn = IsClockIn
            Me.IsAdded = IsModified
            Me.LocID = LocID
            Me.ClockedIntoRole = ClockinRole
            Me.OptAllow = OptAllow
        End Sub

        ''' <summary>
        ''' Reads obj.Time by late binding, so obj must expose a Time member that can be compared
        ''' with clTime.
        ''' </summary>
        Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            If Me.Time < obj.Time Then
                Return -1
            ElseIf Me.Time > obj.Time Then
                Return 1
            Else
                Return 0
            End If
        End Function
    End Class

    Public OptAllow As List(Of clOptAllowance)
    ''' <summary>
    ''' Always seven elements, indexes 0 to 6, created by the constructor. Every loop here assumes
    ''' exactly that range.
    ''' </summary>
    Public Days() As clDay
    Public WeekStartDate As Date
    Public Sub New()
        ReDim Days(6)
        Dim x As Integer
        For x = 0 To 6
            Days(x) = New clDay
        Next
    End Sub

    ''' <summary>
    ''' Overwrites Department on every punch of every entry on all seven days.
    ''' </summary>
    Public Sub AssignAllTimesToDepartment(ByVal Department As String)
        Dim iDay As Integer
        Dim x As Integer
        Dim y As Integer
        Dim LastClock As Integer
        Dim LastTime As Integer

        For iDay = 0 To 6
            LastClock = Days(iDay).Entries.Count - 1
            For x = 0 To LastClock
                LastTime = Days(iDay).Entries(x).ClockTimes.Count - 1
                For y = 0 To LastTime
                    Days(iDay).Entries(x).ClockTimes(y).Department = Department
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Overwrites LocID on every punch of every entry on all seven days, in the same way as
    ''' AssignAllTimesToDepartment.
    ''' </summary>
    Public Sub AssignAllTimesToLocID(LocID As Integer)
        Dim iDay As Integer
        Dim x As Integer
        Dim y As Integer
        Dim LastClock As Integer
        Dim LastTime As Integer


        iDay = 0
        Do While iDay <= 6
            LastClock = Days(iDay).Entries.Count - 1
            x = 0
            Do While x <= LastClock
                LastTime = Days(iDay).Entries(x).ClockTimes.Count - 1
                y = 0
                Do While y <= LastTime
                    Days(iDay).Entries(x).ClockTimes(y).LocID = LocID
                    y += 1
                Loop
                x += 1
            Loop
            iDay += 1
        Loop
    End Sub


    ''' <summary>
    ''' Merges per day and staff code. A known staff member gets ToMerge's punches appended, sorted
    ''' and re-flagged. An unknown one gets a copy of ToMerge's whole entry, which is left unsorted
    ''' and un-flagged. The optional second pass then runs over every entry, not just merged ones.
    ''' </summary>
    Public Sub MergeClockTimes(ByVal lsUse As clGarviDexSettings, ByVal ToMerge As clClockTimes)
        Dim iDay As Integer, iEntry As Integer
        Dim iTime As Integer
        Dim x As Integer
        Dim MyEntry As clEntry
        Dim IsClockIn As Boolean
        Dim TheidayEntries As clDay
        Dim itheidayentries As Integer
        Dim theDayEntry As clEntry
        Dim staffcode As String
        Dim midentry As Integer
        Dim iMergeTime As Integer
        Dim ClockOutTime As clClock
        Dim theClockTime As clClock
        For iDay = 0 To 6
            For iEntry = 0 To ToMerge.Days(iDay).Entries.Count - 1
                midentry = Days(iDay).Entries.IndexOf(ToMerge.Days(iDay).Entries(iEntry).StaffCode)

                If midentry <> -1 Then
                    For x = 0 To ToMerge.Days(iDay).Entries(iEntry).ClockTimes.Count - 1
                        ' Each punch goes through Clone before being added, so ToMerge's lists are
                        ' not appended directly.
                        Days(iDay).Entries(midentry).ClockTimes.Add(Clone(ToMerge.Days(iDay).Entries(iEntry).ClockTimes(x)))
                    Next
                    MyEntry = Days(iDay).Entries(midentry)
                    MyEntry.SortClockTimes()

                    'Smooth-ifying
                    If MyEntry.ClockTimes.Count > 0 Then
                        ' Keeps the first punch's flag and alternates after it. A gap above the
                        ' threshold, which is AssumeClockOffAfterHours times 60 or 14 times 60
                        ' when the setting is 0, forces a clock-in. Example: a gap of 900 with
                        ' threshold 840 forces a clock-in, and later punches alternate from that
                        ' one.
                        IsClockIn = MyEntry.ClockTimes.Item(0).IsClockIn
                        For iTime = 1 To MyEntry.ClockTimes.Count - 1
                            IsClockIn = Not IsClockIn
                            If MyEntry.ClockTimes(iTime).Time - MyEntry.ClockTimes(iTime - 1).Time > (If(lsUse.AssumeClockOffAfterHours = 0, 14, lsUse.AssumeClockOffAfterHours)) * 60 Then
                                IsClockIn = True
                            End If
                            MyEntry.ClockTimes(iTime).IsClockIn = IsClockIn
                        Next
                    End If
                    MyEntry = Nothing
                Else
                    ' A staff code that ToMerge holds twice on one day is added the first time and
                    ' then merged the second time, because IndexOf finds the new entry.
                    Days(iDay).Entries.Add(Clone(ToMerge.Days(iDay).Entries(iEntry)))
                End If
            Next
        Next

        ' Without this setting the merge ends here, and department and role stay as each punch
        ' recorded them.
        If Not lsUse.Custom.PromptAtClockOutForRoleOrDept Then Exit Sub

        For iDay = 0 To 6
            TheidayEntries = Days(iDay)
            For itheidayentries = 0 To TheidayEntries.Entries.Count - 1
                theDayEntry = TheidayEntries.Entries(itheidayentries)
                staffcode = theDayEntry.StaffCode
                For iMergeTime = 0 To theDayEntry.ClockTimes.Count - 1
                    theClockTime = theDayEntry.ClockTimes(iMergeTime)
                    ClockOutTime = Nothing
                    If theClockTime.IsClockIn Then
                        ' The search starts at the clock-in's own index, and that clock-in is
                        ' skipped because it is a clock-in. The found clock-out's Department and
                        ' ClockedIntoRole then overwrite the clock-in's.
                        ClockOutTime = NextClockOutTime(staffcode, iDay, iMergeTime, theClockTime)
                        If ClockOutTime IsNot Nothing Then
                            theClockTime.Department = ClockOutTime.Department
                            theClockTime.ClockedIntoRole = ClockOutTime.ClockedIntoRole
                        End If
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Scans days FromiDay to 6 for ForStaffCode, starting at index FromItime on the first day and
    ''' at index 0 on later days. On the first day it returns the first clock-out whose minutes
    ''' since midnight are not earlier than the clock-in's. On a later day the first time found
    ''' decides: a clock-out is returned, a clock-in gives Nothing. Nothing when none matches.
    ''' </summary>
    Public Function NextClockOutTime(ByVal ForStaffCode As String, ByVal FromiDay As Integer, ByVal FromItime As Integer, ByVal ClockInItem As clClock) As clClock
        Dim iDay As Integer
        Dim iEntry As Integer
        Dim iCount As Integer
        Dim theEntry As clEntry
        Dim iTime As Integer
        Dim theTime As clClock

        NextClockOutTime = Nothing
        For iDay = FromiDay To 6
            With Days(iDay)
                For iEntry = 0 To .Entries.Count - 1
                    theEntry = .Entries(iEntry)
                    If theEntry.StaffCode = ForStaffCode Then

                        iCount = theEntry.ClockTimes.Count - 1
                        ' Clock-ins on the starting day are passed over, and a FromItime past the
                        ' end simply yields no iterations. Every entry with a matching code is
                        ' scanned, and the first match found wins.
                        For iTime = If(iDay = FromiDay, FromItime, 0) To iCount

                            theTime = theEntry.ClockTimes.Item(iTime)

                            If theTime.IsClockIn Then
                                If iDay > FromiDay Then Return Nothing
                                Continue For
                            End If

                            ' Comparing minutes since midnight on the starting day skips
                            ' clock-outs that read earlier than the clock-in. On a later day any
                            ' clock-out is accepted. For example, an in at 22:00 on day 2 pairs
                            ' with an out at 06:00 on day 3.
                            If iDay > FromiDay OrElse theTime.Time.MinutesSinceMidnight >= ClockInItem.Time.MinutesSinceMidnight Then
                                Return theTime
                            Else
                                Continue For
                            End If

                        Next iTime

                    End If
                Next

            End With
        Next iDay
    End Function

End Class
End Namespace
