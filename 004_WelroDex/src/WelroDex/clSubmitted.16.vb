' Spreads staff costs across fixed-width time brackets of a day, with small serializable holders
' for department notes and bookmarks. TimeCosts owns one Item per bracket. Either overload of Add
' routes each cost into those Items, directly by index or by splitting a start–end range in
' proportion to minutes.
Imports WelroDex.BridaToAPI
Imports WelroDex.AwardUtilsv2_0.modAPIAwardv2_0
Imports ObsaTo
Imports SolriNia
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient

Namespace WelroDex
Partial Public Class clSubmitted

    <Serializable()> Public Class clDeptNotes
        Public Department As String = ""
        Public Notes As String = ""
    End Class

    <Serializable()> Public Class clBookmark
        Public Department As String = ""
        Public StaffCode As String = "" 'this should be kept for when a single entry (staff) level is required
    End Class

    Partial Public Class TimeCosts
        Private _splitMinutes As Integer
        Public BracketCosts() As Item
        Sub New(SplitByMinutes As Integer, ByVal MaxHourIndex As Integer)
            Me._splitMinutes = SplitByMinutes
            ' Makes one bracket per split across hours 0..MaxHourIndex; for example, MaxHourIndex
            ' 23 with a 30-minute split gives 48 brackets, indexed 0 to 47.
            ReDim BracketCosts(CInt((MaxHourIndex + 1) * 60 / SplitByMinutes - 1))
            For I = 0 To BracketCosts.Count - 1
                BracketCosts(I) = New Item
            Next
        End Sub
        Public Sub Add(StaffCode As String, PayGroup As String, Hour As Integer, CostForHour As Single, Department As String)
            ' Zero, negative and NaN costs are dropped; Hour is used as the bracket index itself.
            If Not CostForHour > 0 Then Exit Sub
            BracketCosts(Hour).Add(StaffCode, PayGroup, CostForHour, Department)
        End Sub
        Public Sub Add(StaffCode As String, PayGroup As String, StartTime As clTime, EndTime As clTime, EntireCost As Single, Department As String) 'extension 20121228
            ' A range of zero or fewer minutes adds nothing.
            Dim RangeMinutes As Integer = EndTime - StartTime
            If RangeMinutes > 0 Then
                Dim CostsPerMinute As Single = EntireCost / RangeMinutes
                Dim HourIndex As Integer = 0
                Dim SegmentStartTime As clTime = New clTime(HourIndex * _splitMinutes)
                ' Stops at the first bracket boundary strictly after StartTime, so bracket
                ' HourIndex-1 holds the start.
                Do While SegmentStartTime <= StartTime
                    HourIndex += 1
                    SegmentStartTime = New clTime(HourIndex * _splitMinutes)
                Loop
                ' When the whole range fits inside one bracket, the full cost goes there and is
                ' not split.
                If SegmentStartTime >= EndTime Then
                    BracketCosts(HourIndex - 1).Add(StaffCode, PayGroup, EntireCost, Department)
                    Exit Sub
                End If
                BracketCosts(HourIndex - 1).Add(StaffCode, PayGroup, (SegmentStartTime - StartTime) * CostsPerMinute, Department)
                ' Each bracket lying wholly inside the range gets a full split's share.
                Do While SegmentStartTime + _splitMinutes < EndTime
                    HourIndex += 1
                    SegmentStartTime = New clTime(HourIndex * _splitMinutes)
                    BracketCosts(HourIndex - 1).Add(StaffCode, PayGroup, _splitMinutes * CostsPerMinute, Department)
                Loop
                ' The remainder goes to the last bracket. For example, with 60-minute splits,
                ' 08:30 to 10:15 and a cost of 105, brackets 8, 9 and 10 get 30, 60 and 15.
                BracketCosts(HourIndex).Add(StaffCode, PayGroup, (EndTime - SegmentStartTime) * CostsPerMinute, Department)
            End If
        End Sub

        Partial Public Class Item
            Public StaffCodesCounted As New List(Of String)
            Public PayGroupDetail As New List(Of TimeCosts.PayGroupDetail)
            Sub New()
            End Sub
        End Class

    End Class

End Class
End Namespace
