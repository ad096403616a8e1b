Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex
Partial Public Class clClockByStaff
    Inherits List(Of clClockByStaff.Entry)

    ''' <summary>
    ''' Week 1 fills Days 0 to 6 and week 2 fills Days 7 to 13. When Week2 is Nothing, only the
    ''' first seven days get times.
    ''' </summary>
    Sub Fill(ByVal stfUse As clStaff, ByVal Week1 As clClockTimes, ByVal Week2 As clClockTimes)

        '======================================================================================================
        '[Adds the data from Week 1 and 2 to the StaffByClock object]
        '------------------------------------------------------------------------------------------------------
        'Week1() holds the first week of fortnite data for all staff
        'Week2() holds the second week of fortnite data for all staff
        '======================================================================================================

        'Work through the week comparing each clock entry and adding it to this object.
        Dim TempEntry As clClockByStaff.Entry
        Dim intMyCounter As Integer
        Dim intClocksCounter As Integer
        Dim intMaxClocks As Integer
        Dim intSearchCounter As Integer
        Dim thisClock As clClockTimes.clEntry
        Dim TempEntry2 As clClockByStaff.Entry
        Dim TempTime As clClockByStaff.Entry.timeEntry
        For intMyCounter = 0 To 6
            intMaxClocks = Week1.Days(intMyCounter).Entries.Count - 1
            For intSearchCounter = 0 To intMaxClocks
                thisClock = Week1.Days(intMyCounter).Entries(intSearchCounter)
                ' The same AddIfNew lookup is used for both weeks, so a person clocked in both
                ' weeks gets one entry holding all 14 days.
                TempEntry = AddIfNew(thisClock.StaffCode)

                'We need to go through each of these clock times and add them to each of the days for this member of staff
                For intClocksCounter = 0 To thisClock.ClockTimes.Count - 1

                    TempTime = New clClockByStaff.Entry.timeEntry
                    TempTime.ClockTime = New clTime(thisClock.ClockTimes(intClocksCounter).Time)
                    TempTime.Department = thisClock.ClockTimes(intClocksCounter).Department
                    TempEntry.Days(intMyCounter).PaidTimes.Add(Clone(Of clClockByStaff.Entry.timeEntry)(TempTime))

                Next intClocksCounter
                thisClock = Nothing
            Next intSearchCounter

            'Now work through week 2
            If Week2 Is Nothing Then
            Else
                intMaxClocks = Week2.Days(intMyCounter).Entries.Count - 1
                For intSearchCounter = 0 To intMaxClocks
                    thisClock = Week2.Days(intMyCounter).Entries(intSearchCounter)
                    TempEntry2 = AddIfNew(thisClock.StaffCode)

                    'We need to go through each of these clock times and add them to each of the days for this member of staff
                    For intClocksCounter = 0 To thisClock.ClockTimes.Count - 1

                        TempTime = New clClockByStaff.Entry.timeEntry
                        TempTime.ClockTime = New clTime(thisClock.ClockTimes(intClocksCounter).Time)
                        TempTime.Department = thisClock.ClockTimes(intClocksCounter).Department
                        ' Second-week days go into slots 7 to 13 of the same entry, so Monday of
                        ' week 2 (intMyCounter 0) lands in Days(7) and the fortnight reads as one
                        ' 14-day run.
                        TempEntry2.Days(intMyCounter + 7).PaidTimes.Add(Clone(Of clClockByStaff.Entry.timeEntry)(TempTime))

                    Next intClocksCounter
                    thisClock = Nothing
                Next intSearchCounter
            End If
        Next intMyCounter

        'Sort the categories by the staff members' names
        Sort(stfUse, False)

    End Sub

    ''' <summary>
    ''' Unlike the clStaff overloads, this one does not sort. Entries stay in the order staff were
    ''' first met, and SortAPI can order them afterwards.
    ''' </summary>
    Sub Fill(ByVal ClockTimes As ObsaTo.Core.ClockTimes, ByVal StartDate As Date)

        '======================================================================================================
        '[Adds the data from Week 1 and 2 to the StaffByClock object]
        '------------------------------------------------------------------------------------------------------
        'ClockTimes is the list of clock times to add to the seelcted days
        'StartDate is the date on which the fortnight starts
        '======================================================================================================

        'Work through the days comparing each clock entry and adding it to this object. 
        Dim dteUse As Date
        For intMyCounter As Integer = 0 To 13
            ' AddDays keeps the time of day of StartDate, so the ContainsKey lookup only matches
            ' day keys with that same time of day. Days that do not match are skipped and stay
            ' empty.
            dteUse = StartDate.AddDays(intMyCounter)
            If ClockTimes.Days.Items.ContainsKey(dteUse) Then
                For intClocksCounter As Integer = 0 To ClockTimes.Days(dteUse).Entries.Count - 1
                    Dim thisClock As ObsaTo.Core.ClockTimes.Entry = ClockTimes.Days(dteUse).Entries(intClocksCounter)
                    Dim TempEntry As clClockByStaff.Entry = AddIfNew(thisClock.StaffId)

                    'We need to go through each of these clock times and add them to each of the days for this member of staff
                    For intTimeCounter As Integer = 0 To thisClock.Times.Count - 1

                        Dim TempTime As New clClockByStaff.Entry.timeEntry
                        TempTime.ClockTime = New clTime(dteUse, thisClock.Times(intTimeCounter).Time)
                        TempTime.Department = thisClock.Times(intTimeCounter).Department
                        TempEntry.Days(intMyCounter).PaidTimes.Add(Clone(Of clClockByStaff.Entry.timeEntry)(TempTime))

                    Next intTimeCounter
                    thisClock = Nothing
                Next intClocksCounter
            End If
        Next intMyCounter

    End Sub

    ''' <summary>
    ''' Only one week is filled per call, Days 0 to 6 or Days 7 to 13 depending on SecondWeek.
    ''' Calling it twice on the same list, once with each flag, fills the whole fortnight, because
    ''' AddIfNew reuses existing staff entries.
    ''' </summary>
    Sub Fill(ByVal stfUse As clStaff, ByVal FromSubmitted As clSubmitted, ByVal SecondWeek As Boolean)

        '======================================================================================================
        '[Adds the data from Week 1 and 2 to the StaffByClock object]
        '------------------------------------------------------------------------------------------------------
        'FromSubmitted is the clSubmitted object holding the time sheet data to be added to the object
        '======================================================================================================

        'Work through the days comparing each clock entry and adding it to this object. 
        Dim intRowCounter As Integer       'The counter for the rows in each location's roster
        Dim intDayLoop As Integer          'Counter for the days in the fortnight
        Dim LastDay As Integer             'Last of the splits for this day
        Dim TempEntry As clClockByStaff.Entry
        Dim rowClockSplits As List(Of clSubmitted.clPaidSplit)
        Dim intSpecificClocksCounter As Integer
        Dim TempTime As clClockByStaff.Entry.timeEntry

        'Loop through the rows in the temporary rosters progressing through each day for each staff member
        '   and progressing through each of the clocks
        For intRowCounter = 0 To FromSubmitted.Rows.Count - 1

            'Go through each of the days
            For intDayLoop = If(SecondWeek, 7, 0) To If(SecondWeek, 13, 6)

                'Select the day that we are working with 
                rowClockSplits = FromSubmitted.Rows(intRowCounter).Days(intDayLoop).GetMergedSplits(FromSubmitted.Columns)

                'Now go through the clocks
                If rowClockSplits.Count > 0 Then
                    ' An entry is only created when the day has at least one merged split, so
                    ' staff with no splits in the chosen week are not added here.
                    TempEntry = AddIfNew(FromSubmitted.Rows(intRowCounter).StaffCode)
                    LastDay = rowClockSplits.Count - 1
                    For intSpecificClocksCounter = 0 To LastDay
                        'We need to go through each of these clock times and add them to each of the days for this member of staff
                        TempTime = New clClockByStaff.Entry.timeEntry

                        'Start Time
                        TempTime.ClockTime = New clTime(rowClockSplits(intSpecificClocksCounter).Span.StartTime)
                        TempTime.Department = rowClockSplits(intSpecificClocksCounter).Department
                        ' Start and end are added as a pair for each split, so this day's
                        ' PaidTimes count is always even. Three merged splits add six times.
                        TempEntry.Days(intDayLoop).PaidTimes.Add(Clone(Of clClockByStaff.Entry.timeEntry)(TempTime))

                        'End Time
                        TempTime = New clClockByStaff.Entry.timeEntry
                        TempTime.ClockTime = New clTime(rowClockSplits(intSpecificClocksCounter).Span.EndTime)
                        TempTime.Department = rowClockSplits(intSpecificClocksCounter).Department
                        TempEntry.Days(intDayLoop).PaidTimes.Add(Clone(Of clClockByStaff.Entry.timeEntry)(TempTime))
                    Next intSpecificClocksCounter
                End If
            Next intDayLoop
        Next intRowCounter

        'Sort the categories by the staff members' names
        Sort(stfUse, False)

    End Sub

    ''' <summary>
    ''' This one does not sort either, so call SortAPI when name order is needed.
    ''' </summary>
    Sub Fill(ByVal SiteTimesheet As ObsaTo.Core.Timesheet, ByVal StartDate As Date)

        '======================================================================================================
        '[Adds the data from Week 1 and 2 of a Site Timesheet to the StaffByClock object]
        '------------------------------------------------------------------------------------------------------
        'SiteTimesheet is the site that holds the data that is to be added to this object
        'StartDate is the date on which the fortnight starts
        '======================================================================================================

        'Work through the days comparing each clock entry and adding it to this object. 
        Dim dteUse As Date
        For intMyCounter As Integer = 0 To 13
            dteUse = StartDate.AddDays(intMyCounter)
            If SiteTimesheet.Days.Items.ContainsKey(dteUse) Then
                For intClocksCounter As Integer = 0 To SiteTimesheet.Days(dteUse).Shifts.Count - 1
                    Dim thisClock As ObsaTo.Core.Timesheet.Shift = SiteTimesheet.Days(dteUse).Shifts(intClocksCounter)
                    Dim TempEntry As clClockByStaff.Entry = AddIfNew(thisClock.StaffCode)

                    'We need to go through each of these clock times and add them to each of the days for this member of staff
                    For intTimeCounter As Integer = 0 To thisClock.Splits.Count - 1

                        Dim TempTime As New clClockByStaff.Entry.timeEntry
                        ' Each split adds a start time and then an end time, so PaidTimes
                        ' alternates start, end. Two splits give four entries.
                        TempTime.ClockTime = New clTime(dteUse, thisClock.Splits(intTimeCounter).StartTime)
                        TempTime.Department = thisClock.Splits(intTimeCounter).Department
                        TempEntry.Days(intMyCounter).PaidTimes.Add(TempTime)

                        ' A new timeEntry is made before the end time, so the start and end are
                        ' separate objects in PaidTimes and filling one does not change the other.
                        TempTime = New clClockByStaff.Entry.timeEntry
                        TempTime.ClockTime = New clTime(dteUse, thisClock.Splits(intTimeCounter).EndTime)
                        TempTime.Department = thisClock.Splits(intTimeCounter).Department
                        TempEntry.Days(intMyCounter).PaidTimes.Add(TempTime)

                    Next intTimeCounter
                    thisClock = Nothing
                Next intClocksCounter
            End If
        Next intMyCounter
    End Sub

    Private Sub Sort(ByVal stfUse As clStaff, ByVal ByFirstName As Boolean)
        '======================================================================================================
        '[Sorts the items in this object]
        '------------------------------------------------------------------------------------------------------
        'stfUse is the object holding the main staff roster
        'ByFirstName is a flag that tells the routine whether to use First or Last Name
        '======================================================================================================

        MyBase.Sort(New clClockByStaff.StaffNameComparer(stfUse, ByFirstName))

    End Sub

    ''' <summary>
    ''' The list is ordered using roster details looked up by staff code, not by anything stored in
    ''' the entries. Codes missing from the roster sort as "ID#" plus the code.
    ''' </summary>
    Sub SortAPI(ByVal stfUse As SortedList(Of String, ObsaTo.Core.StaffListItem), ByVal ByFirstName As Boolean)

        '======================================================================================================
        '[Sorts the items in this object]
        '------------------------------------------------------------------------------------------------------
        'stfUse is the object holding the main staff roster
        'ByFirstName is a flag that tells the routine whether to use First or Last Name
        '======================================================================================================

        MyBase.Sort(New clClockByStaff.StaffListComparer(stfUse, ByFirstName))
    End Sub

    ''' <summary>
    ''' This returns the first entry whose StaffCode matches, or appends a new entry with only
    ''' StaffCode set. Repeated calls with the same code never create duplicates. The search is
    ''' linear, so each call costs one pass over the list.
    ''' </summary>
    Function AddIfNew(ByVal StaffCode As String) As clClockByStaff.Entry
        'This function looks for the specific staff code value and if it is not found, it creates a new entry and adds it

        Dim TempEntry As clClockByStaff.Entry
        Dim NewCat As clClockByStaff.Entry
        Dim intCount As Integer

        For intCount = 0 To Me.Count - 1
            ' The match is on the exact StaffCode string, so codes that differ only in spacing
            ' count as different staff.
            If Me(intCount).StaffCode = StaffCode Then
                TempEntry = Me(intCount)
                GoTo Finished
            End If
        Next intCount

        'Not found so we need to add it
        NewCat = New clClockByStaff.Entry
        NewCat.StaffCode = StaffCode
        Me.Add(NewCat)
        TempEntry = NewCat

Finished:
        AddIfNew = TempEntry
        Exit Function
    End Function

#Region "Object Definitions"
    <Serializable()> Class Entry

        '===================================================================================================================
        'This holds the staff and the clock times along with the tasks for it
        '===================================================================================================================

        Public StaffCode As String
        ''' <summary>
        ''' Days(13) declares 14 slots, numbered 0 to 13, one for each day of the fortnight.
        ''' </summary>
        Public Days(13) As timesCollection

        ''' <summary>
        ''' This returns the largest PaidTimes count over all 14 days, not just one week. Counts of
        ''' 2, 4 and 0 give 4, and it gives 0 when every day is empty.
        ''' </summary>
        Public ReadOnly Property MaxEntryCountForWeek() As Integer
            Get
                Dim intMaxYet As Integer = 0
                For i As Integer = 0 To 13
                    If Days(i).PaidTimes.Count > intMaxYet Then intMaxYet = Days(i).PaidTimes.Count
                Next
                Return intMaxYet
            End Get
        End Property

        <Serializable()> Class timesCollection

            Public PaidTimes As List(Of timeEntry)
            Public Sub New()
                Me.PaidTimes = New List(Of timeEntry)()
            End Sub
        End Class

        <Serializable()> Class timeEntry
            Public ClockTime As clTime
            Public Department As String
        End Class
    End Class
