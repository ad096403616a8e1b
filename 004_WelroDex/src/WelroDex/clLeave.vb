' Stores leave requests grouped by staff code and returns the requests for one staff member that
' fall within a date range. Each request is divided into splits that carry a period, a role and a
' department, and its total minutes are summed from those splits. The audit record is serialized
' under its own XML namespace.
Namespace WelroDex
<Serializable()> Public Class clLeave
    <Serializable()> Public Class Entry
        Public StaffCode As String
        Public LeaveReqs As List(Of clLeaveReq)
    End Class
    Public Items As List(Of Entry)
    <System.Xml.Serialization.XmlElement(Namespace:="RosterLeave")> Public Audit As clAudit

    Public Sub New()
        Audit = New clAudit
        Items = New List(Of Entry)
    End Sub
    Public Function GetReqs(StaffCode As String, StartDate As Date, EndDate As Date) As List(Of clLeaveReq)
        ' Converting through the short date string removes the time of day, so the range test
        ' compares whole dates and includes requests made at any time on EndDate.
        StartDate = CDate(StartDate.ToShortDateString)
        EndDate = CDate(EndDate.ToShortDateString)
        Dim R As New List(Of clLeaveReq)
        For Each Res As Entry In Items
            ' Every entry with a matching code is scanned, so duplicate entries all contribute
            ' requests.
            If StaffCode = Res.StaffCode Then
                For Each Item As clLeaveReq In Res.LeaveReqs
                    Dim dte As Date = CDate(Item.Date.ToShortDateString)
                    If dte >= StartDate AndAlso dte <= EndDate Then
                        R.Add(Clone(Item))
                    End If
                Next
            End If
        Next
        Return R
    End Function
    <Serializable()> Public Class clLeaveReq
        Public [Date] As Date
        Public Splits As List(Of clSplit)
        Public ReadOnly Property TotalMinutes() As Integer
            Get
                Dim Total As Integer = 0
                ' An empty Splits list yields a total of 0.
                For I As Integer = 0 To Splits.Count - 1
                    Total += Splits(I).Span.Minutes
                Next
                Return Total
            End Get
        End Property
        Public ReqId As Long = 0
        Public Sub New()
            Splits = New List(Of clSplit)
        End Sub
    End Class
    <Serializable()> Public Class clSplit
        Public Span As New clPeriod
        Public Role As String
        Public Department As String
    End Class
End Class
End Namespace
