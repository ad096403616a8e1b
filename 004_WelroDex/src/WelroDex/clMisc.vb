' Keeps a processed-by stamp and a sortable, serializable list of public holidays, each a date
' with optional periods within that day. Holiday queries find entries by calendar date. They merge
' the periods of the day itself with those spilling in from the day before and the day after.
' Spilled periods are kept only where the site's business hours reach them. GetDaysParts and
' GetPHPartsForDay apply the same selection, one returning periods and the other dated timesheet
' parts, so a change to one belongs in both.
Imports _comodFiles.GarviDex

Namespace WelroDex

    <Serializable()> _
    Public Class clProcessed
        Public User As String
        Public DateTime As Date

        ''' <summary>
        ''' Leaves User empty and DateTime at its default; only the public constructor stamps the
        ''' record.
        ''' </summary>
        Protected Sub New()
        End Sub

        Public Sub New(ByVal User As String)
            Me.User = User
            ' Stamps the record with the given user and the current local time.
            DateTime = Now
        End Sub

    End Class

    <Serializable()> _
Public Class clPubHols
        Inherits List(Of Entry)

        ''' <summary>Sorts the holidays by date, oldest or newest first.</summary>
        Public Sub SortByDate(ByVal OldestFirst As Boolean)
            Sort(OldestFirst)
        End Sub

        ''' <summary>The site's business hours, which bound the holiday parts carried across midnight.</summary>
        Private Shared ReadOnly Property BusinessHours As clGarviDexSettings.clBusHours
            Get
                Return _comodFiles.GarviDex.BusinessHours
            End Get
        End Property

        Public Overloads Sub Sort(ByVal OldestFirst As Boolean)

            ' Delegates to List.Sort with a date comparer whose direction is fixed at
            ' construction.
            Me.Sort(New RowSorter(OldestFirst))

        End Sub


        <Serializable()> _
        Private Class RowSorter
            Implements IComparer(Of Entry)

            Private mbOldestFirst As Boolean

            ' Construct and init
            Public Sub New(ByVal OldestFirst As Boolean)
                MyBase.New()

                mbOldestFirst = OldestFirst
            End Sub

            ' Called by the sort to compare two elements
            Public Function Compare(ByVal x As Entry, ByVal y As Entry) _
                    As Integer Implements IComparer(Of Entry).Compare
                ' Oldest first compares x to y in ascending order; otherwise the arguments are
                ' swapped so later dates sort ahead. Example: 1 Jan against 5 Jan gives a negative
                ' result when oldest first, so 1 Jan comes first, and a positive result otherwise.
                If mbOldestFirst Then
                    Compare = Date.Compare( _
                                x.DateValue, y.DateValue)
                Else
                    Compare = Date.Compare( _
                                y.DateValue, x.DateValue)
                End If
            End Function


        End Class

        Public Overloads Sub Add(ByVal NewDate As Date)

            Dim NewEntry As Entry
            ' No day parts are set, so rawGetDaysParts treats this holiday as the whole day.
            NewEntry = New Entry
            NewEntry.DateValue = NewDate
            Me.Add(NewEntry)

        End Sub

        Public Sub Remove(ByVal RemoveDate As Date)

            Dim LastItem As Integer
            LastItem = Me.Count - 1

            Dim idx As Integer
            For idx = 0 To LastItem
                ' Matching on the short date string ignores the time of day. Only the first match
                ' is removed, and leaving the loop at once keeps the shrinking list from being
                ' indexed past its end.
                If Me.Item(idx).DateValue.ToShortDateString = RemoveDate.ToShortDateString Then
                    Me.RemoveAt(idx)
                    Exit For
                End If
            Next idx

        End Sub

        Public Function IsPubHol(ByVal CheckDate As Date) As Boolean

            ' Spill-over from neighbouring holidays also counts, so a date with no entry of its
            ' own can report True when business hours reach into an adjacent holiday.
            Return (GetDaysParts(CheckDate).Count > 0)

        End Function

        Function PubHolEntry(ByVal CheckDate As Date) As Entry

            Dim LastItem As Integer
            LastItem = Me.Count - 1

            Dim idx As Integer
            For idx = 0 To LastItem
                ' The first entry on the same calendar date wins; Nothing is returned when there
                ' is none.
                If Me.Item(idx).DateValue.ToShortDateString = CheckDate.ToShortDateString Then
                    Return Me.Item(idx)
                End If
            Next

            Return Nothing

        End Function

        Public Function GetDaysParts(ByVal ForDate As Date) As List(Of clPeriod)

            Dim allDays As New List(Of clPeriod)

            ' The default Date is the earliest one that can be represented, so returning here also
            ' keeps AddDays(-1) below from going out of range.
            If ForDate = Nothing Then Return allDays

            Dim OnDayBefore As Entry = PubHolEntry(ForDate.AddDays(-1))
            If OnDayBefore IsNot Nothing Then
                Dim dayBeforeDayParts As List(Of clPeriod) = OnDayBefore.rawGetDaysParts
                For idx As Integer = 0 To dayBeforeDayParts.Count - 1
                    ' Moves the previous day's period back by 1440 (one day, in the units of the
                    ' 24-hour default period) so it is measured from ForDate's midnight. It is
                    ' kept only if its shifted start still lies after business hours begin.
                    ' Example: a period starting at 1500 shifts to 60 and is kept when business
                    ' hours start before 60.
                    If BusinessHours.Span.StartTime < dayBeforeDayParts(idx).StartTime - 1440 Then
                        allDays.Add(dayBeforeDayParts(idx) - 1440)
                    End If
                Next
            End If

            Dim OnDay As Entry = PubHolEntry(ForDate)
            If OnDay IsNot Nothing Then
                With OnDay.rawGetDaysParts
                    For idx As Integer = 0 To .Count - 1
                        allDays.Add(New clPeriod(.Item(idx)))
                    Next
                End With
            End If

            Dim OnDayAfter As Entry = PubHolEntry(ForDate.AddDays(1))
            If OnDayAfter IsNot Nothing Then
                With OnDayAfter.rawGetDaysParts
                    For idx As Integer = 0 To .Count - 1
                        ' Moves the next day's period forward by a day and keeps it only if it
                        ' starts before business hours end, that is, when the business span runs
                        ' past midnight into it.
                        If BusinessHours.Span.EndTime > .Item(idx).StartTime + 1440 Then
                            allDays.Add(.Item(idx) + 1440)
                        End If
                    Next
                End With
            End If

            Return allDays

        End Function


        Public Function GetPHPartsForDay(ByVal ForDate As Date) As List(Of ObsaTo.Core.Timesheet.PHPart)

            Dim allDays As New List(Of ObsaTo.Core.Timesheet.PHPart)

            If ForDate = Nothing Then Return allDays

            Dim OnDayBefore As Entry = PubHolEntry(ForDate.AddDays(-1))
            If OnDayBefore IsNot Nothing Then
                Dim dayBeforeDayParts As List(Of clPeriod) = OnDayBefore.rawGetDaysParts
                For idx As Integer = 0 To dayBeforeDayParts.Count - 1
                    If BusinessHours.Span.StartTime < dayBeforeDayParts(idx).StartTime - 1440 Then
                        Dim Part As New ObsaTo.Core.Timesheet.PHPart
                        ' Uses the same selection and shifts as GetDaysParts, then turns the
                        ' shifted start and end times into dates against ForDate.
                        Part.StartDate = (dayBeforeDayParts(idx) - 1440).StartTime.ToDate(ForDate, False)
                        Part.EndDate = (dayBeforeDayParts(idx) - 1440).EndTime.ToDate(ForDate, False)
                        allDays.Add(Part)
                    End If
                Next
            End If

            Dim OnDay As Entry = PubHolEntry(ForDate)
            If OnDay IsNot Nothing Then
                With OnDay.rawGetDaysParts
                    For idx As Integer = 0 To .Count - 1
                        Dim Part As New ObsaTo.Core.Timesheet.PHPart
                        Part.StartDate = .Item(idx).StartTime.ToDate(ForDate, False)
                        Part.EndDate = .Item(idx).EndTime.ToDate(ForDate, False)
                        allDays.Add(Part)
                    Next
                End With
            End If

            Dim OnDayAfter As Entry = PubHolEntry(ForDate.AddDays(1))
            If OnDayAfter IsNot Nothing Then
                With OnDayAfter.rawGetDaysParts
                    For idx As Integer = 0 To .Count - 1
                        If BusinessHours.Span.EndTime > .Item(idx).StartTime + 1440 Then
                            Dim Part As New ObsaTo.Core.Timesheet.PHPart
                            Part.StartDate = (.Item(idx) + 1440).StartTime.ToDate(ForDate, False)
                            Part.EndDate = (.Item(idx) + 1440).EndTime.ToDate(ForDate, False)
                            allDays.Add(Part)
                        End If
                    Next
                End With
            End If

            Return allDays

        End Function


        <Serializable()> _
        Public Class Entry
            Public DateValue As Date
            Public rawDayParts As List(Of clPeriod)

            Public Sub SetDayParts(value As List(Of clPeriod))
                ' Stores what _comodMain.Clone returns rather than the list the caller passed in.
                rawDayParts = _comodMain.Clone(Of List(Of clPeriod))(value)
            End Sub
            Public Function rawGetDaysParts() As List(Of clPeriod)
                ' A null or empty list means a whole-day holiday. Otherwise the stored list itself
                ' is returned, so changes callers make to it land in the entry.
                If rawDayParts Is Nothing OrElse rawDayParts.Count = 0 Then
                    Return New List(Of clPeriod) From {New clPeriod(0, 0, 24, 0)}
                Else
                    Return rawDayParts
                End If
            End Function

            Public Function PHReachesToEndOfDay() As Boolean
                ' Reads only the explicitly set parts, without the whole-day default, and reports
                ' whether any of them contains the end of business hours.
                For idx As Integer = 0 To rawDayParts.Count - 1
                    If rawDayParts(idx).Contains(BusinessHours.Span.EndTime, True) Then
                        Return True
                    End If
                Next
                Return False
            End Function
        End Class
    End Class
End Namespace
