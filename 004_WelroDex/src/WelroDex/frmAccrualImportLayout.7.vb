' Lets the user drag label controls onto a ComponentOne FlexGrid that lays out an accrual import,
' and sets that grid up when the form loads. A label's MouseDown snapshots the label into a
' bitmap, makes that bitmap the form's cursor, records the label in StatusLabel and sets
' IsInitializing. While that flag is set, MouseMove makes the label follow the mouse. MouseUp
' drops the label on the grid cell under the pointer, and which cell that is depends on the
' checked layout radio button and the label's name prefix. WireLabelEvents must be called for a
' label before any of this works.
Namespace WelroDex
Partial Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs as the MouseUp handler (see WireLabelEvents). mode picks the target cell: 1 is the
    ''' column's top row, 2 is the row's first column, and 3 is the exact cell hit. mode stays 1
    ''' when no name prefix matches.
    ''' </summary>
    Private Sub OnLabelMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim formPoint As Point
        Dim gridPoint As Point

        Dim row As Integer
        Dim col As Integer
        Dim mode As Integer

        Dim hit As C1.Win.C1FlexGrid.HitTestInfo
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid
        Dim style As C1.Win.C1FlexGrid.CellStyle = Nothing
        Dim image As System.Drawing.Bitmap

        If StatusLabel Is Nothing Then Exit Sub

        ' formPoint and dropOffset are computed but nothing below reads them. Only gridPoint feeds
        ' the hit test.
        formPoint = ControlPointToClient(Me, Control.MousePosition)
        gridPoint = CType(GetFGreFileView(Me), Control).PointToClient(Control.MousePosition)
        Dim dropOffset As New Point(formPoint.X - gridPoint.X, formPoint.Y - gridPoint.Y)

        row = 0
        col = 0
        mode = 1

        If IsRadioChecked(GetAccrualAcrossRadio(Me)) Then
            If StartsWithText(CStr(GetControlName(StatusLabel)).ToUpper(), StringTable.StringTable.GetMessageText(313438).ToUpper()) Then
                mode = 1
            End If
            If CStr(ConvertToUpper(GetControlName(StatusLabel))).StartsWith(StringTable.StringTable.GetMessageText(313458).ToUpper()) Then
                mode = 1
            End If
            If CStr(ConvertToUpper(GetControlName(StatusLabel))).StartsWith(StringTable.StringTable.GetMessageText(313480).ToUpper()) Then
                mode = 2
            End If
        ElseIf IsRadioChecked(GetRdDataDown(Me)) Then
            ' In data-down layout, the same three prefixes mostly map to the exact cell. The
            ' second prefix maps to the column header unless the name also contains a further
            ' text.
            If StartsWithText(ConvertToUpper(GetControlName(StatusLabel)), CStr(GetResourceByIndex(313438)).ToUpper()) Then
                mode = 3
            End If
            If StartsWithText(StatusLabel.Name.ToUpper(), ToUpperCase(StringTable.StringTable.GetMessageText(313458))) Then
                If ContainsText(GetControlName(StatusLabel), GetResourceByIndex(313498)) Then
                    mode = 3
                Else
                    mode = 1
                End If
            End If
            If CStr(ConvertToUpper(StatusLabel.Name)).StartsWith(CStr(ToUpperCase(GetResourceByIndex(313480)))) Then
                mode = 3
            End If
        End If

        ' A pointer outside the grid's cells gives a negative Row or Column. The check below then
        ' skips the drop, but the cursor and flag are still reset.
        hit = HitTestGrid(GetFGreFileView(Me), gridPoint)

        Select Case mode
            Case 2
                row = hit.Row
                col = 0
            Case 1
                row = 0
                col = hit.Column
            Case 3
                row = hit.Row
                col = hit.Column
        End Select

        If col >= 0 AndAlso row >= 0 AndAlso StatusLabel IsNot Nothing Then

            fGreFileView.Row = row
            fGreFileView.Col = col
            ' When another label already occupies this cell, its image is cleared and a member on
            ' the stored object is set to True. The new label then replaces it in the user data.
            If fGreFileView.GetUserData(row, col) IsNot Nothing Then
                SetCellImage(fGreFileView, row, col, Nothing)
                LateSetComplexMember(fGreFileView.GetUserData(row, col), Nothing, GetResourceByIndex(29776), New Object() {True}, Nothing, Nothing, False, True)
            End If

            ' StatusLabel.Tag must already hold a Bitmap here, since its width and height size the
            ' row and column below.
            image = CType(StatusLabel.Tag, Bitmap)
            SetCellImage(GetFGreFileView(Me), row, col, image)

            ' In across layout the cell text is blanked and the row fits the image exactly. In
            ' down layout the row gets twice the image height, leaving room for bottom-aligned
            ' text under the top-aligned image.
            If IsRadioChecked(GetAccrualAcrossRadio(Me)) Then
                CType(GetFGreFileView(Me), C1.Win.C1FlexGrid.C1FlexGridBase)(row, col) = ""
                SetRowHeight(GetRowAt(GetRows(GetFGreFileView(Me)), row), GetImageHeight(image))
            ElseIf IsRadioChecked(GetRdDataDown(Me)) Then
                CType(GetRowAt(GetRows(fGreFileView), row), C1.Win.C1FlexGrid.Row).Height = GetImageHeight(image) * 2
            End If

            grid = fGreFileView

            ' The named style is created only once per grid, so the Bisque back color is applied
            ' only if data-down was checked at that first drop.
            If Not CType(GetGridStyles(grid), C1.Win.C1FlexGrid.CellStyleCollection).Contains(CStr(GetResourceByIndex(313568))) Then
                style = CType(GetGridStyles(grid), C1.Win.C1FlexGrid.CellStyleCollection).Add(StringTable.StringTable.GetMessageText(313568))
                style.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterBottom
                SetCellImageAlign(style, C1.Win.C1FlexGrid.ImageAlignEnum.CenterTop)
                If IsRadioChecked(GetRdDataDown(Me)) Then
                    SetCellBackColor(style, GetBisqueColor())
                End If
                style = Nothing
            End If

            ' Disabling the label and storing it as the cell's user data lets a later drop on the
            ' same cell find it and act on it (see above).
            SetControlEnabled(StatusLabel, False)
            SetCellUserData(fGreFileView, row, col, StatusLabel)
            SetCellStyle(fGreFileView, row, col, GetCellStyleByName(grid.Styles, GetResourceByIndex(313568)))

            AutoSizeColumn(GetFGreFileView(Me), col)
            ' The column is auto-sized and then widened by 30%, for example 100 to 130. If that is
            ' still narrower than the image plus 2 pixels, say a 150-pixel image, the width
            ' becomes 152.
            SetColumnWidth(GetColumnAt(GetCols(fGreFileView), col), CInt(RoundValue(GetColumnWidth(CType(GetCols(GetFGreFileView(Me)), C1.Win.C1FlexGrid.ColumnCollection)(col)) * 1.3)))
            If GetColumnWidth(GetColumnAt(CType(GetFGreFileView(Me), C1.Win.C1FlexGrid.C1FlexGridBase).Cols, col)) < GetImageWidth(image) + 2 Then
                SetColumnWidth(GetColumnAt(GetCols(fGreFileView), col), GetImageWidth(image) + 2)
            End If

            grid = Nothing
            ' Clearing StatusLabel ends this drag, so the early exit at the top ignores stray
            ' MouseUp events.
            StatusLabel = Nothing

        End If

        SetCursor(Me, System.Windows.Forms.Cursors.Default)
        IsInitializing = False

    End Sub

    ''' <summary>
    ''' MouseDown handler. It sets IsInitializing, which DragLabelMove and the drop handler depend
    ''' on.
    ''' </summary>
    Private Sub BeginLabelDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim formPoint As Point
        Dim dragBounds As Rectangle
        Dim dragImage As Bitmap
        Dim iconHandle As IntPtr
        Dim dragCursor As System.Windows.Forms.Cursor
        Dim controlOffset As Point

        IsInitializing = True
        GetMousePosition()

        formPoint = Me.PointToClient(Control.MousePosition)
        controlOffset = CType(CallByName(sender, StringTable.StringTable.GetMessageText(313772), CallType.Get, GetMousePosition()), Point)
        Dim dragOffset As New Point(formPoint.X - controlOffset.X, formPoint.Y - controlOffset.Y)

        ' The capture rectangle is the label's own size, and the bitmap is 10 pixels larger each
        ' way. The drawing therefore sits in the top-left with a blank margin.
        dragBounds = New Rectangle(0, 0, CInt(LateGetMember(sender, Nothing, GetResourceByIndex(29456), New Object() {}, Nothing, Nothing, Nothing)), ToIntegerValue(CallByName(sender, CStr(GetResourceByIndex(29988)), CallType.Get)))
        dragImage = New System.Drawing.Bitmap(ToIntegerValue(LateGetMember(sender, Nothing, StringTable.StringTable.GetMessageText(29456), New Object() {}, Nothing, Nothing, Nothing)) + 10, ToIntegerValue(LateGetMember(sender, Nothing, GetResourceByIndex(29988), New Object() {}, Nothing, Nothing, Nothing)) + 10)

        DrawControlToBitmap(CType(sender, Control), dragImage, dragBounds)
        LateSetMember(sender, Nothing, StringTable.StringTable.GetMessageText(29394), New Object() {dragImage}, Nothing, Nothing)

        StatusLabel = CType(sender, Label)

        ' The snapshot bitmap is turned into an icon handle so the form's cursor shows the label
        ' being dragged.
        iconHandle = GetBitmapIcon(dragImage)
        dragCursor = New System.Windows.Forms.Cursor(iconHandle)
        SetCursor(Me, dragCursor)

    End Sub

    ''' <summary>
    ''' Moves the label only between MouseDown and the drop, which clears the flag. It uses the
    ''' event's coordinates, which are relative to the label itself.
    ''' </summary>
    Private Sub DragLabelMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If IsInitializing Then
            CType(sender, Label).Location = New Point(GetMouseX(e), GetMouseY(e))
        End If
    End Sub

    ''' <summary>
    ''' Connects all three handlers that make a label draggable onto the grid. It must be called
    ''' once per label, because calling it twice would double the handlers.
    ''' </summary>
    Private Sub WireLabelEvents(ByVal labelControl As Label)

        AddHandler labelControl.MouseDown, AddressOf BeginLabelDrag
        AddMouseUpHandler(labelControl, New MouseEventHandler(AddressOf OnLabelMouseDown))
        AddHandler labelControl.MouseMove, AddressOf DragLabelMove

    End Sub

    ''' <summary>
    ''' Reads the current cell's value, converts it to a string and writes it back into the same
    ''' cell, so the cell stores text form.
    ''' </summary>
    Private Sub CommitCellEdit(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim neweditvalue As String

        GetObjectValueCopy(sender)
        neweditvalue = CType(ToStringValue(GetGridCellValue(GetFGreFileView(Me), GetGridRow(GetFGreFileView(Me)), GetGridCol(fGreFileView))), String)
        CType(GetFGreFileView(Me), C1.Win.C1FlexGrid.C1FlexGridBase)(CType(GetFGreFileView(Me), C1.Win.C1FlexGrid.C1FlexGridBase).Row, GetGridCol(GetFGreFileView(Me))) = neweditvalue

    End Sub

    ''' <summary>
    ''' Locks the grid against editing, sorting, filtering and dragging, so labels are placed only
    ''' through the drop handler. It also registers a yellow-on-black highlight style.
    ''' </summary>
    Private Sub ConfigureGrid()

        Dim grid As Object = GetFGreFileView(Me)
        SetAllowEditing(grid, False)
        SetAllowSorting(grid, C1.Win.C1FlexGrid.AllowSortingEnum.None)
        SetAllowFiltering(grid, False)
        SetAllowDragging(grid, C1.Win.C1FlexGrid.AllowDraggingEnum.None)

        Dim highlightStyle As C1.Win.C1FlexGrid.CellStyle = Nothing

        highlightStyle = CType(grid, C1.Win.C1FlexGrid.C1FlexGridBase).Styles.Add(StringTable.StringTable.GetMessageText(313802))
        SetCellBackColor(highlightStyle, GetYellowColor())
        SetCellForeColor(highlightStyle, Color.Black)

    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)

        ConfigureGrid()

    End Sub

    ''' <summary>
    ''' Each call creates a fresh ControlMouseHandler bound to this form and the target control. The
    ''' handler stays alive through the delegates attached to the control's mouse events.
    ''' </summary>
    Private Sub AttachDragHandlers(ByVal target As Control)

        Dim handler As New ControlMouseHandler
        handler._ownerForm = Me
        handler._sourceControl = target

        AddMouseDownHandler(handler._sourceControl, New MouseEventHandler(AddressOf handler.HandleMouseDown))
        AddHandler handler._sourceControl.MouseMove, AddressOf handler.HandleMouseUp
        AddHandler handler._sourceControl.MouseUp, AddressOf handler.HandleMouseMove

    End Sub

    ''' <summary>
    ''' Re-parents a nested control onto the form at the current mouse position, then records the
    ''' start point in Tag. The ancestor walk stops only on reaching this form, so the target must
    ''' sit inside it.
    ''' </summary>
    Private Sub StartDragTracking(ByVal target As Control)

        Dim offset As Integer
        Dim parentControl As Control

        If GetControlParent(target) IsNot Me Then

            offset = target.Left
            GetControlTop(target)
            parentControl = CType(GetControlParent(target), Control)
            Do
                ' Each loop step adds the parent's position plus its padding and margin, both
                ' horizontally and vertically, into one running total.
                offset += GetControlLeft(parentControl) + GetControlPadding(parentControl).Left + GetControlMargin(parentControl).Left
                offset += GetControlTop(parentControl) + parentControl.Padding.Top + GetControlMargin(parentControl).Top
                parentControl = CType(GetControlParent(parentControl), Control)
            Loop While parentControl IsNot Me

            BringControlToFront(target)
            ' After re-parenting, Top and Left are set from the mouse position, so the control
            ' appears under the pointer in form coordinates.
            SetControlParent(target, Me)
            target.Top = GetMousePosition().Y
            SetControlLeft(target, GetMousePosition().X)

        End If

        ' DragInfo pairs the mouse position with the control's location at the start of tracking.
        ' This runs for every control, including ones already directly on the form.
        target.Tag = New DragInfo(GetMousePosition(), target.Location)

    End Sub

End Class
End Namespace
