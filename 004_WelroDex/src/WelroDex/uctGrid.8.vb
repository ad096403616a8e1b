Imports C1.Win.C1FlexGrid
Imports System.Drawing.Drawing2D
Imports WelroDex.uctGrid



Namespace WelroDex
Partial Public Class uctGrid
    Inherits System.Windows.Forms.UserControl

    Partial Public Class MyDataGridView
        Inherits DataGridView

        Public Event InterceptPaintBackground As InterceptPaintBackgroundEventHandler
        Public mColInfo As List(Of colInfo)
        Public msComboText As String

        Protected Overrides Sub PaintBackground(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal gridBounds As System.Drawing.Rectangle)
            Dim Intercept As Boolean = False
            RaiseEvent InterceptPaintBackground(graphics, clipBounds, gridBounds, Intercept)
            ' Default painting runs only when Intercept is still False after the event, so a host
            ' handler replaces the background entirely.
            If Intercept Then Exit Sub
            MyBase.PaintBackground(graphics, clipBounds, gridBounds)
        End Sub

        Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
            If keyData = Keys.Enter Then
                ' mColInfo is indexed by column, so it needs an entry per column; the lookup runs
                ' only when CurrentCell is set.
                If Me.CurrentCell IsNot Nothing AndAlso mColInfo(Me.CurrentCell.ColumnIndex).Type = enumType.EDITABLE_COMBO Then
                    'we will need to try and add this to the list.
                    msComboText = Trim(msComboText)
                    AddEditingItemToComboListIfRequired(True)
                End If
            End If
            ' Base handling still runs after the add, so Enter keeps its normal behaviour.
            Return MyBase.ProcessDialogKey(keyData)
        End Function

    End Class

End Class
End Namespace
