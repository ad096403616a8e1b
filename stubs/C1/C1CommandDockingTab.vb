' Stand-in for the docking tab control of the C1.Win.C1Command library that the program compiles against:
' C1DockingTab (a tab strip over pages, one page shown at a time) and C1DockingTabPage. A page whose
' TabVisible is False keeps its place in TabPages but has no tab and cannot be selected.
Imports System.ComponentModel

Namespace C1.Win.C1Command

    ''' <summary>
    ''' Pages live both as child controls and in TabPages, and OnControlAdded and OnControlRemoved
    ''' keep the two in step. Selection changes made through SelectedIndex, SelectedTab, a tab click
    ''' or a page's TabVisible go through ChangeSelection, which raises the cancelable
    ''' SelectedIndexChanging before SelectedIndexChanged. LayoutPages sizes every page to
    ''' DisplayRectangle and shows only the selected one, doing nothing while BeginUpdate or
    ''' BeginInit calls are still open. An index past the page count waits until that page is added,
    ''' or until EndInit drops it. OnPaint records each tab's rectangle, which the mouse handlers
    ''' read to select or hot-track a tab.
    ''' </summary>
    Public Enum VisualStyle
        Custom
        System
        Office2007Blue
        Office2007Silver
        Office2007Black
        Office2010Blue
        Office2010Silver
        Office2010Black
    End Enum

    Public Enum TabStyleEnum
        Classic
        Rounded
        Sloping
        Office2003
        Office2007
        Office2010
        VisualStudio2010
        [Default]
    End Enum

    Public Enum TabSizeModeEnum
        Normal
        Fit
        Fixed
    End Enum

    <Flags()>
    Public Enum ButtonLookFlags
        Text = 1
        Image = 2
        TextAndImage = 3
    End Enum

    Public Class SelectedIndexChangingEventArgs
        Inherits CancelEventArgs
        Private ReadOnly _newIndex As Integer
        Private ReadOnly _currentIndex As Integer

        Public Sub New(currentIndex As Integer, newIndex As Integer)
            _currentIndex = currentIndex
            _newIndex = newIndex
        End Sub

        Public ReadOnly Property NewIndex As Integer
            Get
                Return _newIndex
            End Get
        End Property

        Public ReadOnly Property CurrentIndex As Integer
            Get
                Return _currentIndex
            End Get
        End Property
    End Class

    Public Delegate Sub SelectedIndexChangingEventHandler(sender As Object, e As SelectedIndexChangingEventArgs)

    Public Class C1DockingTabPage
        Inherits Panel

        Private _tabVisible As Boolean = True
        Private _image As Image
        Private _imageIndex As Integer = -1

        Public Sub New()
            BackColor = SystemColors.Control
        End Sub

        ' Whether the page has a tab; a page without one is never shown.
        Public Property TabVisible As Boolean
            Get
                Return _tabVisible
            End Get
            Set(value As Boolean)
                If _tabVisible = value Then Return
                _tabVisible = value
                Dim owner As C1DockingTab = TryCast(Parent, C1DockingTab)
                If owner IsNot Nothing Then owner.PageTabChanged(Me)
            End Set
        End Property

        Public Property ToolTipText As String = ""

        ' Text shown in the tab.
        Public Property CaptionText As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                If Parent IsNot Nothing Then Parent.Invalidate()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                If Parent IsNot Nothing Then Parent.Invalidate()
            End Set
        End Property

        Public Property ImageIndex As Integer
            Get
                Return _imageIndex
            End Get
            Set(value As Integer)
                _imageIndex = value
            End Set
        End Property

        Friend ReadOnly Property TabImage As Image
            Get
                If _image IsNot Nothing Then Return _image
                Dim owner As C1DockingTab = TryCast(Parent, C1DockingTab)
                If owner IsNot Nothing AndAlso owner.ImageList IsNot Nothing AndAlso _imageIndex >= 0 AndAlso _imageIndex < owner.ImageList.Images.Count Then
                    Return owner.ImageList.Images(_imageIndex)
                End If
                Return Nothing
            End Get
        End Property
    End Class

    ' The pages of a C1DockingTab in tab order (hidden tabs included).
    Public Class C1DockingTabPages
        Implements IEnumerable

        Private ReadOnly _owner As C1DockingTab
        Friend ReadOnly Items As New List(Of C1DockingTabPage)

        Friend Sub New(owner As C1DockingTab)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As C1DockingTabPage
            Get
                Return Items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As C1DockingTabPage
            Get
                Return Items.FirstOrDefault(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Sub Add(page As C1DockingTabPage)
            _owner.Controls.Add(page)
        End Sub

        Public Sub Insert(index As Integer, page As C1DockingTabPage)
            _owner.InsertPage(index, page)
        End Sub

        Public Sub Remove(page As C1DockingTabPage)
            _owner.Controls.Remove(page)
        End Sub

        Public Sub RemoveAt(index As Integer)
            _owner.Controls.Remove(Items(index))
        End Sub

        Public Sub Clear()
            For Each p As C1DockingTabPage In Items.ToArray()
                _owner.Controls.Remove(p)
            Next
        End Sub

        Public Function Contains(page As C1DockingTabPage) As Boolean
            Return Items.Contains(page)
        End Function

        Public Function IndexOf(page As C1DockingTabPage) As Integer
            Return Items.IndexOf(page)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class C1DockingTab
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _pages As C1DockingTabPages
        Private _selectedIndex As Integer = -1
        Private _pendingIndex As Integer = -1
        Private _tabRects As New Dictionary(Of C1DockingTabPage, Rectangle)
        Private _hotPage As C1DockingTabPage
        Private _updating As Integer
        Private _borderStyle As BorderStyle = BorderStyle.None
        Private _showTabs As Boolean = True

        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedIndexChanging As SelectedIndexChangingEventHandler

        Public Sub New()
            _pages = New C1DockingTabPages(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = SystemColors.Control
        End Sub

        Public ReadOnly Property TabPages As C1DockingTabPages
            Get
                Return _pages
            End Get
        End Property

        Public ReadOnly Property TabCount As Integer
            Get
                Return _pages.Count
            End Get
        End Property

        ''' <summary>
        ''' VisualStyle, VisualStyleBase, TabStyle and TabSizeMode are only stored in this stub.
        ''' OnPaint always draws flat rectangles sized to their text and image, whereas the library
        ''' shapes and sizes tabs by these settings.
        ''' </summary>
        Public Property VisualStyle As VisualStyle = VisualStyle.Custom
        Public Property VisualStyleBase As VisualStyle = VisualStyle.Custom
        Public Property TabStyle As TabStyleEnum = TabStyleEnum.Default
        Public Property TabLook As ButtonLookFlags = ButtonLookFlags.TextAndImage
        Public Property TabSizeMode As TabSizeModeEnum = TabSizeModeEnum.Normal
        Public Property TabsSpacing As Integer = 2
        Public Property HotTrack As Boolean
        Public Property SelectedTabBold As Boolean
        ''' <summary>
        ''' ShowTabList, MultiLine, CanAutoHide and CanCloseTabs have no effect in this stub. Tabs
        ''' stay in one row with no tab list, close or auto-hide buttons, unlike the library, where
        ''' these settings change the strip.
        ''' </summary>
        Public Property ShowTabList As Boolean
        Public Property MultiLine As Boolean
        Public Property ImageList As ImageList
        Public Property CanAutoHide As Boolean
        Public Property CanCloseTabs As Boolean

        Public Property BorderStyle As BorderStyle
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyle)
                _borderStyle = value
                Invalidate()
            End Set
        End Property

        Public Property ShowTabs As Boolean
            Get
                Return _showTabs
            End Get
            Set(value As Boolean)
                _showTabs = value
                LayoutPages()
            End Set
        End Property

        Public Sub ResetVisualStyle()
            VisualStyle = VisualStyle.Custom
        End Sub

        Public Sub BeginUpdate()
            _updating += 1
        End Sub

        Public Sub EndUpdate()
            If _updating > 0 Then _updating -= 1
            If _updating = 0 Then LayoutPages()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
            ' A selection the designer set for a page that its form never added is dropped here, so
            ' pages a derived form adds later don't take it.
            _pendingIndex = -1
        End Sub

        ''' <summary>
        ''' This stub only repaints and never scrolls the strip, so tabs past the right edge stay
        ''' clipped, unlike the library, which brings the selected tab into view.
        ''' </summary>
        Public Sub ScrollToSelectedTab()
            Invalidate()
        End Sub

        ' --- selection ---

        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(value As Integer)
                If value < -1 Then Throw New ArgumentOutOfRangeException(NameOf(value))
                If value >= _pages.Count Then
                    ' kept until that page is added (designer code sets it before the pages exist)
                    _pendingIndex = value
                    Return
                End If
                If value >= 0 AndAlso Not _pages(value).TabVisible Then Return
                ChangeSelection(value)
            End Set
        End Property

        Public Property SelectedTab As C1DockingTabPage
            Get
                Return If(_selectedIndex >= 0 AndAlso _selectedIndex < _pages.Count, _pages(_selectedIndex), Nothing)
            End Get
            Set(value As C1DockingTabPage)
                Dim i As Integer = _pages.IndexOf(value)
                If i >= 0 Then SelectedIndex = i
            End Set
        End Property

        Private Sub ChangeSelection(index As Integer)
            If index = _selectedIndex Then Return
            Dim e As New SelectedIndexChangingEventArgs(_selectedIndex, index)
            RaiseEvent SelectedIndexChanging(Me, e)
            If e.Cancel Then Return
            _selectedIndex = index
            LayoutPages()
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub

        ' The nearest page with a tab, after the index first, else before it.
        Private Function NearestVisible(index As Integer) As Integer
            For i As Integer = Math.Max(0, index) To _pages.Count - 1
                If _pages(i).TabVisible Then Return i
            Next
            For i As Integer = Math.Min(index, _pages.Count) - 1 To 0 Step -1
                If _pages(i).TabVisible Then Return i
            Next
            Return -1
        End Function

        Friend Sub PageTabChanged(page As C1DockingTabPage)
            Dim i As Integer = _pages.IndexOf(page)
            If Not page.TabVisible AndAlso i = _selectedIndex Then
                ChangeSelection(NearestVisible(i))
            ElseIf page.TabVisible AndAlso _selectedIndex < 0 Then
                ChangeSelection(i)
            Else
                LayoutPages()
            End If
        End Sub

        ' --- pages as child controls ---

        Friend Sub InsertPage(index As Integer, page As C1DockingTabPage)
            Controls.Add(page)
            _pages.Items.Remove(page)
            _pages.Items.Insert(Math.Min(index, _pages.Items.Count), page)
            If _selectedIndex >= index AndAlso _pages.Items.Count > 1 Then _selectedIndex += 1
            LayoutPages()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim page As C1DockingTabPage = TryCast(e.Control, C1DockingTabPage)
            If page Is Nothing OrElse _pages.Items.Contains(page) Then Return
            _pages.Items.Add(page)
            If _selectedIndex < 0 AndAlso page.TabVisible Then
                _selectedIndex = _pages.Count - 1
                LayoutPages()
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            Else
                LayoutPages()
            End If
            If _pendingIndex = _pages.Count - 1 AndAlso page.TabVisible Then
                _pendingIndex = -1
                ChangeSelection(_pages.Count - 1)
            End If
        End Sub

        Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
            MyBase.OnControlRemoved(e)
            Dim page As C1DockingTabPage = TryCast(e.Control, C1DockingTabPage)
            If page Is Nothing Then Return
            Dim i As Integer = _pages.Items.IndexOf(page)
            If i < 0 Then Return
            Dim wasSelected As Boolean = i = _selectedIndex
            _pages.Items.RemoveAt(i)
            If i < _selectedIndex Then
                _selectedIndex -= 1
                LayoutPages()
            ElseIf wasSelected Then
                _selectedIndex = -1
                Dim n As Integer = NearestVisible(i)
                If n >= 0 Then ChangeSelection(n) Else LayoutPages() : RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            Else
                LayoutPages()
            End If
        End Sub

        Private ReadOnly Property TabHeight As Integer
            Get
                Return If(_showTabs, Font.Height + 10, 0)
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Dim b As Integer = If(_borderStyle = BorderStyle.None, 0, 1)
                Return New Rectangle(b, TabHeight, Math.Max(0, ClientSize.Width - 2 * b), Math.Max(0, ClientSize.Height - TabHeight - b))
            End Get
        End Property

        Private Sub LayoutPages()
            If _updating > 0 Then Return
            Dim r As Rectangle = DisplayRectangle
            For i As Integer = 0 To _pages.Count - 1
                Dim p As C1DockingTabPage = _pages(i)
                p.Bounds = r
                p.Visible = i = _selectedIndex
            Next
            Invalidate()
        End Sub

        Protected Overrides Sub OnLayout(levent As LayoutEventArgs)
            MyBase.OnLayout(levent)
            LayoutPages()
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            LayoutPages()
        End Sub

        ' --- tab strip ---

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            _tabRects.Clear()
            If _showTabs Then
                Dim x As Integer = 2
                For Each p As C1DockingTabPage In _pages.Items
                    If Not p.TabVisible Then Continue For
                    Dim selected As Boolean = p Is SelectedTab
                    Using f As New Font(Font, If(selected AndAlso SelectedTabBold, FontStyle.Bold, FontStyle.Regular))
                        Dim img As Image = If((TabLook And ButtonLookFlags.Image) <> 0, p.TabImage, Nothing)
                        Dim textW As Integer = If((TabLook And ButtonLookFlags.Text) <> 0, TextRenderer.MeasureText(p.Text, f).Width, 0)
                        Dim w As Integer = textW + 12 + If(img Is Nothing, 0, img.Width + 4)
                        Dim rc As New Rectangle(x, If(selected, 0, 2), w, TabHeight - If(selected, 0, 2))
                        _tabRects(p) = rc
                        Dim back As Color = If(selected, p.BackColor, If(HotTrack AndAlso p Is _hotPage, SystemColors.ControlLightLight, SystemColors.ControlLight))
                        Using b As New SolidBrush(back)
                            g.FillRectangle(b, rc)
                        End Using
                        g.DrawRectangle(SystemPens.ControlDark, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
                        Dim tx As Integer = rc.X + 6
                        If img IsNot Nothing Then
                            g.DrawImage(img, tx, rc.Y + (rc.Height - img.Height) \ 2, img.Width, img.Height)
                            tx += img.Width + 4
                        End If
                        If textW > 0 Then
                            TextRenderer.DrawText(g, p.Text, f, New Rectangle(tx, rc.Y, rc.Right - tx, rc.Height), ForeColor,
                                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.SingleLine)
                        End If
                        x = rc.Right + Math.Max(0, TabsSpacing)
                    End Using
                Next
                g.DrawLine(SystemPens.ControlDark, 0, TabHeight - 1, ClientSize.Width, TabHeight - 1)
            End If
            If _borderStyle <> BorderStyle.None Then
                g.DrawRectangle(SystemPens.ControlDark, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            End If
        End Sub

        Private Function PageAt(pt As Point) As C1DockingTabPage
            For Each kv In _tabRects
                If kv.Value.Contains(pt) Then Return kv.Key
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim p As C1DockingTabPage = PageAt(e.Location)
            If p IsNot Nothing AndAlso e.Button = MouseButtons.Left Then SelectedTab = p
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim p As C1DockingTabPage = PageAt(e.Location)
            If p IsNot _hotPage Then
                _hotPage = p
                If HotTrack Then Invalidate(New Rectangle(0, 0, ClientSize.Width, TabHeight))
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            _hotPage = Nothing
            If HotTrack Then Invalidate()
        End Sub
    End Class

End Namespace