#End Region

    Private Class StaffListComparer
        Implements IComparer(Of clClockByStaff.Entry)

        '===================================================================================================================================
        '[This holds the sort routine so we can access the details we need to sort by]
        '-----------------------------------------------------------------------------------------------------------------------------------
        'ByFirstName defines if the sort is to be done by first or last name. True = first name, false = last name
        '===================================================================================================================================

        Private _ByFirstName As Boolean
        Private _Roster As System.Collections.Generic.SortedList(Of String, ObsaTo.Core.StaffListItem)     'Need to know the data for this roster code

        Public Sub New(ByVal AP As SortedList(Of String, ObsaTo.Core.StaffListItem), ByVal ByFirstName As Boolean)
            'Store a copy of the relevant staff roster
            Me._Roster = Clone(Of System.Collections.Generic.SortedList(Of String, ObsaTo.Core.StaffListItem))(AP)
            Me._ByFirstName = ByFirstName
        End Sub

        Function Compare(ByVal x As Entry, ByVal y As Entry) As Integer Implements IComparer(Of Entry).Compare

            '=============================================================================================================
            '[Does the sort on this object]
            '-------------------------------------------------------------------------------------------------------------
            'The Me._theStaff object holds the staff roster object to assist sorting and with creating relevant outcomes
            '=============================================================================================================

            Dim Name1 As String
            Dim Name2 As String
            Dim Info1 As ObsaTo.Core.StaffListItem
            Dim Info2 As ObsaTo.Core.StaffListItem

            'Get the first name
            Name1 = "ID#" & x.StaffCode
            If Me._Roster.ContainsKey(x.StaffCode) Then
                Info1 = Me._Roster(x.StaffCode)
            Else
                ' Jumping here leaves Name1 as "ID#" plus the staff code.
                GoTo Person2
            End If

            If IsTerminated(Info1) Then
                'Is terminated
                Name1 = "ID#" & If(Me._ByFirstName, Info1.FirstName, Info1.Surname)
            Else
                Name1 = If(Me._ByFirstName, Info1.FirstName, Info1.Surname)
            End If

