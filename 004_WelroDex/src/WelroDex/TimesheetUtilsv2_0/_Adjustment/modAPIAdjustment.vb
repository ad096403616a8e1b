' Reads and writes per-column hour adjustments kept as a list of entries, each with a column index
' and an adjustment value; the indexed property stands in for a lookup keyed by column.
Imports ObsaTo

Namespace WelroDex.TimesheetUtilsv2_0._Adjustment
Public Module modAPIAdjustment
    Public Property Hours(ByVal Adjustments As List(Of Core.Timesheet.Adjustment), ByVal ColIndex As Integer) As Single
        Get
            ' Only the first entry whose Index matches is used, and a column with no entry reads
            ' as 0.
            For i = 0 To Adjustments.Count - 1
                If Adjustments(i).Index = ColIndex Then Return Adjustments(i).Adjust
            Next
            Return 0
        End Get
        Set(ByVal value As Single)
            For i = 0 To Adjustments.Count - 1
                If Adjustments(i).Index = ColIndex Then
                    Adjustments(i).Adjust = value
                    Exit Property
                End If
            Next
            ' A nonzero value for a column with no entry is appended as a new entry; a zero is
            ' dropped, so a missing column and a zero adjustment read the same.
            If Not value = 0 Then
                Dim newAdjustment As New Core.Timesheet.Adjustment
                With newAdjustment
                    .Index = ColIndex
                    .Adjust = value
                End With
                Adjustments.Add(newAdjustment)
            End If
        End Set
    End Property


End Module
End Namespace
