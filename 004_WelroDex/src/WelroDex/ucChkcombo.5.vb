Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Public Class ucChkcombo
    Inherits System.Windows.Forms.UserControl

    'paint a gradient background.
    Private Sub PaintGradientBackground(sender As Object, e As PaintEventArgs)
        Dim ctrl As Control = DirectCast(sender, Control)
        Dim colorTop As Color = Color.FromKnownColor(KnownColor.ControlLight)
        Dim colorBottom As Color = ColorTranslator.FromHtml("#BCD4EC")
        ' LinearGradientBrush needs a nonzero width and height, so a control with zero width or
        ' height throws here.
        Dim rect As Rectangle = New Rectangle(0, 0, ctrl.Width, ctrl.Height)
        rect = Rectangle.Round(rect)
        Dim gBrush As Brush
        gBrush = New LinearGradientBrush(rect, colorTop, colorBottom, LinearGradientMode.Vertical)

        e.Graphics.FillRectangle(gBrush, rect)
        gBrush.Dispose()
    End Sub

    Private Sub PaintPlaceholder(sender As Object, e As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Lines run from x to x + width, so the outline spans width + 1 pixels. A diameter above width
    ''' or height makes the corners overlap.
    ''' </summary>
    Public Shared Sub DrawRoundedRectangle(objGraphics As Graphics, m_intxAxis As Integer, m_intyAxis As Integer, m_intWidth As Integer, m_intHeight As Integer, m_diameter As Integer)

        ' The First arc is drawn at the left top most position, which is m_intxAxis and m_intyAxis. The angle for this arc is 180 degree to 270 degree.

        Dim m_objrectBounds As New RectangleF(m_intxAxis, m_intyAxis, m_intWidth, m_intHeight)
        Dim arcRect As RectangleF = New System.Drawing.RectangleF(m_objrectBounds.Location, New System.Drawing.SizeF(m_diameter, m_diameter))
        objGraphics.DrawArc(System.Drawing.Pens.Black, arcRect, 180, 90)

        ' Top side line connecting the first and second arc.

        objGraphics.DrawLine(System.Drawing.Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis)

        ' The Second arc is drawn at the right top most position, which is the right edge minus the diameter. The angle for this arc is 270 degree to 0 degree.

        arcRect.X = m_objrectBounds.Right - m_diameter

        objGraphics.DrawArc(System.Drawing.Pens.Black, arcRect, 270, 90)

        ' Right side line connecting the second and third arc.

        objGraphics.DrawLine(System.Drawing.Pens.Black, m_intxAxis + m_intWidth, m_intyAxis + CInt(m_diameter / 2), m_intxAxis + m_intWidth, m_intyAxis + m_intHeight - CInt(m_diameter / 2))

        ' The Third arc is drawn at the right bottom most position, which is the bottom edge minus the diameter. The angle for this arc is 0 degree to 90 degree.

        arcRect.Y = m_objrectBounds.Bottom - m_diameter

        objGraphics.DrawArc(System.Drawing.Pens.Black, arcRect, 0, 90)

        ' Bottom side line connecting the third and fourth arc.

        objGraphics.DrawLine(Pens.Black, m_intxAxis + CInt(m_diameter / 2), m_intyAxis + m_intHeight, m_intxAxis + m_intWidth - CInt(m_diameter / 2), m_intyAxis + m_intHeight)

        ' The Fourth arc is drawn at the left bottom most position. The angle for this arc is 90 degree to 180 degree.

        arcRect.X = m_objrectBounds.Left

        ' arcRect keeps Y at the bottom from the third arc, so the four arcs must be drawn in this
        ' order.
        objGraphics.DrawArc(System.Drawing.Pens.Black, arcRect, 90, 90)

        ' Left side line connecting the fourth and first arc.

        objGraphics.DrawLine(Pens.Black, m_intxAxis, m_intyAxis + CInt(m_diameter / 2), m_intxAxis, m_intyAxis + m_intHeight - CInt(m_diameter / 2))

    End Sub
    'toggle the list on click
    Private Sub ToggleDropdown(sender As Object, e As EventArgs) Handles _txtSelitemsDisplay.Click
        If (_isExpanded) Then
            Collapse()
        Else
            Expand()
        End If
    End Sub
    'handle a click away event
    Public Sub ClickedAway(sender As Object, e As EventArgs)
        If _isExpanded Then
            ' This reads a property whose name comes from the string table and compares its value
            ' by reference. The list stays open when that value is this control.
            If CallByName(sender, StringTable.StringTable.GetMessageText(29266), CallType.Get) IsNot Me Then
                Collapse()
            End If
        End If
    End Sub
    'Handles listbox click
    Private Sub SyncCheckedItems(sender As Object, e As EventArgs)
        Dim pos As Point = Me._ChkListBox.PointToClient(MousePosition())
        ' Runs only when the list is dropped and the click is right of X = 16. Clicks at X <= 16
        ' take the Else branch.
        If Not (Not _isDropped Or pos.X <= 16) Then
            DoHandler(False)
            'clear all checks
            Me._chkToggleAll.Checked = False
            If pos.X > 16 Then
                ' Every item is unchecked first, so the toggle below always leaves only the
                ' clicked item checked.
                For size As Integer = 0 To Me._ChkListBox.Items.Count - 1
                    SetSelItems(Me._ChkListBox.Items(size), size, False, True)
                    DoHandler(False)
                    Me._ChkListBox.SetItemChecked(size, False)
                Next
            End If
            DoHandler(True)
            ' SelectedIndex must be a valid index here, because -1 makes SetItemChecked throw.
            Me._ChkListBox.SetItemChecked(Me._ChkListBox.SelectedIndex, Not Me._ChkListBox.GetItemChecked(Me._ChkListBox.SelectedIndex))
            _isExpanded = False
            Me.Collapse()
        Else
            ' Setting -1 and then the old index makes the selection change again even when the
            ' same row was clicked.
            Dim selectedSize As Integer = Me._ChkListBox.SelectedIndex
            Me._ChkListBox.SelectedIndex = -1
            Me._ChkListBox.SelectedIndex = selectedSize
        End If
    End Sub

    Private Sub HandleLateBoundEvent(sender As Object, e As EventArgs)
        CallByName(sender, StringTable.StringTable.GetMessageText(27414), CallType.Get)
    End Sub
End Class
End Namespace
