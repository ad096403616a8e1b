' Defines an entry record with a comparer that orders entries by employee name and then by date,
' plus a roster sheet that accumulates minutes and amounts by column. The sheet is a three-level
' tree: groups keyed by code, lines keyed by name, and cells indexed by column. AddEntry finds or
' creates the group and line, then adds the values into the cell for the given column.
' TotalMinutes and SumColumn walk every line of every group to total one column.
Namespace AccrualReports
Partial Module AccrualComparers

#Region "Class - csEx"
    ''' <summary>
    ''' Holds one entry's employee, date, project, task, category and remarks; the constructor
    ''' copies each argument into its field.
    ''' </summary>
    Private Class PrintEntry
        Public EmployeeName As String
        Public [Date] As Date
        Public Project As String
        Public Task As String
        Public Category As String
        Public Remarks As String

        Public Sub New(ByVal name As String, ByVal entryDate As Date, ByVal projectName As String, ByVal taskName As String, ByVal categoryName As String, ByVal remarkText As String)
            EmployeeName = name
            [Date] = entryDate
            Project = projectName
            Task = taskName
            Category = categoryName
            Remarks = remarkText
        End Sub
    End Class

    Partial Private Class PrintEntryComparer
        Implements IComparer(Of PrintEntry)


        ''' <summary>
        ''' Names are checked for inequality first; differing names decide the order through
        ''' String.CompareTo, and equal names fall back to comparing dates. For example, two entries
        ''' for the same employee sort by ascending date.
        ''' </summary>
        Public Function Compare(ByVal x As PrintEntry, ByVal y As PrintEntry) As Integer Implements System.Collections.Generic.IComparer(Of PrintEntry).Compare

            If x.EmployeeName <> y.EmployeeName Then
                Return x.EmployeeName.CompareTo(y.EmployeeName)
            Else
                Return x.[Date].CompareTo(y.[Date])
            End If

        End Function

    End Class


#End Region

#Region "Class - YearDay"
    ''' <summary>
    ''' Holds groups in insertion order; AddEntry keeps group codes distinct within the list, and
    ''' line names distinct within each group, as long as entries are added only through it.
    ''' </summary>
    Private Class RosterSheet
        Public Groups As List(Of RosterGroup)

        Public Sub New()
            Groups = New List(Of RosterGroup)
        End Sub

        ''' <summary>
        ''' Adds up the minutes stored at the given column for every line in every group. GetMinutes
        ''' returns 0 for lines with no cell at that index, so short lines add nothing.
        ''' </summary>
        Public Function TotalMinutes(ByVal ColIndex As Integer) As Integer
            Dim r As Integer = 0
            Dim d As Integer
            Dim h As Integer
            For d = 0 To Groups.Count - 1
                For h = 0 To Groups(d).Lines.Count - 1
                    r += Groups(d).Lines(h).GetMinutes(ColIndex)
                Next
            Next
            Return r
        End Function

        ''' <summary>
        ''' Works like TotalMinutes but totals the Single amounts through GetAmount.
        ''' </summary>
        Public Function SumColumn(ByVal ColIndex As Integer) As Single
            Dim r As Single = 0.0
            Dim h As Integer
            Dim s As Integer
            For h = 0 To Groups.Count - 1
                For s = 0 To Groups(h).Lines.Count - 1
                    r += Groups(h).Lines(s).GetAmount(ColIndex)
                Next
            Next
            Return r
        End Function

        ''' <summary>
        ''' Scans for the first group whose code equals groupCode, then for the first line in it
        ''' whose name equals lineName, and adds the values to that line. A matching group without
        ''' the line gets a new line appended. With no matching group, a new group holding one new
        ''' line is appended to Groups.
        ''' </summary>
        Public Sub AddEntry(ByVal groupCode As String, ByVal lineName As String, ByVal colIndex As Integer, ByVal minutes As Integer, ByVal amount As Single)
            Dim d As Integer
            Dim h As Integer
            Dim v As Integer = Groups.Count - 1

            For d = 0 To v
                If Groups(d).GroupCode = groupCode Then
                    For h = 0 To Groups(d).Lines.Count - 1
                        If Groups(d).Lines(h).LineName = lineName Then
                            Groups(d).Lines(h).AddValue(colIndex, minutes, amount)
                            Return
                        End If
                    Next
                    Dim newLine As New RosterGroup.RosterLine
                    With newLine
                        .LineName = lineName
                        .AddValue(colIndex, minutes, amount)
                        Groups(d).Lines.Add(newLine)
                        Return
                    End With
                End If
            Next

            Dim newGroup As New RosterGroup
            With newGroup
                .GroupCode = groupCode
                Dim s As New RosterGroup.RosterLine
                s.LineName = lineName
                s.AddValue(colIndex, minutes, amount)
                .Lines.Add(s)
                Groups.Add(newGroup)
                Return
            End With


        End Sub

        Public Class RosterGroup
            Public GroupCode As String
            Public Lines As List(Of RosterLine)

            Public Sub New()
                Lines = New List(Of RosterLine)
            End Sub
            Public Class RosterLine
                Public LineName As String
                Public Cells As List(Of RosterCell)

                Public Sub New()
                    Cells = New List(Of RosterCell)
                End Sub
                ''' <summary>
                ''' m is the column index, y the minutes and w the amount, and m must not be
                ''' negative. Past the end, blank cells pad the list up to index m and a new cell
                ''' holding the values is appended at m. For example, with 2 cells and m = 4, blank
                ''' cells go in at 2 and 3, and the values land at 4. Otherwise the values are added
                ''' into the existing cell.
                ''' </summary>
                Public Sub AddValue(ByVal m As Integer, ByVal y As Integer, ByVal w As Single)
                    If m >= Cells.Count Then
                        Do While Cells.Count < m
                            Cells.Add(New RosterCell)
                        Loop
                        Dim newCell As New RosterCell
                        With newCell
                            .Minutes = y
                            .Amount = w
                            Cells.Add(newCell)
                            Return
                        End With
                    End If
                    Cells(m).Minutes += y
                    Cells(m).Amount += w
                End Sub

                ''' <summary>
                ''' Out-of-range indexes return 0 rather than failing, which lets the sheet totals
                ''' skip columns a line never received.
                ''' </summary>
                Public Function GetMinutes(ByVal Index As Integer) As Integer
                    If Index < Cells.Count Then
                        Return Cells(Index).Minutes
                    End If
                    Return 0
                End Function
                Public Function GetAmount(ByVal Index As Integer) As Single
                    If Index < Cells.Count Then
                        Return Cells(Index).Amount
                    End If
                    Return 0.0
                End Function

                ''' <summary>
                ''' Starts at zero minutes and zero amount, so padding cells add nothing to totals.
                ''' </summary>
                Public Class RosterCell
                    Public Minutes As Integer
                    Public Amount As Single

                    Public Sub New()
                        Minutes = 0
                        Amount = 0.0
                    End Sub
                End Class
            End Class


        End Class
    End Class
#End Region

End Module
End Namespace
