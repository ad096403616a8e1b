' Gives a checked-list dropdown control its pop-out, collapse and resize behaviour. On load it
' records its original parent and owning form, and hooks ClickedAway onto the Click of that form's
' whole control tree and the Leave of its own children. The dropdown button switches between
' Expand and Collapse. While dropped, the control can be reparented onto the form so it is drawn
' on top, and later put back. SaveParentInfo must run before PopOutOfParent or PopBackIntoParent,
' because those read _dropDownOwner, _dataSource and _dropdownLocation. A bottom grip lets the
' user drag the height, clamped to the parent.
Namespace WelroDex
Partial Public Class ucChkcombo
    Inherits UserControl

    Dim sel_resizeval As Integer 'used to hold value while resizing


#Region "pop out of form to get around clipping area of box"

    ''' <summary>
    ''' Recursive walk. The first call with Me sets the flag and restarts from the owning form, so
    ''' every descendant of the form gets ClickedAway on Click. Later calls with Me return at once.
    ''' Being a Static local, the flag is kept per instance.
    ''' </summary>
    Public Sub AddLeaveAndClickHandlers(FromItem)

        ''click handler for form so we can collapse
        ''get the events we will need to respond to

        Static _handlersAttached As Boolean = False

        Try
            If FromItem Is Me And Not _handlersAttached Then
                _handlersAttached = True
                AddLeaveAndClickHandlers(_dropDownOwner)
                Return
            End If
            If FromItem Is Me Then Return

            If TypeOf FromItem Is Form Then
                RemoveHandler CType(FromItem, Form).Click, AddressOf ClickedAway
                AddHandler CType(FromItem, Form).Click, AddressOf ClickedAway

            Else
                ' Removing before adding keeps a control that is reached twice from holding
                ' ClickedAway twice.
                RemoveHandler CType(FromItem, Control).Click, AddressOf ClickedAway
                AddHandler CType(FromItem, Control).Click, AddressOf ClickedAway

            End If

            ' FromItem is untyped, so Controls is late-bound. Any exception ends this branch of
            ' the walk silently through the empty Catch.
            For Each Item In FromItem.Controls
                AddLeaveAndClickHandlers(Item)
            Next

        Catch ex As Exception

        End Try

    End Sub

    Public Sub AddMouseHandlers(FromItem)

    End Sub


    Public Sub drawbg(ByVal forPanel As Panel)

    End Sub

#End Region

#Region "Pop into form and out again when dropped down"

    'when dropped down we put ourself on top of everything else
    'so we clip items in the listbox less


    Public Sub SaveParentInfo() 'so we can get the co-ordinates right 

        ' The original parent and the location within it are kept here so PopBackIntoParent can
        ' restore both.
        _dataSource = Parent
        Dim frm As Form = Me.ParentForm
        While frm IsNot Nothing And Not TypeOf frm Is Form
            If frm.ParentForm IsNot Nothing Then
                frm = Me.ParentForm
            Else
                Exit While
            End If
        End While

        _dropDownOwner = frm
        _dropdownLocation = Me.Location

    End Sub

    Public Sub PopOutOfParent()

        Dim tmppoint As Point
        ' Converts the location from parent coordinates to screen coordinates, then to form client
        ' coordinates, so the control stays visually in place after reparenting. For example, a
        ' panel at (100,50) on the form holding the control at (10,20) gives (110,70), ignoring
        ' borders.
        tmppoint = FindForm().PointToClient(Parent.PointToScreen(Me.Location)) 'saves current posn
        Me.Parent = CType(_dropDownOwner, Control) 'removes us from our parent and places us on top 

        Me.Location = tmppoint
        Me.BringToFront()
    End Sub

    Public Sub PopBackIntoParent()

        ''pop back into the form
        Dim ScreenPT As Point = New Point(Left + _dropdownLocation.X, Top + _dropdownLocation.Y)

        ' Puts the control back under its recorded parent at the recorded parent-relative
        ' location.
        Parent = CType(_dataSource, Control)
        Me.Location = _dropdownLocation
        BringToFront()

    End Sub
#End Region

    ''' <summary>
    ''' Skipped in the designer. SaveParentInfo comes first because AddLeaveAndClickHandlers starts
    ''' from _dropDownOwner. Setting BottomPanel's minimum and maximum heights to the same value
    ''' pins its height. _comboHeight is captured after the first ResizeMe.
    ''' </summary>
    Private Sub OnLoadSetup(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not GetIsInDesigner() Then
            SaveParentInfo()
            _ChkListBox.BorderStyle = BorderStyle.None
            _txtSelitemsDisplay.Text = _displayText
            BottomPanel.Height = _bottomPanelHeight
            BottomPanel.MaximumSize = New Size(0, _bottomPanelHeight)
            BottomPanel.MinimumSize = New Size(0, _bottomPanelHeight)
            _isExpanded = False
            ResizeMe()
            AddHandler _ChkListBox.ItemCheck, AddressOf ItemCheck
            AddMouseHandlers(Me)
            AddLeaveAndClickHandlers(Me)
            _comboHeight = _pnlCombo.Height
            ShowCnt(0, 0)
            ResizeMe()
            For Each item In Me.Controls
                AddHandler CType(item, Control).Leave, AddressOf ClickedAway
            Next
            AddHandler Me.Leave, AddressOf ClickedAway
            setTextDisplay()
        End If

    End Sub
    Private Sub DropdownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnDropdown.Click
        If _isExpanded Then
            Collapse()
        Else
            Expand()
        End If
    End Sub

    Private Sub OnAutoCollapse(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not _isExpanded Then Exit Sub
        Collapse()
    End Sub


    ''' <summary>
    ''' Both handlers are always removed first, so repeated calls never stack them. DoHandler(False)
    ''' lets checks change without firing RefreshCheckStates or ItemCheck.
    ''' </summary>
    Public Sub DoHandler(Enable As Boolean)

        RemoveHandler _chkToggleAll.CheckedChanged, AddressOf RefreshCheckStates
        RemoveHandler _ChkListBox.ItemCheck, AddressOf ItemCheck
        If Enable Then
            AddHandler _chkToggleAll.CheckedChanged, AddressOf RefreshCheckStates
            AddHandler _ChkListBox.ItemCheck, AddressOf ItemCheck
        End If
    End Sub

    Private Sub NoOpHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Copies the toggle-all state to every item. _isBulkUpdating is raised around the loop, and
    ''' AnnounceSelChange is called once after it rather than per item.
    ''' </summary>
    Private Sub RefreshCheckStates(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim bln As Boolean = _chkToggleAll.Checked 'with toggle all on..
        Dim i As Integer 'set all the checkboxes to the state of the checkbox
        _isBulkUpdating = True
        Dim cnt As Integer = _ChkListBox.Items.Count - 1
        For i = 0 To cnt
            _ChkListBox.SetItemChecked(i, bln)
        Next
        _isBulkUpdating = False
        AnnounceSelChange()
    End Sub

#Region "Selection double click resize port required"

    ''' <summary>
    ''' A resize drag in progress sets _isLayoutLocked, which blocks collapsing.
    ''' </summary>
    Private Sub OnMouseLeaveCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If Not _isLayoutLocked Then Collapse()

    End Sub

    Private Sub OnMouseEnterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Not _isLayoutLocked Then Collapse()
    End Sub

    Private Sub ShowResizeCursor(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.SizeNS
    End Sub
    Private Sub ApplyParentSize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Starts a drag: locks the layout and stores e.Y plus BottomPanel.Top.
    ''' </summary>
    Private Sub OnResizeGripDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        _isLayoutLocked = True
        Me.SuspendLayout()
        sel_resizeval = e.Y + BottomPanel.Top 'used to resize things

    End Sub
    ''' <summary>
    ''' Ends a drag by clamping the height between _comboHeight plus BottomPanel.Height and the
    ''' parent's client height minus Top minus 5. For example, a client height of 400 with Top at
    ''' 100 caps the height at 295.
    ''' </summary>
    Private Sub UpdateLayout(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If _isLayoutLocked Then
            If Me.Height < _comboHeight + BottomPanel.Height Then
                Me.Height = _comboHeight + BottomPanel.Height
            End If
            If Me.Height > Parent.ClientSize.Height - Me.Top - 5 Then
                Me.Height = Parent.ClientSize.Height - Me.Top - 5
            End If
            BottomPanel.Height = _bottomPanelHeight
            _originalWidth = Me.Height
            Me.ResumeLayout()
            Me.Invalidate()

            _isLayoutLocked = False

            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' During a drag the height simply follows the mouse; clamping happens only when the drag ends
    ''' in UpdateLayout.
    ''' </summary>
    Private Sub OnResizeGripMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim minHeight As Integer = _comboHeight + BottomPanel.Height + 60
        If _isLayoutLocked Then
            Me.Height = e.Y + BottomPanel.Top + 20 'To allow for the MoveSelBar's width
        End If

    End Sub

#End Region


#Region "Point in bounds routine"

    ''' <summary>
    ''' The bounds are inclusive, with 5 pixels of slack on each side. WhichPoint must be in the
    ''' same coordinates as Itemssize.Left and Top. For example, Left 10 and Width 100 accept X from
    ''' 5 to 115.
    ''' </summary>
    Public Function PointInBounds(ByVal WhichPoint As Point, ByVal Itemssize As Control) As Boolean
        Dim zExtra As Integer = 5 'pixels either way
        If WhichPoint.X < Itemssize.Left - zExtra OrElse WhichPoint.Y < Itemssize.Top - zExtra _
        OrElse WhichPoint.X > Itemssize.Width + Itemssize.Left + zExtra OrElse WhichPoint.Y > Itemssize.Top + Itemssize.Height + zExtra Then Return False
        Return True
    End Function

#End Region

    ''' <summary>
    ''' For example, ShowCnt(3, 10) displays "3 (of 10)".
    ''' </summary>
    Public Sub ShowCnt(ByVal Selcnt As Integer, ByVal TotalCnt As Integer)
        lblselcnt.Text = Selcnt.ToString + " (of " + TotalCnt.ToString + ")"
    End Sub

End Class
End Namespace
