' Groups a staff member's usage records by site into entries holding timesheet and paysheet
' details, and renders each entry's start dates as sorted text with one date per line. A comparer
' orders staff list items by where their codes sit in a reference list. A helper looks up message
' text in the string table by id.
Namespace WelroDex.StaffUtilsv2_0
Partial Public Module modAPIStaffv2_0

    Public Class SiteUsage

        Private _items As List(Of Item)

        ''' <summary>
        ''' One item per site, in the order the sites first appear, holding that site's timesheets
        ''' and paysheets that use the staff member.
        ''' </summary>
        Public Sub New(ByVal Usage As ObsaTo.Core.StaffSiteUsage)
            _items = New List(Of Item)
            ' A Nothing usage leaves the collection empty, so Count returns 0 instead of the
            ' constructor failing.
            If Usage Is Nothing Then Exit Sub
            For Each used As ObsaTo.Core.StaffSiteUsage.Item In Usage.Items
                ' A linear search by site name merges records for a site already seen. A new name
                ' appends a new entry, which keeps the sites in the order they first appear.
                Dim siteItem As Item = _items.Find(Function(x) x.SiteName = used.Site)
                If siteItem Is Nothing Then
                    siteItem = New Item
                    siteItem.SiteName = used.Site
                    _items.Add(siteItem)
                End If
                If used.IsPaysheet Then
                    siteItem.Paysheets.Add(New Detail(used.StartDate, used.Dates))
                Else
                    siteItem.Timesheets.Add(New Detail(used.StartDate, used.Dates))
                End If
            Next
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property
        ''' <summary>
        ''' Index is passed straight to the list, so it must be from 0 to Count - 1.
        ''' </summary>
        Default Public ReadOnly Property Items(Index As Integer) As Item
            Get
                Return _items(Index)
            End Get
        End Property

        Public Class Item
            Public SiteName As String
            Public Timesheets As List(Of Detail)
            Public Paysheets As List(Of Detail)
            ReadOnly Property GetTimesheetStartDatesString As String
                Get
                    GetTimesheetStartDatesString = ""
                    ' Sorting reorders Timesheets in place on every read, which also changes the
                    ' order other code sees. Dates are joined with line breaks: start dates of the
                    ' 3rd and 1st give the 1st, a line break, then the 3rd. An empty list gives an
                    ' empty string.
                    Timesheets.Sort(Function(x, y) x.StartDate.CompareTo(y.StartDate))
                    For d As Integer = 0 To Timesheets.Count - 1

                        GetTimesheetStartDatesString = GetTimesheetStartDatesString & If(GetTimesheetStartDatesString = "", "", vbCrLf) & Format(Timesheets(d).StartDate, LANG_DATE_FORMAT)

                    Next
                End Get
            End Property
            ReadOnly Property GetPaysheetStartDatesString As String
                Get
                    GetPaysheetStartDatesString = ""
                    ' Works like the timesheet text, and also sorts Paysheets in place.
                    Paysheets.Sort(Function(x, y) x.StartDate.CompareTo(y.StartDate))
                    For d As Integer = 0 To Paysheets.Count - 1

                        GetPaysheetStartDatesString = GetPaysheetStartDatesString & If(GetPaysheetStartDatesString = "", "", vbCrLf) & Format(Paysheets(d).StartDate, LANG_DATE_FORMAT)

                    Next
                End Get
            End Property



            Public Sub New()
                Timesheets = New List(Of Detail)
                Paysheets = New List(Of Detail)
            End Sub
        End Class
        Public Class Detail
            Public StartDate As Date
            Public Days As New List(Of Date)
            Public Sub New(StartDate As Date, Days As List(Of Date))
                Me.StartDate = StartDate
                ' Stores the caller's list itself, not a copy, so later changes to that list show
                ' here.
                Me.Days = Days
            End Sub
        End Class


    End Class

    Private Partial Class StaffCodeComparer
        Implements IComparer(Of ObsaTo.Core.StaffListItem)
        Private SortRef As List(Of String)

        Public Function Compare(ByVal a As ObsaTo.Core.StaffListItem, ByVal b As ObsaTo.Core.StaffListItem) As Integer Implements IComparer(Of ObsaTo.Core.StaffListItem).Compare
            Dim ax As Integer
            Dim bx As Integer

            ax = SortRef.IndexOf(a.Code)
            bx = SortRef.IndexOf(b.Code)

            ' IndexOf returns -1 for a code not in SortRef. Two such codes compare equal, and an
            ' unlisted code sorts after any listed one. With SortRef {B, A}, comparing code A
            ' (index 1) with code B (index 0) returns 1, which places A after B.
            If ax = bx Then
                Return 0
            ElseIf ax = -1 Then
                Return 1
            ElseIf bx = -1 Then
                Return -1
            ElseIf ax < bx Then
                Return -1
            Else
                Return 1
            End If

        End Function

    End Class

    Friend Function CreateObjectFromId(ByVal id As Integer) As Object
        ' Returns the message text for the id, typed as Object.
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function
End Module
End Namespace
