' Provides a details-style list view that draws its own headers and cells, with an optional
' rounded outline along the bottom and per-cell checkboxes or images encoded in the last
' characters of subitem text. The drawing handlers paint headers and cells in the NewLook colours.
' WndProc filters three messages and draws the rounded outline after each paint. The mouse
' handlers record which cell was pressed, toggle cell checkboxes and raise the shadowing Click
' event with the column index. Column auto-sizing splits the width evenly and is skipped while the
' user drags a column border, which the width-changing handlers signal through _resizingcolumns.
Namespace WelroDex

    ''' <summary>
    ''' DefaultEvent points the designer at the shadowing Click event below, which carries the
    ''' clicked column instead of plain EventArgs.
    ''' </summary>
    <System.ComponentModel.DefaultEvent("Click")> Public Class NewListView
        ''' <summary>
        ''' Font as set through the Font property, before padding; header and cell text are drawn
        ''' with it, while the base control font is built from it plus _FontPadding.
        ''' </summary>
        Private _FontCustom As System.Drawing.Font
        ''' <summary>
        ''' Points added to _FontCustom's size when the base font is built; a 9-point font with
        ''' padding 2 makes an 11-point base font.
        ''' </summary>
        Private _FontPadding As Single
        ''' <summary>
        ''' Excludes _UseLastCharOfSubItemAsCheckboxStatus: both encode data in the end of the
        ''' subitem text, so setting either property to True clears the other.
        ''' </summary>
        Private _UseLast2CharsOfSubItemAsImageIndex As Boolean
        Private _UseLastCharOfSubItemAsCheckboxStatus As Boolean
        ''' <summary>
        ''' Set by ListMouseDown. At -1 a selected row is filled across every column; otherwise only
        ''' this column's cells of selected rows take the selection colour. Starts at 0 until a
        ''' mouse-down or FullRowSelect changes it.
        ''' </summary>
        Private ForcedHighlightColumn As Integer
        ''' <summary>
        ''' Kept apart from the base FullRowSelect; when True, ListMouseDown leaves
        ''' ForcedHighlightColumn as it is for hits on items.
        ''' </summary>
        Private _fullrowselect As Boolean
        Private _AutoAjustColumns As Boolean
        Private _padleft As Boolean
        ''' <summary>
        ''' When set, cell grid lines use this colour, and together with a RoundedBase other than
        ''' NONE it makes WndProc draw the rounded outline after painting.
        ''' </summary>
        Private _HeighlightBorderColor As Nullable(Of Color)
        ''' <summary>
        ''' Colour of the line above the first row when headers are hidden.
        ''' </summary>
        Private _HeighlightBorderColorTop As Nullable(Of Color)
        Private _roundedBase As RoundedBaseOptions
        ''' <summary>
        ''' True between the column width changing and changed events, so AutoSizeCols does nothing
        ''' while a column is being dragged.
        ''' </summary>
        Private _resizingcolumns As Boolean
        ''' <summary>
        ''' Shadows the inherited Click so that subscribers receive NewListViewArgs built from the
        ''' clicked column index.
        ''' </summary>
        Public Shadows Event Click As ClickEventHandler
        ''' <summary>
        ''' True only while the base WndProc handles message 15; the 8270 branch drops notifications
        ''' with code -12 at any other time.
        ''' </summary>
        Private _hideSizes As Boolean
        ''' <summary>
        ''' When True, unselected cells use each subitem's own BackColor and ForeColor instead of
        ''' the alternating-row or rebrand colours.
        ''' </summary>
        Public OverrideNewLookColor As Boolean

        Public Delegate Sub ClickEventHandler(ByVal sender As Object, ByVal e As modNewListView.NewListViewArgs)

        ''' <summary>
        ''' Mirrors the header of a native notification so WndProc can read Code from the message's
        ''' LParam; field order and sizes must match the native layout.
        ''' </summary>
        Public Structure NMHDR
            Friend HwndFrom As IntPtr
            Friend IdFrom As Integer
            Friend Code As Integer
        End Structure

        ''' <summary>
        ''' Chooses which bottom corners DrawRoundedBase rounds; with NONE, WndProc draws no outline
        ''' at all.
        ''' </summary>
        Public Enum RoundedBaseOptions
            NONE = 0
            LEFT_SIDE_ONLY = 1
            RIGHT_SIDE_ONLY = 2
            BOTH_SIDES = 3
        End Enum

        ''' <summary>
        ''' Used by AutoSizeCols to hide scroll bar 0 after the columns are resized.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("user32", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
        Private Shared Function ShowScrollBar(ByVal hWnd As IntPtr, ByVal wBar As Integer, ByVal bShow As Boolean) As Boolean
        End Function

        ''' <summary>
        ''' HasVerticalScrollStyle calls this with index -16 and tests one bit of the result.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("user32.dll", SetLastError:=True)>
        Private Shared Function GetWindowLong(ByVal hwnd As IntPtr, ByVal index As Integer) As Integer
        End Function

        Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Three messages get special handling and all others go straight to the base. For message
        ''' 15, _hideSizes is raised only around the base call, so notifications with code -12 that
        ''' arrive during it get through, and then the outline is drawn over what the base painted.
        ''' Message 515 is dropped in per-cell checkbox mode. For 8270, the header at LParam is read
        ''' and code -12 is dropped unless it comes inside that paint window.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Dim msg As Integer = m.Msg
            If msg = 15 Then
                _hideSizes = True
                ' Must stay between the two assignments; outside them the 8270 branch would drop
                ' every code -12 notification.
                MyBase.WndProc(m)
                _hideSizes = False
                If Me._HeighlightBorderColor.HasValue AndAlso Me._roundedBase <> RoundedBaseOptions.NONE Then
                    ' Drawn after the base call so the outline lies on top of the painted content;
                    ' with no border colour or with NONE nothing extra is drawn.
                    DrawRoundedBase(Me._HeighlightBorderColor.Value, Me._roundedBase)
                End If
                Return
            End If

            If msg = 515 Then
                ' In per-cell checkbox mode this message never reaches the base control; single
                ' clicks still go through ListMouseClick.
                If Me.CheckBoxes AndAlso Me._UseLastCharOfSubItemAsCheckboxStatus Then
                    Return
                End If
                MyBase.WndProc(m)
                Return
            End If

            If msg = 8270 Then
                ' Copies the native header from LParam into the managed NMHDR so that its Code can
                ' be tested.
                Dim header As NMHDR = CType(m.GetLParam(GetType(NMHDR)), NMHDR)
                If header.Code = -12 AndAlso Not _hideSizes Then
                    Return
                End If
                MyBase.WndProc(m)
                Return
            End If

            MyBase.WndProc(m)
        End Sub

        ''' <summary>
        ''' Draws on a Graphics from CreateGraphics rather than in a Paint event, so it must run
        ''' after the base has painted or it would be painted over. The rectangle is one pixel
        ''' narrower and shorter than the client area so the right and bottom edges fall inside it.
        ''' p_radio, 16 by default, is the size of the box each corner arc is drawn in.
        ''' </summary>
        Private Sub DrawRoundedBase(ByVal p_color As System.Drawing.Color, ByVal p_roundFLag As RoundedBaseOptions, Optional ByVal p_radio As Integer = 16)
            Using g As Graphics = Me.CreateGraphics()
                Dim rect As System.Drawing.Rectangle = Me.ClientRectangle
                Dim _rect As New System.Drawing.Rectangle(rect.Left, rect.Top, rect.Width - 1, rect.Height - 1)
                Using ss As System.Drawing.Drawing2D.GraphicsPath = GetRoundedBasePath(_rect, p_roundFLag, p_radio), borderPen As New System.Drawing.Pen(p_color), pixelBrush As New System.Drawing.SolidBrush(p_color)
                    ' Anti-aliasing is off so the outline lands on whole pixels. Each rounded
                    ' corner then gets one extra pixel 2 in from its side and 3 up from the
                    ' bottom; with a 200x100 client area the right one is at (197, 97).
                    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
                    g.DrawPath(borderPen, ss)
                    If p_roundFLag = RoundedBaseOptions.LEFT_SIDE_ONLY OrElse p_roundFLag = RoundedBaseOptions.BOTH_SIDES Then
                        g.FillRectangle(pixelBrush, rect.Left + 2, rect.Height - 3, 1, 1)
                    End If
                    If p_roundFLag = RoundedBaseOptions.RIGHT_SIDE_ONLY OrElse p_roundFLag = RoundedBaseOptions.BOTH_SIDES Then
                        g.FillRectangle(pixelBrush, rect.Width - 3, rect.Height - 3, 1, 1)
                    End If
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Any value other than LEFT_SIDE_ONLY or RIGHT_SIDE_ONLY, NONE included, gives the
        ''' both-sides path; WndProc does not call for NONE.
        ''' </summary>
        Private Function GetRoundedBasePath(ByVal p_rectangle As Rectangle, ByVal p_roundFLag As RoundedBaseOptions, ByVal p_radio As Integer) As System.Drawing.Drawing2D.GraphicsPath
            Dim roundFlag As RoundedBaseOptions = p_roundFLag
            If roundFlag = RoundedBaseOptions.LEFT_SIDE_ONLY Then
                Return GetLeftRoundedPath(p_rectangle, p_radio)
            ElseIf roundFlag = RoundedBaseOptions.RIGHT_SIDE_ONLY Then
                Return GetRightRoundedPath(p_rectangle, p_radio)
            Else
                Return GetBothRoundedPath(p_rectangle, p_radio)
            End If
        End Function

        ''' <summary>
        ''' Builds an open path down the left edge, through an arc in a p_radio-sized box at the
        ''' bottom-left corner, and then along the bottom to the right edge; there is no top or
        ''' right line. For a 0,0,199,99 rectangle and radius 16, the left line ends at y 83 and the
        ''' bottom line starts at x 16.
        ''' </summary>
        Private Function GetLeftRoundedPath(ByVal p_rect As Rectangle, ByVal p_radio As Integer) As System.Drawing.Drawing2D.GraphicsPath
            Dim p_shape As New System.Drawing.Drawing2D.GraphicsPath()
            Dim p_arch As New System.Drawing.RectangleF(p_rect.Left, p_rect.Bottom - p_radio, p_radio, p_radio)
            p_shape.AddLine(p_rect.Left, p_rect.Top, p_rect.Left, p_rect.Bottom - p_radio)
            ' Sweeps -90 degrees from 180 to 90, from the box's left midpoint round to its bottom
            ' midpoint, so the curve turns the downward line toward the bottom edge.
            p_shape.AddArc(p_arch, 180, -90)
            p_shape.AddLine(p_rect.Left + p_radio, p_rect.Bottom, p_rect.Right, p_rect.Bottom)
            Return p_shape
        End Function

        ''' <summary>
        ''' Mirror of the left path: down the right edge, an arc from 0 to 90 degrees in the
        ''' bottom-right p_radio box, then along the bottom to the left edge.
        ''' </summary>
        Private Function GetRightRoundedPath(ByVal p_rect As Rectangle, ByVal p_radio As Integer) As System.Drawing.Drawing2D.GraphicsPath
            Dim p_shape As New System.Drawing.Drawing2D.GraphicsPath()
            Dim p_arch As New System.Drawing.RectangleF(p_rect.Right - p_radio, p_rect.Bottom - p_radio, p_radio, p_radio)
            p_shape.AddLine(p_rect.Right, p_rect.Top, p_rect.Right, p_rect.Bottom - p_radio)
            p_shape.AddArc(p_arch, 0, 90)
            p_shape.AddLine(p_rect.Right - p_radio, p_rect.Bottom, p_rect.Left, p_rect.Bottom)
            Return p_shape
        End Function

        ''' <summary>
        ''' Starts like the right-side path but stops the bottom line p_radio short of the left
        ''' edge. It then reuses the arc box, moved to the left edge, for the bottom-left corner and
        ''' runs up the left edge, giving one open U-shaped figure with no top line.
        ''' </summary>
        Private Function GetBothRoundedPath(ByVal p_rect As Rectangle, ByVal p_radio As Integer) As System.Drawing.Drawing2D.GraphicsPath
            Dim p_shape As New System.Drawing.Drawing2D.GraphicsPath()
            Dim p_arch As New System.Drawing.RectangleF(p_rect.Right - p_radio, p_rect.Bottom - p_radio, p_radio, p_radio)
            p_shape.AddLine(p_rect.Right, p_rect.Top, p_rect.Right, p_rect.Bottom - p_radio)
            p_shape.AddArc(p_arch, 0, 90)
            p_shape.AddLine(p_rect.Right - p_radio, p_rect.Bottom, p_rect.Left + p_radio, p_rect.Bottom)
            ' Only X changes; the box keeps its bottom position and size, so the second arc
            ' mirrors the first.
            p_arch.X = p_rect.Left
            p_shape.AddArc(p_arch, 90, 90)
            p_shape.AddLine(p_rect.Left, p_rect.Bottom - p_radio, p_rect.Left, p_rect.Top)
            Return p_shape
        End Function

        ''' <summary>
        ''' Setting it calls Refresh so that WndProc's paint handling redraws the outline with the
        ''' new option.
        ''' </summary>
        Public Property RoundedBase() As RoundedBaseOptions
            Get
                Return Me._roundedBase
            End Get
            Set(ByVal value As RoundedBaseOptions)
                Me._roundedBase = value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Only AutoSizeColumnsIfEnabled reads this; setting it does not resize the columns by
        ''' itself.
        ''' </summary>
        Public Property AutoSizeColumns() As Boolean
            Get
                Return Me._AutoAjustColumns
            End Get
            Set(ByVal value As Boolean)
                Me._AutoAjustColumns = value
            End Set
        End Property

        ''' <summary>
        ''' When True, header text and plain cell text are drawn left-aligned, cells with a 5-pixel
        ''' inset, instead of centred.
        ''' </summary>
        Public Property ForceLeftAlign() As Boolean
            Get
                Return Me._padleft
            End Get
            Set(ByVal value As Boolean)
                Me._padleft = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows the base property and is stored separately. Turning it on resets
        ''' ForcedHighlightColumn to -1 so selected rows are filled across every column; turning it
        ''' off keeps that value until the next mouse-down.
        ''' </summary>
        Public Shadows Property FullRowSelect() As Boolean
            Get
                Return Me._fullrowselect
            End Get
            Set(ByVal value As Boolean)
                Me._fullrowselect = value
                If Me._fullrowselect Then ForcedHighlightColumn = -1
            End Set
        End Property

        ''' <summary>
        ''' Both suffix modes read the same subitem text, so turning this one on turns the checkbox
        ''' mode off.
        ''' </summary>
        Public Property UseLast2CharsOfSubItemAsImageIndex() As Boolean
            Get
                Return Me._UseLast2CharsOfSubItemAsImageIndex
            End Get
            Set(value As Boolean)
                Me._UseLast2CharsOfSubItemAsImageIndex = value
                If Me._UseLast2CharsOfSubItemAsImageIndex Then
                    Me._UseLastCharOfSubItemAsCheckboxStatus = False
                End If
            End Set
        End Property

        Public Property UseLastCharOfSubItemAsCheckboxStatus() As Boolean
            Get
                Return Me._UseLastCharOfSubItemAsCheckboxStatus
            End Get
            Set(value As Boolean)
                Me._UseLastCharOfSubItemAsCheckboxStatus = value
                If Me._UseLastCharOfSubItemAsCheckboxStatus Then
                    Me._UseLast2CharsOfSubItemAsImageIndex = False
                End If
            End Set
        End Property

        ''' <summary>
        ''' Default property, indexed as (column, row). In per-cell checkbox mode, column 0 maps to
        ''' the item's own Checked and other columns to the last character of the subitem text,
        ''' where any digit other than 0 means checked. Without that mode the column is ignored and
        ''' the row's Checked is used. Without CheckBoxes, get always returns False and set only
        ''' refreshes.
        ''' </summary>
        Default Public Property ItemChecked(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer) As Boolean
            Get
                Dim subItemText As String, data As Integer
                If Me.CheckBoxes AndAlso Me._UseLastCharOfSubItemAsCheckboxStatus Then
                    If ColumnIndex = 0 Then
                        Return Me.Items(RowIndex).Checked
                    End If
                    data = 0
                    subItemText = Me.Items(RowIndex).SubItems(ColumnIndex).Text
                    ' For "Bob1" the last character parses to 1, so the cell reads as checked; for
                    ' "Bob" TryParse fails, data stays 0 and the cell reads as unchecked.
                    If subItemText.Length > 0 Then Integer.TryParse(subItemText.Substring(subItemText.Length - 1, 1), data)
                    Return data <> 0
                ElseIf Me.CheckBoxes Then
                    Return Me.Items(RowIndex).Checked
                Else
                    Return False
                End If
            End Get
            Set(value As Boolean)
                If Me.CheckBoxes AndAlso Me._UseLastCharOfSubItemAsCheckboxStatus Then
                    If ColumnIndex = 0 Then
                        Me.Items(RowIndex).Checked = value
                    Else
                        Dim str As String = _
                            Me.Items(RowIndex).SubItems(ColumnIndex).Text
                        If str.Length > 0 Then
                            ' Whatever the last character is gets overwritten with 1 or 0: "Bob0"
                            ' set to True becomes "Bob1", and "Bob" would become "Bo1". Empty text
                            ' is left as it is.
                            Me.Items(RowIndex).SubItems(ColumnIndex).Text = str.Substring(0, str.Length - 1) & If(value, "1", "0")
                        End If
                    End If
                ElseIf Me.CheckBoxes Then
                    Me.Items(RowIndex).Checked = value
                End If
                ' Refresh redraws the checkbox images, which DrawSubItemCell derives from the same
                ' text.
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Outside per-cell checkbox mode, returns a new list holding the base control's checked
        ''' items. In that mode it builds new ListViewItem copies: one per checked row for column 0,
        ''' then one per checked cell for each further column, scanned column by column, so one row
        ''' can give several entries. Cell copies take the subitem's colours and tag, and its text
        ''' minus the last (flag) character. If CheckBoxes is off, ItemChecked reports False and the
        ''' list stays empty.
        ''' </summary>
        Public Shadows Function CheckedItems() As List(Of ListViewItem)
            Dim listViewItems As List(Of ListViewItem) = New List(Of ListViewItem)()
            If Not Me._UseLastCharOfSubItemAsCheckboxStatus Then
                For o As Integer = 0 To MyBase.CheckedItems.Count - 1
                    listViewItems.Add(MyBase.CheckedItems(o))
                Next
            Else
                For index As Integer = 0 To Me.Columns.Count - 1

                    If (index = 0) Then
                        For j As Integer = 0 To Me.Items.Count - 1
                            If Me.ItemChecked(index, j) Then
                                Dim newItem As ListViewItem = New ListViewItem()
                                newItem.BackColor = Me.Items(j).BackColor
                                newItem.Checked = True
                                newItem.ForeColor = Me.Items(j).ForeColor
                                newItem.Text = Me.Items(j).Text
                                newItem.Tag = Me.Items(j).Tag
                                listViewItems.Add(newItem)
                            End If
                        Next
                    Else
                        For j As Integer = 0 To Me.Items.Count - 1
                            ' Rows with no subitems beyond the main item, or too few for this
                            ' column, are skipped, so SubItems(index) stays in range.
                            If Me.Items(j).SubItems.Count > 1 Then
                                If Not (index >= Me.Items(j).SubItems.Count) Then
                                    If (Me.ItemChecked(index, j)) Then
                                        Dim newItem As ListViewItem = New ListViewItem()
                                        newItem.BackColor = Me.Items(j).SubItems(index).BackColor
                                        newItem.Checked = True
                                        newItem.ForeColor = Me.Items(j).SubItems(index).ForeColor
                                        newItem.Text = Me.Items(j).SubItems(index).Text.Substring(0, Me.Items(j).SubItems(index).Text.Length - 1)
                                        newItem.Tag = Me.Items(j).SubItems(index).Tag
                                        listViewItems.Add(newItem)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            Return listViewItems
        End Function

        ''' <summary>
        ''' Read from HeaderStyle. Each time it is set True, an empty-titled column is also added;
        ''' setting it False makes headers Clickable and leaves that column in place.
        ''' </summary>
        Public Property HideHeaders() As Boolean
            Get
                Return Me.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    MyBase.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
                    MyBase.Columns.Add("")
                Else
                    MyBase.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Clickable
                End If
            End Set
        End Property

        ''' <summary>
        ''' Rebuilds the base font from _FontCustom's family name and style, with its size plus the
        ''' new padding, so Font must already be set. A 10-point custom font with padding 1.5 gives
        ''' an 11.5-point base font.
        ''' </summary>
        Public Property FontPaddingPoints() As Single
            Get
                Return Me._FontPadding
            End Get
            Set(ByVal value As Single)
                Me._FontPadding = value
                MyBase.Font = New System.Drawing.Font(Me._FontCustom.FontFamily.Name, Me._FontCustom.Size + Me._FontPadding, Me._FontCustom.Style)
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Nothing puts the default grid line colour back in DrawSubItemCell and turns off the
        ''' rounded outline.
        ''' </summary>
        Public Property BorderColor() As Nullable(Of Color)
            Get
                Return Me._HeighlightBorderColor
            End Get
            Set(ByVal value As Nullable(Of Color))
                Me._HeighlightBorderColor = value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Used only for the first row's top line when headers are hidden; Nothing falls back to
        ''' the cell grid pen.
        ''' </summary>
        Public Property TopBorderColor() As Nullable(Of Color)
            Get
                Return Me._HeighlightBorderColorTop
            End Get
            Set(ByVal value As Nullable(Of Color))
                Me._HeighlightBorderColorTop = value
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Shadows the base Font. The getter returns the unpadded font used to draw text. The
        ''' setter passes the value to EnsureMontserratFont, stores it, and gives the base control a
        ''' copy enlarged by FontPaddingPoints.
        ''' </summary>
        Public Overloads Property Font() As System.Drawing.Font
            Get
                Return Me._FontCustom
            End Get
            Set(ByVal value As System.Drawing.Font)
                AppSettings.ControlHelpers.EnsureMontserratFont(value)
                Me._FontCustom = value
                MyBase.Font = New System.Drawing.Font(Me._FontCustom.FontFamily.Name, Me._FontCustom.Size + Me._FontPadding, Me._FontCustom.Style)
                Me.Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Always reports Details, and is hidden from the property grid, IntelliSense and designer
        ''' serialization.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Overloads ReadOnly Property View() As System.Windows.Forms.View
            Get
                Return System.Windows.Forms.View.Details
            End Get
        End Property

        ''' <summary>
        ''' Always reports True, with the same hiding as View.
        ''' </summary>
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> Public Overloads ReadOnly Property OwnerDraw() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Paints one column header: a GRID_TITLE_BG fill, a top line, a left line for column 0
        ''' only, and a right line one pixel inside the cell. A bottom line is added when the list
        ''' is empty, or when the column index is at or beyond the first row's subitem count; for
        ''' example column 2 gets one when row 0 has 2 subitem entries including its main item.
        ''' </summary>
        Private Sub DrawHeaderCell(sender As Object, e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs)
            Dim linePen As System.Drawing.Pen = New Pen(NewLook.Colours.modNewLookColours.GRID_LINE_COLUMN_HEADER)
            Dim rightEdge As Integer = e.Bounds.Right
            Dim headerBounds As System.Drawing.Rectangle = e.Bounds
            Dim textFormat As StringFormat

            Using titleBrush As New SolidBrush(NewLook.Colours.modNewLookColours.GRID_TITLE_BG)
                e.Graphics.FillRectangle(titleBrush, New Rectangle(headerBounds.Left, headerBounds.Top, rightEdge - headerBounds.Left, headerBounds.Height))
            End Using
            e.Graphics.DrawLine(linePen, headerBounds.Left, headerBounds.Top, headerBounds.Right, headerBounds.Top)
            If e.ColumnIndex = 0 Then
                e.Graphics.DrawLine(linePen, headerBounds.Left, headerBounds.Top, headerBounds.Left, headerBounds.Bottom)
            End If
            e.Graphics.DrawLine(linePen, rightEdge - 1, headerBounds.Top, rightEdge - 1, headerBounds.Bottom)

            If Me.Items.Count = 0 Then
                e.Graphics.DrawLine(linePen, headerBounds.Left, headerBounds.Bottom - 1, rightEdge - 1, headerBounds.Bottom - 1)
            ElseIf Me.Columns.Count > 1 AndAlso Me.Items.Count > 0 Then
                If Me.Items(0) IsNot Nothing Then
                    Dim subItemCount As Integer = Me.Items(0).SubItems.Count
                    If e.ColumnIndex >= subItemCount Then
                        e.Graphics.DrawLine(linePen, headerBounds.Left, headerBounds.Bottom - 1, rightEdge - 1, headerBounds.Bottom - 1)
                    End If
                End If
            End If

            textFormat = New StringFormat()
            If Me._padleft Then
                textFormat.Alignment = StringAlignment.Near
            Else
                textFormat.Alignment = StringAlignment.Center
            End If
            textFormat.LineAlignment = StringAlignment.Center

            ' Rebrand mode uses GRID_TITLE_FG and otherwise the text is black; it is drawn with
            ' _FontCustom, not the padded base font.
            Using textBrush As New SolidBrush(If(modRebrand.ENABLE_REBRAND, NewLook.Colours.modNewLookColours.GRID_TITLE_FG, Color.Black))
                e.Graphics.DrawString(e.Header.Text, Me._FontCustom, textBrush, e.Bounds, textFormat)
            End Using
            linePen.Dispose()
            textFormat.Dispose()
        End Sub

        ''' <summary>
        ''' Paints one cell in stages: background fill, grid lines, then either an image slot with
        ''' text or plain text. Grid lines use BorderColor when it is set. Odd rows (1, 3, ...) get
        ''' ALT_ROW unless the cell is selected or OverrideNewLookColor applies.
        ''' </summary>
        Private Sub DrawSubItemCell(sender As Object, e As System.Windows.Forms.DrawListViewSubItemEventArgs)
            Dim isAltRow As Boolean = e.ItemIndex Mod 2 = 1
            Dim linePen As Pen = New Pen(NewLook.Colours.modNewLookColours.GRID_LINE_COLUMN_HEADER)
            If Me._HeighlightBorderColor.HasValue Then
                linePen.Dispose()
                linePen = New Pen(Me._HeighlightBorderColor.Value)
            End If

            Dim textColor As System.Drawing.Color = Color.Black
            If modRebrand.ENABLE_REBRAND Then
                textColor = NewLook.Colours.modNewLookColours.REBRAND_FG
            End If

            Dim rightEdge As Integer = e.Bounds.Right
            ' For a row with no subitems in a multi-column list, the fill and right line of column
            ' 0 stop at the first column's width; with a 120-pixel first column the line is at x
            ' 119.
            If Me.Columns.Count > 1 AndAlso e.ColumnIndex = 0 AndAlso e.Item.SubItems.Count - 1 = 0 Then
                rightEdge = Me.Columns(0).Width
            End If

            Dim cellBounds As Rectangle = e.Bounds

            Dim fillColor As Color? = Nothing
            ' Order of choice: selection (the whole row when ForcedHighlightColumn is -1,
            ' otherwise only that column), then the subitem's own colours under
            ' OverrideNewLookColor, then the alternating row colour, then the rebrand background.
            ' With none of these the cell is not filled.
            If e.Item.Selected AndAlso (Me.ForcedHighlightColumn = -1 OrElse e.ColumnIndex = Me.ForcedHighlightColumn) Then
                fillColor = NewLook.Colours.modNewLookColours.SELECTED_ROW
            ElseIf Me.OverrideNewLookColor Then
                fillColor = e.Item.SubItems(e.ColumnIndex).BackColor
                textColor = e.Item.SubItems(e.ColumnIndex).ForeColor
            ElseIf isAltRow Then
                fillColor = NewLook.Colours.modNewLookColours.ALT_ROW
            ElseIf modRebrand.ENABLE_REBRAND Then
                fillColor = NewLook.Colours.modNewLookColours.REBRAND_BG
            End If
            If fillColor.HasValue Then
                Using fillBrush As New SolidBrush(fillColor.Value)
                    e.Graphics.FillRectangle(fillBrush, New Rectangle(cellBounds.Left, cellBounds.Top, rightEdge - cellBounds.Left, cellBounds.Height))
                End Using
            End If

            ' With headers hidden, row 0 draws the top border that the header line would otherwise
            ' give.
            If e.ItemIndex = 0 AndAlso Me.HideHeaders Then
                If Me._HeighlightBorderColorTop.HasValue Then
                    Using topPen As New Pen(Me._HeighlightBorderColorTop.Value)
                        e.Graphics.DrawLine(topPen, cellBounds.Left, cellBounds.Top, cellBounds.Right, cellBounds.Top)
                    End Using
                Else
                    e.Graphics.DrawLine(linePen, cellBounds.Left, cellBounds.Top, cellBounds.Right, cellBounds.Top)
                End If
            End If

            If e.ColumnIndex = 0 Then
                e.Graphics.DrawLine(linePen, cellBounds.Left, cellBounds.Top, cellBounds.Left, cellBounds.Bottom)
            End If
            e.Graphics.DrawLine(linePen, rightEdge - 1, cellBounds.Top, rightEdge - 1, cellBounds.Bottom)

            ' The last row closes the grid with a bottom line.
            If e.ItemIndex = Me.Items.Count - 1 Then
                e.Graphics.DrawLine(linePen, cellBounds.Left, cellBounds.Bottom, rightEdge - 1, cellBounds.Bottom)
            End If

            ' A row longer than the one above draws top lines for the columns that row lacks; if
            ' row 3 has 2 subitem entries and row 4 has 4, row 4 draws them on columns 2 and 3.
            If Me.Columns.Count > 1 AndAlso e.ItemIndex > 0 Then
                Dim previousCount As Integer = Me.Items(e.ItemIndex - 1).SubItems.Count
                If e.ColumnIndex >= previousCount Then
                    e.Graphics.DrawLine(linePen, cellBounds.Left, cellBounds.Top, rightEdge - 1, cellBounds.Top)
                End If
            End If

            ' In the same way, columns at or beyond the next row's subitem count get a bottom
            ' line.
            If Me.Columns.Count > 1 AndAlso e.ItemIndex < Me.Items.Count - 1 Then
                Dim nextCount As Integer = Me.Items(e.ItemIndex + 1).SubItems.Count
                If e.ColumnIndex >= nextCount Then
                    e.Graphics.DrawLine(linePen, cellBounds.Left, cellBounds.Bottom, rightEdge - 1, cellBounds.Bottom)
                End If
            End If

            Dim textFormat As StringFormat = New StringFormat()

            ' Taken for column 0 when CheckBoxes is on, for any cell when the item has an
            ' ImageList, and for every cell in per-cell checkbox mode. Here a 20-pixel image slot
            ' is kept at the left of the cell even when no image is chosen, and the text is
            ' left-aligned after it.
            If (Me.CheckBoxes AndAlso e.ColumnIndex = 0) OrElse e.Item.ImageList IsNot Nothing OrElse (Me.CheckBoxes AndAlso Me._UseLastCharOfSubItemAsCheckboxStatus) Then
                Dim cellText As String = e.SubItem.Text
                Dim img As System.Drawing.Bitmap = Nothing

                If Me.CheckBoxes AndAlso Me._UseLastCharOfSubItemAsCheckboxStatus Then
                    If e.ColumnIndex = 0 Then
                        If e.Item.Checked Then
                            img = AppResources.ImageResources.Checked_Checkbox_Black
                        Else
                            img = AppResources.ImageResources.Unchecked_Checkbox_Black
                        End If
                    Else
                        Dim checkValue As Integer = 0
                        If cellText.Length > 0 Then
                            ' When the last character parses, it chooses the box image and is cut
                            ' from the shown text, so "Bob1" shows a checked box and "Bob". When
                            ' it does not parse, no box image is chosen and the full text is
                            ' shown.
                            If Integer.TryParse(cellText.Substring(cellText.Length - 1, 1), checkValue) Then
                                If checkValue <> 0 Then
                                    img = AppResources.ImageResources.Checked_Checkbox_Black
                                Else
                                    img = AppResources.ImageResources.Unchecked_Checkbox_Black
                                End If
                                cellText = cellText.Substring(0, cellText.Length - 1)
                            End If
                        End If
                    End If
                ElseIf Me.CheckBoxes Then
                    If e.Item.Checked Then
                        img = AppResources.ImageResources.Checked_Checkbox_Black
                    Else
                        img = AppResources.ImageResources.Unchecked_Checkbox_Black
                    End If
                ElseIf e.ColumnIndex = 0 Then
                    ' Column 0 uses the item's ImageIndex in its ImageList; -1 leaves the slot
                    ' blank.
                    If e.Item.ImageIndex <> -1 Then
                        img = CType(e.Item.ImageList.Images(e.Item.ImageIndex), Bitmap)
                    End If
                ElseIf Me._UseLast2CharsOfSubItemAsImageIndex Then
                    Dim imageIndex As Integer = -1
                    If cellText.Length > 1 Then
                        ' The last two characters are taken as an image index: "Bob07" shows image
                        ' 7 beside "Bob". An index outside the image list, such as "-1", draws no
                        ' image, and the suffix is still removed.
                        If Integer.TryParse(cellText.Substring(cellText.Length - 2, 2), imageIndex) Then
                            If imageIndex >= 0 AndAlso imageIndex < e.Item.ImageList.Images.Count Then
                                img = CType(e.Item.ImageList.Images(imageIndex), Bitmap)
                            End If
                            cellText = cellText.Substring(0, cellText.Length - 2)
                        End If
                    End If
                End If

                Dim imageLeft As Integer = e.Bounds.Left + 4
                Dim imageSize As Integer = 20
                Dim imageGap As Integer = 4
                ' Centres the image vertically: for a 30-pixel-high cell at Y 60, imageTop is 60 +
                ' (30 - 20) / 2 = 65.
                Dim imageTop As Integer = CInt(e.Bounds.Y + (e.Bounds.Height - imageSize) / 2)
                ' When no image was chosen, a blank 1x1 bitmap is drawn instead, so the two calls
                ' below always get a bitmap.
                If img Is Nothing Then img = New Bitmap(1, 1)
                ColorImaging.UiHelpers.DrawImageWithReplacedColor(e.Graphics, img, New Rectangle(imageLeft, imageTop, imageSize, imageSize), Color.Black)
                img.Dispose()

                textFormat.Alignment = StringAlignment.Near
                textFormat.LineAlignment = StringAlignment.Center
                Dim textLeft As Integer = imageLeft + imageSize + imageGap
                ' The text runs from after the image gap to the cell's right edge; for a cell from
                ' x 100 to 250, textLeft is 128 and the width 122.
                Dim textWidth As Integer = e.Bounds.Right - imageLeft - imageSize - imageGap
                Using textBrush As New SolidBrush(textColor)
                    e.Graphics.DrawString(cellText, Me._FontCustom, textBrush, New Rectangle(textLeft, e.Bounds.Y, textWidth, e.Bounds.Height), textFormat)
                End Using
            Else
                ' Plain text: ForceLeftAlign insets the text by 5 pixels and aligns it left;
                ' otherwise it is centred in the whole cell.
                Dim textBounds As Rectangle = e.Bounds
                If Me._padleft Then
                    textBounds = New Rectangle(textBounds.X + 5, textBounds.Y, textBounds.Width - 5, textBounds.Height)
                    textFormat.Alignment = StringAlignment.Near
                Else
                    textFormat.Alignment = StringAlignment.Center
                End If
                textFormat.LineAlignment = StringAlignment.Center
                Using textBrush As New SolidBrush(textColor)
                    e.Graphics.DrawString(e.SubItem.Text, Me._FontCustom, textBrush, textBounds, textFormat)
                End Using
            End If
            linePen.Dispose()
            textFormat.Dispose()
        End Sub

        ''' <summary>
        ''' Returns False for a disposed control without touching its handle; otherwise it reads the
        ''' value at index -16 through GetWindowLong and tests bit &amp;H200000.
        ''' </summary>
        Friend Shared Function HasVerticalScrollStyle(ByVal control As Control) As Boolean
            Dim retval As Boolean = Nothing
            Select Case control.IsDisposed
                Case True
                    retval = False
                Case Else
                    retval = (GetWindowLong(control.Handle, -16) And &H200000) <> 0
            End Select
            Return retval
        End Function

        ''' <summary>
        ''' Splits the width evenly among the columns by integer division, and the last column takes
        ''' the remainder so the widths add up exactly. The width is Me.Width, less the system
        ''' vertical scroll bar width when HasVerticalScrollStyle is True; 302 over 4 columns gives
        ''' 75, 75, 75 and 77. Returns at once while a column is being dragged, and the static
        ''' isRunning flag skips the body if it is entered again during the resize.
        ''' </summary>
        Public Sub AutoSizeCols()
            If Me._resizingcolumns Then
                Return
            End If
            Me.BeginUpdate()
            Static isRunning As Boolean = False
            If Not isRunning Then
                isRunning = True
                ' The border style is set on every call: FixedSingle in the designer, None at run
                ' time.
                If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
                    Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                Else
                    Me.BorderStyle = System.Windows.Forms.BorderStyle.None
                End If
                If Me.Columns.Count > 0 Then
                    Me.SuspendLayout()
                    Dim width As Integer = Me.Width
                    If HasVerticalScrollStyle(Me) Then
                        width = width - SystemInformation.VerticalScrollBarWidth
                    End If
                    Dim columnWidth As Integer = width \ Me.Columns.Count
                    Dim total As Integer = 0
                    For index As Integer = 0 To Me.Columns.Count - 2
                        Me.Columns(index).Width = columnWidth
                        total = total + columnWidth
                    Next
                    Me.Columns(Me.Columns.Count - 1).Width = width - total
                    If Not Me.IsDisposed Then
                        Try
                            ' Any exception from hiding the scroll bar is caught and ignored, so
                            ' the resize still finishes.
                            ShowScrollBar(Me.Handle, 0, False)
                        Catch ex As Exception
                        End Try
                    End If
                End If
                Me.ResumeLayout()
                isRunning = False
            End If
            Me.EndUpdate()
        End Sub

        ''' <summary>
        ''' Event handler that resizes the columns only when AutoSizeColumns is on.
        ''' </summary>
        Private Sub AutoSizeColumnsIfEnabled(ByVal sender As Object, ByVal e As System.EventArgs)
            If Me._AutoAjustColumns Then
                Me.AutoSizeCols()
            End If
        End Sub

        ''' <summary>
        ''' Finds the clicked column from the hit subitem's position in its row. With CheckBoxes on,
        ''' a click in column 0 that is not on the state image toggles the row's Checked. In other
        ''' columns under per-cell checkbox mode the last character flips, a "1" becoming "0" and
        ''' anything else "1", so "Bob0" becomes "Bob1" and back.
        ''' </summary>
        Private Sub ListMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim hititem As ListViewHitTestInfo = Me.HitTest(e.X, e.Y)
            Dim column As Integer
            Dim cellText As String
            If hititem.Item Is Nothing Then Exit Sub
            column = hititem.Item.SubItems.IndexOf(hititem.SubItem)
            ' IndexOf gives -1 when no subitem was hit, and then no Click is raised.
            If column = -1 Then Exit Sub
            If Me.CheckBoxes Then
                If column = 0 Then
                    If hititem.Location <> ListViewHitTestLocations.StateImage Then
                        hititem.Item.Checked = Not hititem.Item.Checked
                    End If
                ElseIf Me._UseLastCharOfSubItemAsCheckboxStatus Then
                    cellText = hititem.Item.SubItems(column).Text
                    If cellText.Length > 0 Then
                        cellText = cellText.Substring(0, cellText.Length - 1) & If(cellText.Substring(cellText.Length - 1) <> "1", "1", "0")
                        hititem.Item.SubItems(column).Text = cellText
                        Me.Refresh()
                    End If
                End If
            End If

            RaiseEvent Click(Me, New modNewListView.NewListViewArgs(column))
        End Sub

        ''' <summary>
        ''' Records the column of the pressed cell for selection highlighting, or -1 when no item is
        ''' under the pointer so that a later selection fills whole rows. With FullRowSelect on, a
        ''' hit on an item leaves the value unchanged.
        ''' </summary>
        Private Sub ListMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim hititem As ListViewHitTestInfo
            hititem = Me.HitTest(e.X, e.Y)
            If hititem.Item IsNot Nothing Then
                If Me._fullrowselect Then
                    Return
                End If
                Me.ForcedHighlightColumn = hititem.Item.SubItems.IndexOf(hititem.SubItem)
            Else
                Me.ForcedHighlightColumn = -1
            End If
        End Sub

        ''' <summary>
        ''' Together with ColumnWidthChangedHandler it marks a user column resize, and AutoSizeCols
        ''' returns early while the flag is set.
        ''' </summary>
        Private Sub ColumnWidthChangingHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangingEventArgs)
            Me._resizingcolumns = True
        End Sub

        Private Sub ColumnWidthChangedHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
            Me._resizingcolumns = False
        End Sub

        ''' <summary>
        ''' When the colour changes, a 1x1 bitmap of that colour is set as a tiled background image
        ''' before the base colour is stored; setting the same colour again only reassigns the base
        ''' value.
        ''' </summary>
        Public Overrides Property BackColor() As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(ByVal value As Color)
                ' Compared before the base value is updated; after that assignment the two would
                ' always be equal.
                If value <> MyBase.BackColor Then
                    Dim bmp As System.Drawing.Bitmap = New Bitmap(1, 1)
                    bmp.SetPixel(0, 0, value)
                    MyBase.BackgroundImage = bmp
                    Me.BackgroundImageTiled = True
                End If
                MyBase.BackColor = value
            End Set
        End Property

    End Class

End Namespace