Person2:
            Name2 = "ID#" & y.StaffCode
            If Me._Roster.ContainsKey(y.StaffCode) Then
                Info2 = Me._Roster(y.StaffCode)
            Else
                ' Jumping here leaves Name2 as "ID#" plus the staff code.
                GoTo DoSort
            End If

            If IsTerminated(Info2) Then
                'Is terminated
                Name2 = "ID#" & If(Me._ByFirstName, Info2.FirstName, Info2.Surname)
            Else
                Name2 = If(Me._ByFirstName, Info2.FirstName, Info2.Surname)
            End If

DoSort:
            'Do the sort
            Compare = String.Compare(Name1, Name2)
        End Function
    End Class

    Partial Private Class StaffNameComparer
        Implements IComparer(Of clClockByStaff.Entry)

        '===================================================================================================================================
        '[This holds the sort routine so we can access the details we need to sort by]
        '-----------------------------------------------------------------------------------------------------------------------------------
        'ByFirstName defines if the sort is to be done by first or last name. True = first name, false = last name
        '===================================================================================================================================

        Private _ByFirstName As Boolean
        Private _Staff As clStaff

        Public Sub New(ByVal Staff As clStaff, ByVal ByFirstName As Boolean)
            _Staff = Staff
            _ByFirstName = ByFirstName
        End Sub

        Function Compare(ByVal x As Entry, ByVal y As Entry) As Integer Implements IComparer(Of Entry).Compare

            '=============================================================================================================
            '[Does the sort on this object]
            '-------------------------------------------------------------------------------------------------------------
            'The Me._theStaff object holds the staff roster object to assist sorting and with creating relevant outcomes
            '=============================================================================================================

            Return String.Compare(StaffName(_Staff, True, _ByFirstName, x.StaffCode, False, False, "", False), StaffName(_Staff, True, _ByFirstName, y.StaffCode, False, False, "", False))
        End Function
    End Class
End Class
End Namespace
