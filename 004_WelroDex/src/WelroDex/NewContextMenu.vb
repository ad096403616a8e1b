Option Explicit On

Imports System.Drawing
Imports System.Drawing.Color
Imports WelroDex.NewLook.Colours.modNewLookColours

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class NewContextMenu
    Inherits System.Windows.Forms.ContextMenu

    Private components As System.ComponentModel.IContainer

    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    'Component overrides dispose to clean up the component list. 
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            ' Runs in Finally so the base component is disposed even if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer. Do not modify Using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    '********************************************************************************************************************************
    '- Routine: InvertMenuItems(ByRef t_items As Menu.MenuItemCollection)
    '- Description: This routine will go through the menu items, make them owner drawn and
    '   attach the click, measure and draw event handlers. Sub menus are handled the same way.
    '- Called by: < Self >
    '   - Calls: < Self >
    '*********************************************************************************************************************************
    Private Sub InvertMenuItems(ByRef t_items As Menu.MenuItemCollection)
        For index As Integer = 0 To t_items.Count - 1
            Dim thisitem As MenuItem = t_items(index)
            thisitem.OwnerDraw = True
            'Flat Items
            RemoveHandler thisitem.Click, AddressOf MenuClick
            RemoveHandler thisitem.MeasureItem, AddressOf MeasureItemHandle
            RemoveHandler thisitem.DrawItem, AddressOf DrawItemHandle
            AddHandler thisitem.Click, AddressOf MenuClick
            AddHandler thisitem.MeasureItem, AddressOf MeasureItemHandle
            AddHandler thisitem.DrawItem, AddressOf DrawItemHandle
            If thisitem.MenuItems.Count > 0 Then
                ' Submenu items get the same owner drawing and click reporting by recursing into
                ' them.
                InvertMenuItems(thisitem.MenuItems)
            End If
            thisitem = Nothing
        Next
    End Sub

    Private _Font As Font = New Font(SCREEN_TOP_TEXT_BUTTON_FONT, 8.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))      '"SelectControlHeaders" BUTTON FONTS
    Public Property Font() As Font
        Get
            Return _Font
        End Get
        Set(ByVal value As Font)
            _Font = value
            AppSettings.ControlHelpers.EnsureMontserratFont(_Font)
        End Set
    End Property

    Private _InvertColours As Boolean = False
    Public Property InvertColours() As Boolean
        Get
            Return _InvertColours
        End Get

        Set(ByVal value As Boolean)
            _InvertColours = value
        End Set
    End Property

    '********************************************************************************************************************************
    '- Routine: MeasureItemHandle(ByVal sender As Object, ByVal e As MeasureItemEventArgs)
    '- Description: Handles the MeasureItem event for the MenuItem objects in the ContextMenu.
    '- Called by: < System >
    '   - Calls: < none >
    '*********************************************************************************************************************************
    Private maxwidth As Integer

    Private Sub MeasureItemHandle(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        ' Every item takes at least the width of the widest top-level label found at the last Popup,
        ' widened to fit its own label, with a fixed height of 25.
        Using measureFont As New Font(_Font.FontFamily, 10, FontStyle.Bold)
            e.ItemWidth = Math.Max(maxwidth, CInt(e.Graphics.MeasureString(CType(sender, MenuItem).Text, measureFont).Width + 6))
        End Using
        e.ItemHeight = 25
    End Sub

    '********************************************************************************************************************************
    '- Routine: MenuClick(ByVal sender As Object, ByVal e As EventArgs)
    '- Description: Handles the MenuClick event for the MenuItem objects in the ContextMenu.
    '       When the user clicks a menu item the SelectedIndexChanged event is raised
    '       with the clicked menu item as the sender.
    '- Called by: < System >
    '   - Calls: < none >
    '*********************************************************************************************************************************
    Private Sub MenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim clickeditem As MenuItem = sender
        ' The sender is the clicked MenuItem, so listeners identify the choice from it rather than
        ' from an index.
        RaiseEvent SelectedIndexChanged(sender, e)
    End Sub

    Private Sub DrawItemHandle(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim aString As String, theRect As Rectangle, centre As Rectangle, foreColor As Color, txtcolor As Color, theFont As Integer
        Dim textDrawFormat As StringFormat
        ' An item counts as selected only when its state is exactly one of these two flag
        ' combinations; any other combination draws as unselected.
        Dim selected As Boolean = e.State = (DrawItemState.NoAccelerator Or DrawItemState.Selected) OrElse _
        e.State = (DrawItemState.HotLight Or DrawItemState.NoAccelerator)
        ' Late-bound access that expects the sender to be a MenuItem.
        aString = sender.Text

        textDrawFormat = New StringFormat()
        theRect = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
        centre = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)

        textDrawFormat.Alignment = StringAlignment.Center
        textDrawFormat.LineAlignment = StringAlignment.Center

        theFont = If(selected, 10, 8)

        If Not selected Then
            If _InvertColours Then
                foreColor = Color.White
                txtcolor = Color.Black
            Else
                foreColor = Color.White
                txtcolor = ADD_BUTTON_INVERTED_TEXT
            End If
        Else
            foreColor = ADD_BUTTON_INVERTED_TEXT
            txtcolor = Color.White
        End If

        Using backBrush As New SolidBrush(foreColor), textFont As New Font(_Font.FontFamily, theFont, FontStyle.Bold), textBrush As New SolidBrush(txtcolor)
            e.Graphics.FillRectangle(backBrush, theRect)
            e.Graphics.DrawString(aString, textFont, textBrush, centre, textDrawFormat)   'TEXT COLOUR
        End Using
        textDrawFormat.Dispose()
        e.DrawFocusRectangle()
    End Sub

    Private Sub PopupHandle(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Popup
        ' Handlers must be attached and maxwidth computed here, before the items are measured for
        ' display.
        InvertMenuItems(Me.MenuItems)
        ResizeMenuItems()
    End Sub

    Private Sub ResizeMenuItems()
        Dim cc As Drawing.Font

        ' Labels are measured at 10 point because a selected item is drawn at 10 rather than 8, so
        ' the widest label still fits when highlighted.
        cc = New Drawing.Font(_Font.FontFamily, 10, FontStyle.Bold)
        maxwidth = 0

        ' The temporary form only supplies a window handle for a Graphics to measure text before
        ' the menu draws; Using disposes both.
        Using bm As New Form, menuItemGraphics As Graphics = Graphics.FromHwnd(bm.Handle)

            '================================================================
            '=> First Loop through menu and Find the largest length paramater
            '================================================================
            For index As Integer = 0 To Me.MenuItems.Count - 1
                Dim titletxt As String = Me.MenuItems.Item(index).Text
                ' The 6 pixels are padding; a label measuring 94.3 gives CInt(100.3) = 100.
                Dim titlewidth As Integer = CInt(menuItemGraphics.MeasureString(titletxt, cc).Width + 6)
                If titlewidth > maxwidth Then maxwidth = titlewidth
            Next

        End Using
        cc.Dispose()
    End Sub

    ' The font of the header selection buttons (see ButtonListPanel), used for the menu items too.
    Private Const SCREEN_TOP_TEXT_BUTTON_FONT As String = "SF UI Text"
End Class
End Namespace
