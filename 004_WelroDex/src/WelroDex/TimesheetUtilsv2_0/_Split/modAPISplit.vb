' Works out minutes and wages for timesheet splits from per-column data, and the minutes by which
' two splits overlap. A split holds columns keyed by integer; each column has time spans plus
' amounts stored as whole numbers scaled by 1000, which these routines divide back out. Wages come
' from the private per-column TotalWage. The public overloads filter columns against the pay-group
' column list and an optional award multiplier. Clearing a split resets its columns to fresh
' column objects and keeps their keys.
Imports ObsaTo

Namespace WelroDex.TimesheetUtilsv2_0._Split
Public Module modAPISplit
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetColMinutes(ByVal Split As Core.Timesheet.Split, ByVal ColIndex As Integer, Optional ByRef outMinsNoSpan As Single = 0) As Single
        For i = 0 To Split.TSColumns(ColIndex).Spans.Count - 1
            Dim dur = Split.TSColumns(ColIndex).Spans(i).EndTime - Split.TSColumns(ColIndex).Spans(i).StartTime
            ' Each span is rounded to whole minutes before it is added, with midpoint to even, so
            ' 90.5 minutes counts as 90 and 91.5 as 92; the all-columns overload does not round.
            Dim durMins As Single = Math.Round(dur.TotalMinutes, 0)
            GetColMinutes += durMins
        Next
        GetColMinutes += Split.TSColumns(ColIndex).MinsNoSpanTimes1000 / 1000
        outMinsNoSpan = Split.TSColumns(ColIndex).MinsNoSpanTimes1000 / 1000
    End Function

    ''' <summary>
    ''' Adds unrounded span minutes and no-span minutes over every column of the split, visiting
    ''' columns by position in the key collection.
    ''' </summary>
    Public Function GetColMinutes(ByVal Split As Core.Timesheet.Split) As Single
        For i As Integer = 0 To Split.TSColumns.Count - 1
            With Split.TSColumns(Split.TSColumns.Keys(i))
                For j = 0 To .Spans.Count - 1
                    Dim dur = .Spans(j).EndTime - .Spans(j).StartTime
                    GetColMinutes += dur.TotalMinutes
                Next

                GetColMinutes += .MinsNoSpanTimes1000 / 1000
            End With
        Next
    End Function

    ''' <summary>
    ''' Keeps the total in thousandths of a minute, so span fractions are kept until the Double is
    ''' converted to Long on return.
    ''' </summary>
    Public Function GetColMinutesTimes1000(ByVal TimesheetColumn As Core.Timesheet.Column) As Long
        Dim total As Double = 0
        For j = 0 To TimesheetColumn.Spans.Count - 1
            Dim dur = TimesheetColumn.Spans(j).EndTime - TimesheetColumn.Spans(j).StartTime
            total += dur.TotalMinutes * 1000
        Next
        Return total + TimesheetColumn.MinsNoSpanTimes1000
    End Function

    ''' <summary>
    ''' A ColIndex of -1 resets every column; any other value resets only that column, and does
    ''' nothing if the key is absent.
    ''' </summary>
    Public Sub ClearPayMinutes(ByRef Split As Core.Timesheet.Split, Optional ColIndex As Integer = -1)
        If ColIndex = -1 Then
            For i = 0 To Split.TSColumns.Count - 1
                Dim col As Integer = Split.TSColumns.Keys(i)
                Split.TSColumns(col) = New Core.Timesheet.Column
            Next

        ElseIf Split.TSColumns.ContainsKey(ColIndex) Then
            Split.TSColumns(ColIndex) = New Core.Timesheet.Column
        End If
    End Sub

    Public Function GetColumnWage(ByVal split As Core.Timesheet.Split,
                                  ByVal columnIndex As Integer,
                                  ByVal includeDespiteHideInBudget As Boolean,
                                  ByVal columns As List(Of Core.PayGroup.Column),
                                  ByVal customisedAward As Core.CustomisedAward,
                                  Optional considerLoadingsOnly As Boolean = False) As Single
        'Below if statement checks whether or not the column is valid.
        If columnIndex < columns.Count Then
            ' Columns outside the budget add nothing unless includeDespiteHideInBudget is set, and
            ' indexes past the end of the list also return 0.
            If includeDespiteHideInBudget OrElse columns(columnIndex).InBudget Then
                If considerLoadingsOnly Then
                    ' Only the part above base pay is returned: a wage of 100 with a multiplier of
                    ' 1.5 gives 50.
                    Dim mult = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(columns(columnIndex), customisedAward)
                    Return TotalWage(split, columnIndex) * (mult - 1)
                Else
                    Return TotalWage(split, columnIndex)
                End If
            Else
                Return 0
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Adds the wage of each column key in the split, so keys at or past Columns.Count add 0.
    ''' </summary>
    Public Function TotalWage(ByVal Split As Core.Timesheet.Split, ByVal IncludeDespiteHideInBudget As Boolean, ByVal Columns As List(Of Core.PayGroup.Column),
                              siteCustomisedAward As Core.CustomisedAward) As Single
        Dim total As Single = 0
        For i As Integer = 0 To Split.TSColumns.Count - 1
            Dim columnIndex As Integer = Split.TSColumns.Keys(i)
            total += GetColumnWage(Split, columnIndex, IncludeDespiteHideInBudget, Columns, siteCustomisedAward)
        Next

        Return total
    End Function

#Region "Rostering Functions to Check Overlap Minutes"
    Private Function TotalWage(ByVal Split As Core.Timesheet.Split, ByVal ColIndex As Integer) As Single
        With Split.TSColumns(ColIndex)
            ' Stored values are cents times 1000, so dividing by 100000 gives whole currency
            ' units: 2,500,000 (2500 cents) becomes 25.
            Return .BeforeBonusCentsTimes1000 / 100000 + .BonusCentsTimes1000 / 100000
        End With
    End Function

    Public Function OverlapMinutes(ByVal Split1 As Core.Timesheet.Split, ByVal Split2 As Core.Timesheet.Split) As Integer
        Dim Duration As TimeSpan
        ' Split1 starts no later than Split2 and reaches its start: if it also covers Split2's
        ' end, all of Split2 overlaps, otherwise Split1.End minus Split2.Start. Example:
        ' 9:00–12:00 against 11:00–14:00 gives 60. Spans that only touch give 0.
        If Split1.StartTime <= Split2.StartTime AndAlso Split1.EndTime >= Split2.StartTime Then
            If Split1.StartTime <= Split2.EndTime AndAlso Split1.EndTime >= Split2.EndTime Then
                Duration = Split2.EndTime - Split2.StartTime
                OverlapMinutes = Duration.TotalMinutes

            Else
                Duration = Split1.EndTime - Split2.StartTime
                OverlapMinutes = Duration.TotalMinutes
            End If
        ElseIf Split1.StartTime <= Split2.EndTime AndAlso Split1.EndTime >= Split2.EndTime Then
            Duration = Split2.EndTime - Split1.StartTime
            OverlapMinutes = Duration.TotalMinutes
        ElseIf Split1.StartTime >= Split2.StartTime AndAlso Split1.StartTime <= Split2.EndTime AndAlso Split1.EndTime >= Split2.StartTime AndAlso Split1.EndTime <= Split2.EndTime Then
            Duration = Split1.EndTime - Split1.StartTime
            OverlapMinutes = Duration.TotalMinutes
        Else
            OverlapMinutes = 0

        End If
    End Function


    ''' <summary>
    ''' Same branching as the timesheet overload, with a roster split as the first argument.
    ''' </summary>
    Public Function OverlapMinutes(ByVal Split1 As Core.Roster.Split, ByVal Split2 As Core.Timesheet.Split) As Integer
        Dim Duration As TimeSpan
        If Split1.StartTime <= Split2.StartTime AndAlso Split1.EndTime >= Split2.StartTime Then
            If Split1.StartTime <= Split2.EndTime AndAlso Split1.EndTime >= Split2.EndTime Then
                Duration = Split2.EndTime - Split2.StartTime
                OverlapMinutes = Duration.TotalMinutes
            Else
                Duration = Split1.EndTime - Split2.StartTime
                OverlapMinutes = Duration.TotalMinutes
            End If
        ElseIf Split1.StartTime <= Split2.EndTime AndAlso Split1.EndTime >= Split2.EndTime Then
            Duration = Split2.EndTime - Split1.StartTime
            OverlapMinutes = Duration.TotalMinutes
        ElseIf Split1.StartTime >= Split2.StartTime AndAlso Split1.StartTime <= Split2.EndTime AndAlso Split1.EndTime >= Split2.StartTime AndAlso Split1.EndTime <= Split2.EndTime Then
            Duration = Split1.EndTime - Split1.StartTime
            OverlapMinutes = Duration.TotalMinutes
        Else
            OverlapMinutes = 0
        End If

    End Function
#End Region

End Module
End Namespace
