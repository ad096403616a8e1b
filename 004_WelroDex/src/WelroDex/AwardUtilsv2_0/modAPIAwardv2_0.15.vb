' Declares the Interpreter's progress callback signature and three nested data holders. One holder
' is built from an AllocDay plus two caller-supplied flags, and the other two carry fixed-size
' numeric arrays. None of them does more than set its initial values.
Imports ObsaTo.Core
Imports ObsaTo.Common
Imports WelroDex.Common
Imports WelroDex.CommonData

Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

#Region "Interpreter"

    Partial Public Class Interpreter

#Region "Class member variables"

        ''' <summary>
        ''' Handlers receive a whole-number percentage; nothing in this signature limits its range.
        ''' </summary>
        Public Delegate Sub ProgressChangedEventHandler(ByVal Percentage As Integer)

        Partial Private Class DayAllocationState
            Public AfterMinutes As Integer

            ''' <summary>
            ''' A Saturday, Sunday or public-holiday day: neither the per-pay nor the per-week
            ''' setting of the allocation applies to it.
            ''' </summary>
            Public Sub New(ByVal alloc_day As AllocDay)
                ' Passes False for both flags, so CritEnabled and IsLocked end up False.
                Me.New(alloc_day, False, False)
            End Sub

            ''' <summary>
            ''' Every field is first reset to a default and then copied from alloc_day. The
            ''' parameters overwrite the CritEnabled and IsLocked defaults, while ColumnIndex, Order
            ''' and Rank stay at -1.
            ''' </summary>
            Public Sub New(ByVal alloc_day As AllocDay, ByVal bCritEnabled As Boolean, ByVal bLocked As Boolean)
                CritTime = New Time
                CritEnabled = True
                IsLocked = False
                ColumnIndex = -1
                Order = -1
                Rank = -1
                IsVisible = False
                AfterMinutes = alloc_day.AftMins
                CritTime = alloc_day.CritTime
                Column = alloc_day.Col
                ColumnAfterMinutes = alloc_day.ColAftMins
                ' ColumnAfterCrit is copied only when UseCritTime is set; otherwise it keeps its
                ' earlier value.
                If alloc_day.UseCritTime Then
                    ColumnAfterCrit = alloc_day.ColAftCritTime
                End If
                CritEnabled = bCritEnabled
                IsLocked = bLocked
                IsVisible = alloc_day.NextDay
            End Sub
        End Class

        Private Class PeriodAllocation
            ''' <summary>
            ''' Array bounds here are upper indices, so this array holds 14 elements (0 to 13) and
            ''' each (1) array below holds two, all starting at zero.
            ''' </summary>
            Public DayBuckets As Integer() = New Integer(13) {}
            Public RangeBounds As Integer() = New Integer(1) {}
            Public Offset As Integer = 0
            Public HeadCounts As Integer() = New Integer(1) {}
            Public Head As Integer = 0
            Public TailCounts As Integer() = New Integer(1) {}
            Public Tail As Integer = 0
            Public Weights As Single() = New Single(1) {}
            Public Threshold As Single = 0.0F
            Public Ratios As Single() = New Single(1) {}
            Public Bias As Single = 0.0F
        End Class

        Private Class DepartmentSpread
            Public Label As String
            ''' <summary>
            ''' Fourteen scores, indices 0 to 13, each starting at 0.0.
            ''' </summary>
            Public Scores As Single() = New Single(13) {}
        End Class

#End Region

    End Class
    'Interpreter

#End Region

End Module
'modAPIAwardv2_0

End Namespace
