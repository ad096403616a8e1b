' Holds one-day leave entries, each pairing a staff code and a day with a shift whose splits carry
' the leave minutes. Entries added through addLeaveDate replace any entry for the same staff and
' day, so each staff-day pair appears once when that path is used; the inherited Add does no such
' check. The query methods walk the list in order and return new lists that hold the same entry
' objects. They match days on the date part only. Minute totals sum the span minutes of each
' entry's splits, optionally only for one role type.
Namespace WelroDex
<System.Serializable()>
Public Class clsLeaveDates
    Inherits List(Of clsLeaveDates.clsLeaveDate)
    <System.Serializable()>
    Public Class clsLeaveDate

        Private staffCode As String
        ''' <summary>
        ''' Any time part passed in is kept here, but getDateOfLeave strips it, so every comparison
        ''' and key works on the day alone.
        ''' </summary>
        Private dateOfLeave As Date
        ''' <summary>
        ''' Only toXML reads this flag here, adding a Deleted attribute when it is set; setting it
        ''' does not remove the entry from the list.
        ''' </summary>
        Public DeleteThisDate As Boolean
        ''' <summary>
        ''' getLeaveFromRequestId treats zero as no request, so it never returns entries whose id is
        ''' zero.
        ''' </summary>
        Public ReqId As Int64
        Public leaveShift As modSubmitted.clShiftStruct

        ''' <summary>
        ''' A day of leave for a staff member, with the leave shift of that day.
        ''' </summary>
        Public Sub New(ByVal StaffCode As String, ByVal DateOfLeave As Date, ByVal LeaveShift As modSubmitted.clShiftStruct)
            Me.staffCode = StaffCode
            Me.dateOfLeave = DateOfLeave
            Me.leaveShift = LeaveShift
        End Sub
        Public ReadOnly Property getStaffCode As String
            Get
                Return staffCode
            End Get
        End Property
        Public ReadOnly Property getDateOfLeave As Date
            Get
                Return dateOfLeave.Date
            End Get
        End Property
        Public Property getLeaveShiftStruct As modSubmitted.clShiftStruct
            Get
                Return leaveShift
            End Get
            Set(value As modSubmitted.clShiftStruct)
                leaveShift = value
            End Set
        End Property
        ReadOnly Property getMinutes As Integer
            Get
                ' A missing shift counts as zero minutes; otherwise the span minutes of every
                ' split are summed, so splits of 240 and 180 minutes give 420.
                Dim Min As Integer = 0
                If leaveShift Is Nothing Then Return Min
                For Each split As clRoster.clSplit In leaveShift.ContainedSplits
                    Min += split.Span.Minutes
                Next
                Return Min
            End Get
        End Property
        ''' <summary>
        ''' One key per staff member and day, such as "1234|20240131", to keep one entry of each.
        ''' </summary>
        Public ReadOnly Property FileKey As String
            Get
                Return getStaffCode & "|" & getDateOfLeave.ToString("yyyyMMdd")
            End Get
        End Property
        ''' <summary>
        ''' The day's leave in hours, from its minutes.
        ''' </summary>
        Public ReadOnly Property LeaveValue As Decimal
            Get
                ' Converting to Decimal before dividing keeps fractions, so 450 minutes gives 7.5
                ' hours rather than a whole number.
                Return CDec(getMinutes) / 60D
            End Get
        End Property
        ReadOnly Property getSplitCount As Integer
            Get
                Return leaveShift.ContainedSplits.Count
            End Get
        End Property
        Public Overrides Function ToString() As String
            ' The date is concatenated in the current culture's default format, unlike toXML. One
            ' "Leave time" pair is added per split, followed by the summed minutes.
            Dim str As String = "Staff Code: " & getStaffCode & ", Date of Leave: " & getDateOfLeave
            For Each split As clRoster.clSplit In getLeaveShiftStruct.ContainedSplits
                str &= ", Leave time: " & split.Span.StartTime.ToString & " - " & split.Span.EndTime.ToString & " "
            Next
            str &= ", Total = " & getMinutes
            Return str
        End Function
        ''' <summary>
        ''' The day's leave as the attributes of an XML element, such as
        ''' StaffCode="1234" Date="2024-01-31" ReqId="5" Minutes="480", for the enquiry view.
        ''' </summary>
        Public Function toXML() As String
            ' Nothing becomes an empty string before escaping. SecurityElement.Escape turns <, >,
            ' &, quotes and apostrophes into entities, so the staff code cannot break the
            ' attribute value.
            Dim esc As Func(Of String, String) = Function(s) System.Security.SecurityElement.Escape(If(s, ""))
            ' The invariant culture keeps dates and numbers in the same form whatever the
            ' machine's regional settings.
            Dim str As String = "StaffCode=""" & esc(getStaffCode) & """" & _
                                " Date=""" & getDateOfLeave.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture) & """" & _
                                " ReqId=""" & ReqId.ToString(Globalization.CultureInfo.InvariantCulture) & """" & _
                                " Minutes=""" & getMinutes.ToString(Globalization.CultureInfo.InvariantCulture) & """"
            If DeleteThisDate Then str &= " Deleted=""True"""
            Return str
        End Function
    End Class
    Sub New()
    End Sub
    ''' <summary>
    ''' The first entry with the same day and staff code is replaced in place, keeping its position;
    ''' otherwise the new entry is appended. Both paths set Added to True, so the result never tells
    ''' a replacement from an append.
    ''' </summary>
    Public Function addLeaveDate(newLeaveDate As clsLeaveDate) As Boolean
        Dim Added As Boolean
        For i = 0 To Me.Count - 1
            If Me(i).getDateOfLeave = newLeaveDate.getDateOfLeave And Me(i).getStaffCode = newLeaveDate.getStaffCode Then
                Me(i) = newLeaveDate
                Added = True
                ' Jumping past the append stops a replaced entry from also being added at the end.
                GoTo Exitsub
            End If
        Next
        Me.Add(newLeaveDate)
        Added = True
