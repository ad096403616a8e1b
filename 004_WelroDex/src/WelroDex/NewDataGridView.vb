' Paints a data grid's empty background itself and controls its font through one property.
' PaintBackground fills the clip area with the parent's back color. If no row or column is
' visible, it outlines the whole grid in gray; otherwise it draws one gray line under the last
' visible row. FontForDisplay stores the font and pushes it to the base Font, while the shadowed
' Font setter ignores assignments made through this type.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class NewDataGridView

    Dim FontDisplay As New System.Drawing.Font("Microsoft Sans Serif", 10.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))

    Public Sub New()

        InitializeComponent()
        AppSettings.ControlHelpers.ApplyRebrandGridStyle(Me, False)
        Me.DoubleBuffered = True

    End Sub

    Protected Overrides Sub PaintBackground(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal gridBounds As System.Drawing.Rectangle)

        ' Without a parent there is no back color to use, so nothing is painted, not even the
        ' border.
        If MyBase.Parent Is Nothing Then
            Return
        End If

        Using backBrush As New SolidBrush(MyBase.Parent.BackColor)
            graphics.FillRectangle(backBrush, clipBounds)
        End Using

        ' Each ends as the index of its last visible item; -1 means none are visible.
        Dim rowIdx As Integer = -1
        Dim colIdx As Integer = -1

        ' Both scans run on every background paint, so their cost grows with the row and column
        ' counts.
        For i As Integer = 0 To Me.Rows.Count - 1
            If Me.Rows(i).Visible Then
                rowIdx = i
            End If
        Next i

        For col As Integer = 0 To Me.Columns.Count - 1
            If Me.Columns(col).Visible Then
                colIdx = col
            End If
        Next col

        If rowIdx = -1 OrElse colIdx = -1 Then
            Using borderPen As New Pen(Color.FromArgb(155, 155, 155))
                graphics.DrawRectangle(borderPen, gridBounds.Left, gridBounds.Top, gridBounds.Width - 1, gridBounds.Height - 1)
            End Using
            Return
        Else
            Dim rowBounds As Rectangle = Me.GetRowDisplayRectangle(rowIdx, True)
            Dim y As Integer = rowBounds.Bottom
            Dim colBounds As Rectangle = Me.GetColumnDisplayRectangle(colIdx, True)
            ' Subtracting 1 stops the line on the last pixel of the last visible column rather
            ' than one pixel past it.
            Dim x As Integer = colBounds.Right - 1
            Using linePen As New Pen(Color.FromArgb(155, 155, 155))
                graphics.DrawLine(linePen, 0, y, x, y)
            End Using
        End If
    End Sub

    Public Property FontForDisplay() As System.Drawing.Font
        Get
            Return Me.FontDisplay
        End Get
        Set(ByVal value As System.Drawing.Font)
            AppSettings.ControlHelpers.EnsureMontserratFont(value)
            Me.FontDisplay = value
            ' This sets the base Font directly, because the shadowed Font setter below does
            ' nothing.
            MyBase.Font = FontDisplay
        End Set
    End Property

    <EditorBrowsable(EditorBrowsableState.Never), _
    Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal value As Font)
        End Set
    End Property

End Class
End Namespace
