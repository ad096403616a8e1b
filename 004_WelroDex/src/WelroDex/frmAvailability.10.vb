' Nests two small helpers in the form: a tag that pairs an item index with an availability index,
' and a list view comparer that keeps a column and a sort order.
Option Explicit On
Option Strict On

Namespace WelroDex
Partial Public Class frmAvailability
    Inherits Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

    Public Class clsTag
        Public Sub New(ByVal ItemIndex As Integer, ByVal AvailabilityIndex As Integer)
            Me.ItemIndex = ItemIndex
            Me.AvailabilityIndex = AvailabilityIndex
        End Sub
        Public ItemIndex As Integer
        Public AvailabilityIndex As Integer
    End Class

    Partial Public Class ListViewItemComparer
        Implements IComparer
        Private _column As Integer
        Private _sortOrder As SortOrder
        ''' <summary>
        ''' Without arguments, the comparer starts on column 1 in ascending order.
        ''' </summary>
        Public Sub New()
            _column = 1
            _sortOrder = SortOrder.Ascending
        End Sub
        ''' <summary>
        ''' Stores the column and order exactly as given, with no range check.
        ''' </summary>
        Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
            _column = column
            _sortOrder = order
        End Sub

    End Class

End Class

End Namespace