Exitsub:
        Return Added
    End Function
    ''' <summary>
    ''' Returns every staff member's entries for that day, compared on the date part only.
    ''' </summary>
    Public Function getLeaveFromDate(dateToFind As Date) As List(Of clsLeaveDate)
        Dim listToReturn As New List(Of clsLeaveDate)
        For i = 0 To Me.Count - 1
            If Me(i).getDateOfLeave.Date = dateToFind.Date Then
                listToReturn.Add(Me(i))
            End If
        Next
        Return listToReturn
    End Function
    Public Function getLeaveFromStaffCode(staffCodeToFind As String) As List(Of clsLeaveDate)
        Dim listToReturn As New List(Of clsLeaveDate)
        For i = 0 To Me.Count - 1
            ' Entries with no shift, or with a shift that has no splits, are left out, so days
            ' with no leave time do not appear.
            If Me(i).getStaffCode = staffCodeToFind AndAlso Me(i).getLeaveShiftStruct IsNot Nothing AndAlso Me(i).getLeaveShiftStruct.ContainedSplits.Count > 0 Then listToReturn.Add(Me(i))
        Next
        Return listToReturn
    End Function
    Public Function getLeaveFromRequestId(Requestid As Int64) As List(Of clsLeaveDate)
        Dim listToReturn As New List(Of clsLeaveDate)
        ' A zero id returns an empty list at once without scanning.
        If Requestid = 0 Then Return listToReturn
        For i = 0 To Me.Count - 1
            If Me(i).ReqId = Requestid AndAlso Me(i).ReqId <> 0 Then listToReturn.Add(Me(i))
        Next
        Return listToReturn
    End Function
    ''' <summary>
    ''' Both ends are inclusive and compared on the date part; a DateFrom later than DateTo yields
    ''' an empty list.
    ''' </summary>
    Public Function getLeaveFromStaffAndDate(staffCodeToFind As String, DateFrom As Date, DateTo As Date) As List(Of clsLeaveDate)
        Dim listToReturn As New List(Of clsLeaveDate)
        For i = 0 To Me.Count - 1
            If Me(i).getStaffCode = staffCodeToFind And Me(i).getDateOfLeave.Date >= DateFrom.Date And Me(i).getDateOfLeave.Date <= DateTo.Date Then
                listToReturn.Add(Me(i))
            End If
        Next
        Return listToReturn
    End Function
    ''' <summary>
    ''' Applies the same filter as getLeaveFromDates but returns a clsLeaveDates, so the result
    ''' keeps these query methods. The entry objects are shared with this list, not copied.
    ''' </summary>
    Public Function MakeFilteredListByDateRange(DateFrom As Date, DateTo As Date) As clsLeaveDates
        Dim FilList As clsLeaveDates
        FilList = New clsLeaveDates
        For j = 0 To Me.Count - 1
            Dim TestDate As Date
            TestDate = Me(j).getDateOfLeave
            If TestDate.Date >= DateFrom.Date And TestDate.Date <= DateTo.Date Then
                FilList.Add(Me(j))
            End If
        Next
        Return FilList
    End Function
    Public Function getLeaveFromDates(DateFrom As Date, DateTo As Date) As List(Of clsLeaveDate)
        Dim listToReturn As New List(Of clsLeaveDate)
        For i = 0 To Me.Count - 1
            If Me(i).getDateOfLeave.Date >= DateFrom.Date And Me(i).getDateOfLeave.Date <= DateTo.Date Then
                listToReturn.Add(Me(i))
            End If
        Next
        Return listToReturn
    End Function
    ''' <summary>
    ''' Returns the first matching entry, or Nothing when no entry matches.
    ''' </summary>
    Public Function getLeaveFromStaffAndDate(staffCodeToFind As String, dateToFind As Date) As clsLeaveDate
        For i = 0 To Me.Count - 1
            If Me(i).getStaffCode = staffCodeToFind And Me(i).getDateOfLeave.Date = dateToFind.Date Then
                Return Me(i)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' The new list can be changed without affecting this collection, but the entries in it are the
    ''' same objects.
    ''' </summary>
    Public Function getAllLeave() As List(Of clsLeaveDate)
        Dim listToReturn As New List(Of clsLeaveDate)
        For i = 0 To Me.Count - 1
            listToReturn.Add(Me(i))
        Next
        Return listToReturn
    End Function
    ''' <summary>
    ''' Only entries that have splits are considered, since they come from getLeaveFromStaffCode.
    ''' With a role type given, only splits of that role count. For example, a day with a 240-minute
    ''' split of role A and a 180-minute split of role B gives 240 for A and 420 with no role. The
    ''' running total is kept in the function's own name.
    ''' </summary>
    Public Function getLeaveMinsbyStaffCode(StaffCode As String, FromDate As Date, ToDate As Date, Optional RoleType As String = "") As Single
        getLeaveMinsbyStaffCode = 0
        For Each Leavedate In getLeaveFromStaffCode(StaffCode)
            If Leavedate.getDateOfLeave.Date >= FromDate.Date And Leavedate.getDateOfLeave.Date <= ToDate.Date Then
                If RoleType = "" Then
                    getLeaveMinsbyStaffCode += Leavedate.getMinutes
                Else 'to add only those minutes with role type specified
                    For Each split As clRoster.clSplit In Leavedate.getLeaveShiftStruct.ContainedSplits
                        If split.RoleType = RoleType Then
                            getLeaveMinsbyStaffCode += split.Span.Minutes
                        End If
                    Next
                End If
            End If
        Next
    End Function
    Public Function getLeaveMinsbyStaffCode(StaffCode As String, FromDate As Date, RoleType As String) As Single
        Dim defaultToDate As Date
        ' Ending the range a hundred years after FromDate leaves it in effect open-ended.
        defaultToDate = FromDate.AddYears(100)
        Return getLeaveMinsbyStaffCode(StaffCode, FromDate, defaultToDate, RoleType)
    End Function
    Public Function getLeaveMinsbyStaffCode(StaffCode As String, Roletype As String) As Single
        Dim FromDate As Date
        Dim ToDate As Date
        ' Uses a fixed start and a hundred-year span, so nearly all entries count.
        FromDate = #1/1/2012#
        ToDate = FromDate.AddYears(100)
        Return getLeaveMinsbyStaffCode(StaffCode, FromDate, ToDate, Roletype)
    End Function
    Public Function getLeavesByYear() As SortedList
        ' splits leavedates up into a SortedList of LeaveDates, with the sorted list's key being the year as a string.
        Dim toReturn As New SortedList
        For Each leaveDate In Me
            ' The keys are strings, so the SortedList orders them as text. For four-digit years
            ' this gives the same order as numbers.
            Dim Theyear As Integer = Year(leaveDate.getDateOfLeave)
            Dim Thekeystring As String = Theyear.ToString
            Dim leaveList As clsLeaveDates
            If Not toReturn.ContainsKey(Thekeystring) Then
                leaveList = New clsLeaveDates
                leaveList.Add(leaveDate)
                toReturn.Add(Thekeystring, leaveList)
            Else
                ' Later entries for a year already present are appended to that year's list,
                ' keeping their original order within each year.
                DirectCast(toReturn(Thekeystring), clsLeaveDates).Add(leaveDate)
            End If
        Next
        Return toReturn
    End Function
End Class
End Namespace
