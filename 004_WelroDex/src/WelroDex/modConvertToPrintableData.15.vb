' Finds which day indexes of a roster hold splits, either testing one day across all entries or
' listing the days in a range where no entry has a split.
Imports System.Math

Namespace WelroDex
Partial Public Module modConvertToPrintableData
#Region "INJLOCH 25-04-2020"
    ''' <summary>
    ''' Returns True as soon as any entry has a split on the given day.
    ''' </summary>
    Private Function AnyRowHasSplitsOnDay(rows As clHoursRoster.clRows, rowIndex As Integer) As Boolean
        Dim inToggleVisibleFlagForInjuriesMC As Boolean = False

        Dim columnIndex As Integer = 0
        ' The upper bound comes from HoursRowCount, not rows.Count.
        For columnIndex = 0 To HoursRowCount(rows) - 1
            If rows(columnIndex).Days(rowIndex).RosterSplits.Count > 0 Then
                inToggleVisibleFlagForInjuriesMC = True
                Exit For
            End If
        Next

        Return inToggleVisibleFlagForInjuriesMC

    End Function

    ''' <summary>
    ''' Starts with every index from rowIndexStart to rowIndexEnd and removes each day on which any
    ''' entry has a split, so the result stays ascending. For example, for 3 to 5 with a split only
    ''' on day 4, it returns 3 and 5.
    ''' </summary>
    Private Function GetDaysWithoutSplits(rows As clHoursRoster.clRows, rowIndexStart As Integer, rowIndexEnd As Integer) As List(Of Integer)
        Dim lstAvailableRowIndexes As List(Of Integer) = New List(Of Integer)
        For i As Integer = rowIndexStart To rowIndexEnd
            lstAvailableRowIndexes.Add(i)
        Next

        For rowIndex As Integer = rowIndexStart To rowIndexEnd
            For columnIndex As Integer = 0 To rows.Count - 1
                If rows(columnIndex).Days(rowIndex).RosterSplits.Count > 0 Then
                    If lstAvailableRowIndexes.Contains(rowIndex) = False Then
                    Else
                        lstAvailableRowIndexes.Remove(rowIndex)
                    End If

                    ' One split is enough to drop the day, so the remaining entries are not
                    ' checked.
                    Exit For
                End If
            Next
        Next

        Return lstAvailableRowIndexes
    End Function

#End Region
End Module
End Namespace
