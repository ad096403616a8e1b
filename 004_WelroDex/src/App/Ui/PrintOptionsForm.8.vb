' Holds the data the print form works from. A StaffRowBuilder gathers named StaffEntry objects for
' one staff member, and each entry owns fourteen DayBlocks whose three lists collect labelled
' PeriodLines. Callers should get entries through FindOrAddEntry, so that each name maps to one
' entry. DepartmentHours separately pairs a title with an array of minutes.
Imports WelroDex

Namespace App.Ui
Partial Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

#Region " Print Data "
    Private Class DepartmentHours
        Public Title As String
        Public Minutes As Single()

        Public Sub New(ByVal title As String, ByVal minutes As Single())
            Me.Title = title
            Me.Minutes = minutes
        End Sub
    End Class

    Public Class StaffRowBuilder
        Public Entries As New List(Of StaffEntry)
        Public Staff As New clStaff

        ''' <summary>
        ''' The passed staff member replaces the default clStaff made by the field initializer.
        ''' </summary>
        Public Sub New(ByVal staffMember As clStaff)
            Staff = staffMember
        End Sub

        ''' <summary>
        ''' Searches linearly for an entry whose name matches; if none is found, it appends a new
        ''' entry tied to this builder's Staff. For example, calls with "A", "B", "A" leave two
        ''' entries, and the third call returns the first.
        ''' </summary>
        Public Function FindOrAddEntry(ByVal entryName As String) As StaffEntry
            For Each entry As StaffEntry In Entries
                If entry.Name = entryName Then
                    Return entry
                End If
            Next
            Entries.Add(New StaffEntry(entryName, Staff))
            ' The entry just appended is the last item in the list.
            Return Entries(Entries.Count - 1)
        End Function
    End Class

    Public Class StaffEntry
        Public Name As String
        Public SortKey As String
        Public Periods As DayBlock()
        Public Staff As clStaff

        ''' <summary>
        ''' A fortnight of day blocks, each with its three line lists ready to take lines; the
        ''' entry sorts by its name.
        ''' </summary>
        Public Sub New(ByVal entryName As String, ByVal staffMember As clStaff)
            Name = entryName
            SortKey = entryName
            Staff = staffMember
            ' The bound 13 gives fourteen blocks, at indices 0 to 13.
            ReDim Periods(13)
            For dayIndex As Integer = 0 To 13
                Periods(dayIndex) = New DayBlock
                Periods(dayIndex).Rows = New List(Of PeriodLine)
                Periods(dayIndex).ExtraRows = New List(Of PeriodLine)
                Periods(dayIndex).TotalRows = New List(Of PeriodLine)
            Next
        End Sub
    End Class

    Public Class DayBlock
        ''' <summary>
        ''' This is not set here, so it stays DateTime.MinValue until a caller assigns it.
        ''' </summary>
        Public PeriodStart As DateTime
        Public Rows As List(Of PeriodLine)
        Public ExtraRows As List(Of PeriodLine)
        Public TotalRows As List(Of PeriodLine)
    End Class

    Public Class PeriodLine
        ''' <summary>
        ''' The constructor always replaces this initial clPeriod with its argument.
        ''' </summary>
        Public Period As New clPeriod
        Public Label As String

        Public Sub New(ByVal newPeriod As clPeriod, ByVal newLabel As String)
            Period = newPeriod
            Label = newLabel
        End Sub
    End Class
#End Region

End Class
End Namespace
