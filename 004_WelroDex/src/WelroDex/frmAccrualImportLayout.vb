' Declares the controls and state of a form for laying out an accrual import file, and gathers a
' large set of small shared helpers around it. Most helpers take Object arguments. They either
' cast with DirectCast to a Windows Forms or C1FlexGrid type to read or set one member, or pass
' their arguments unchanged to a shared method on another class. A wrongly typed argument raises
' InvalidCastException, and Nothing makes the member access raise NullReferenceException. The
' nested ControlMouseHandler pairs the form with one control, so mouse events reach the form's
' drag methods together with the control that raised them.
Imports C1.Win.C1FlexGrid
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so any Handles clause on these fields follows the field: assigning a new
    ''' control unhooks the old control's handlers and hooks the new one's.
    ''' </summary>
    Friend WithEvents MainTabControl As System.Windows.Forms.TabControl
    Friend WithEvents FieldSelectionTab As System.Windows.Forms.TabPage
    Friend WithEvents FieldSelectPage As System.Windows.Forms.TabPage
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents KeyFieldsPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents KeyFieldsLabel As System.Windows.Forms.Label
    Friend WithEvents fpAccrualCodeFields As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents AccrualCodeFieldsLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' A C1FlexGrid, so it fits every grid helper below, since those cast to C1FlexGridBase or
    ''' C1FlexGrid.
    ''' </summary>
    Friend WithEvents FileViewGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents FieldSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents fpcolpos As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ColumnPositionLabel As System.Windows.Forms.Label
    Friend WithEvents ReviewButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents LayoutGroupBox As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These two radio buttons choose the layout of the file, with data either down the rows or
    ''' across the columns.
    ''' </summary>
    Friend WithEvents DataDownRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AccrualAcrossRadioButton As System.Windows.Forms.RadioButton

    Private StatusLabel As Label
    Private SelectedRange As CellRange
    Private LayoutMapping As ColumnMappingSet
    Private SecondLayoutMapping As ColumnMappingSet
    ''' <summary>
    ''' Public fields rather than properties, so any caller can read or overwrite them at any time,
    ''' with no validation or change notice.
    ''' </summary>
    Public SiteCode As String
    Public PayGroupBatch As String
    Public AccrualCodeList As List(Of String)
    Public ForPayrollFormat As modEnums.enmPayrollFormat
    Public Mappings As clGlobalSettings

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are only disposed on an explicit Dispose call; when called from the
            ' finalizer with disposing False, other managed objects may already have been
            ' finalized and must not be touched.
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' MyBase.Dispose sits in Finally so the form's own window handle and controls are
            ' still released when disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' This and the next eleven helpers pass their arguments straight through and return whatever
    ''' the target returns, adding no checks of their own.
    ''' </summary>
    Friend Shared Function GetResourceByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub BringControlToFront(ByVal control As Object)
        Global.Availability.Dialogs.AvailabilityForm.BringControlToFront(control)
    End Sub

    Friend Shared Function ContainsText(ByVal text As Object, ByVal search As Object) As Boolean
        Return Global.WelroDex.clsSiteFiles.ContainsText(text, search)
    End Function

    Friend Shared Function GetGridCellValue(ByVal grid As Object, ByVal row As Integer, ByVal columnName As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridCellValue(grid, row, columnName)
    End Function

    Friend Shared Function GetGridStyles(ByVal grid As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridStyles(grid)
    End Function

    Friend Shared Function IsRadioChecked(ByVal radio As Object) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsRadioChecked(radio)
    End Function

    ''' <summary>
    ''' The seven arguments mirror a late-bound member read: target object and type, member name,
    ''' argument values and names, type arguments and copy-back flags, all handed on in the same
    ''' order.
    ''' </summary>
    Friend Shared Function LateGetMember(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object, ByVal copyBack As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.LateGetMember(target, targetType, memberName, arguments, argumentNames, typeArguments, copyBack)
    End Function

    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Sub SetControlParent(ByVal control As Object, ByVal parent As Object)
        Global.Availability.Dialogs.AvailabilityForm.SetControlParent(control, parent)
    End Sub

    Friend Shared Function StartsWithText(ByVal a As Object, ByVal b As Object) As Boolean
        Return Global.WelroDex.RosterStripAPIv1_0.StartsWithText(a, b)
    End Function

    Friend Shared Function ToStringValue(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    Friend Shared Function ToUpperCase(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToUpperCase(text)
    End Function

    ''' <summary>
    ''' Reads a member of the form through a DirectCast to frmAccrualImportLayout, so the target
    ''' must be this form or a subclass; GetFGreFileView and GetRdDataDown work the same way.
    ''' </summary>
    Friend Shared Function GetAccrualAcrossRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmAccrualImportLayout).rdSdownAcrrualAcross
    End Function

    ''' <summary>
    ''' Cols here and Rows in GetRows return the grid's column and row collections, which
    ''' GetColumnAt and GetRowAt then index into.
    ''' </summary>
    Friend Shared Function GetCols(ByVal target As Object) As Object
        Return DirectCast(target, C1FlexGridBase).Cols
    End Function

    Friend Shared Function GetControlLeft(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Left
    End Function

    Friend Shared Function GetControlMargin(ByVal target As Object) As Padding
        Return DirectCast(target, Control).Margin
    End Function

    Friend Shared Function GetControlName(ByVal target As Object) As Object
        Return DirectCast(target, Control).Name
    End Function

    Friend Shared Function GetControlPadding(ByVal target As Object) As Padding
        Return DirectCast(target, Control).Padding
    End Function

    Friend Shared Function GetControlParent(ByVal target As Object) As Object
        Return DirectCast(target, Control).Parent
    End Function

    Friend Shared Function GetControlTop(ByVal target As Object) As Integer
        Return DirectCast(target, Control).Top
    End Function

    Friend Shared Function GetFGreFileView(ByVal target As Object) As Object
        Return DirectCast(target, frmAccrualImportLayout).fGreFileView
    End Function

    ''' <summary>
    ''' Col and Row give the grid's current cell as indices into those same Cols and Rows
    ''' collections, with fixed columns and rows counted.
    ''' </summary>
    Friend Shared Function GetGridCol(ByVal target As Object) As Integer
        Return DirectCast(target, C1FlexGridBase).Col
    End Function

    Friend Shared Function GetGridRow(ByVal target As Object) As Integer
        Return DirectCast(target, C1FlexGridBase).Row
    End Function

    Friend Shared Function GetImageHeight(ByVal target As Object) As Integer
        Return DirectCast(target, Image).Height
    End Function

    Friend Shared Function GetImageWidth(ByVal target As Object) As Integer
        Return DirectCast(target, Image).Width
    End Function

    ''' <summary>
    ''' MouseEventArgs X and Y are relative to the control that raised the event, not to the screen.
    ''' </summary>
    Friend Shared Function GetMouseX(ByVal target As Object) As Integer
        Return DirectCast(target, MouseEventArgs).X
    End Function

    Friend Shared Function GetMouseY(ByVal target As Object) As Integer
        Return DirectCast(target, MouseEventArgs).Y
    End Function

    Friend Shared Function GetRdDataDown(ByVal target As Object) As Object
        Return DirectCast(target, frmAccrualImportLayout).rdDataDown
    End Function

    ''' <summary>
    ''' A CellStyle is shared by every cell that uses it, so setting its colour recolours all those
    ''' cells at once, not one cell; GetCellStyleByName finds a style and SetCellStyle applies it.
    ''' </summary>
    Friend Shared Sub SetCellBackColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, CellStyle).BackColor = value
    End Sub

    Friend Shared Sub SetCellForeColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, CellStyle).ForeColor = value
    End Sub

    Friend Shared Sub SetCellImageAlign(ByVal target As Object, ByVal value As ImageAlignEnum)
        DirectCast(target, CellStyle).ImageAlign = value
    End Sub

    Friend Shared Sub SetControlLeft(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, Control).Left = value
    End Sub

    ''' <summary>
    ''' The value is also cast with DirectCast, so anything other than a Cursor or Nothing raises
    ''' InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetCursor(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Cursor = DirectCast(value, Cursor)
    End Sub

    Friend Shared Function GetColumnWidth(ByVal target As Object) As Integer
        Return DirectCast(target, Column).Width
    End Function

    Friend Shared Sub SetAllowFiltering(ByVal target As Object, ByVal value As Boolean)
        Global.WelroDex.clsFormWrappers.frmRGAvgHourlyStaffCosts.SetAllowFiltering(target, value)
    End Sub

    Friend Shared Function GetRows(ByVal target As Object) As Object
        Return DirectCast(target, C1FlexGridBase).Rows
    End Function

    ''' <summary>
    ''' Fixed colours returned as Color values for callers that pass colours through these helpers,
    ''' such as SetCellBackColor.
    ''' </summary>
    Friend Shared Function GetBisqueColor() As Color
        Return Color.Bisque
    End Function

    Friend Shared Function GetCellStyleByName(ByVal styles As Object, ByVal name As Object) As Object
        ' The name goes through CStr first, so a numeric key is turned into its text; for example
        ' 5 looks up the style named "5".
        Return DirectCast(styles, C1.Win.C1FlexGrid.CellStyleCollection)(CStr(name))
    End Function

    Friend Shared Function GetColumnAt(ByVal columns As Object, ByVal index As Integer) As Object
        Return DirectCast(columns, C1.Win.C1FlexGrid.ColumnCollection)(index)
    End Function

    Friend Shared Function GetYellowColor() As Color
        Return Color.Yellow
    End Function

    ''' <summary>
    ''' CStr runs before UCase, so a number becomes text first: 12.5 gives "12.5" under a culture
    ''' with a full-stop decimal separator, and "abc1" gives "ABC1".
    ''' </summary>
    Friend Shared Function ConvertToUpper(ByVal text As Object) As Object
        Return UCase(CStr(text))
    End Function

    Friend Shared Sub SetColumnWidth(ByVal target As Object, ByVal value As Integer)
        Global.WelroDex.frmCombinedLeaveUnavailability.SetColumnWidth(target, value)
    End Sub

    ''' <summary>
    ''' PointToClient turns a screen point into this control's client coordinates. With the
    ''' control's client origin at screen (100, 200), screen point (130, 215) becomes (30, 15).
    ''' HitTestGrid expects client coordinates, so a point from GetMousePosition must be converted
    ''' this way first.
    ''' </summary>
    Friend Shared Function ControlPointToClient(ByVal control As Object, ByVal screenPoint As Point) As Point
        Return DirectCast(control, Control).PointToClient(screenPoint)
    End Function

    Friend Shared Function HitTestGrid(ByVal grid As Object, ByVal point As Point) As C1.Win.C1FlexGrid.HitTestInfo
        Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGrid).HitTest(point)
    End Function

    ''' <summary>
    ''' The image goes through DirectCast to Image, so it must be an Image or Nothing; Nothing
    ''' passes the cast unchanged.
    ''' </summary>
    Friend Shared Sub SetCellImage(ByVal grid As Object, ByVal row As Integer, ByVal col As Integer, ByVal image As Object)
        DirectCast(grid, C1FlexGridBase).SetCellImage(row, col, DirectCast(image, Image))
    End Sub

    Friend Shared Sub LateSetComplexMember(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object, ByVal optimisticSet As Boolean, ByVal rValueBase As Boolean)
        Global.CompilerShims.RosterHelpers.InvokeLateSetComplex(target, targetType, memberName, arguments, argumentNames, typeArguments, optimisticSet, rValueBase)
    End Sub

    Friend Shared Sub LateSetMember(ByVal target As Object, ByVal targetType As Type, ByVal memberName As Object, ByVal arguments As Object, ByVal argumentNames As Object, ByVal typeArguments As Object)
        Global.CompilerShims.RosterHelpers.InvokeLateSet(target, targetType, memberName, arguments, argumentNames, typeArguments)
    End Sub

    Friend Shared Function GetRowAt(ByVal rows As Object, ByVal index As Integer) As Object
        Return Global.CompilerShims.RosterHelpers.GetRowAt(rows, index)
    End Function

    Friend Shared Sub SetRowHeight(ByVal row As Object, ByVal height As Integer)
        DirectCast(row, C1.Win.C1FlexGrid.Row).Height = height
    End Sub

    ''' <summary>
    ''' User data is stored with the cell but not displayed, so it can hold a key or object for
    ''' later lookup alongside the visible text.
    ''' </summary>
    Friend Shared Sub SetCellUserData(ByVal grid As Object, ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
        DirectCast(grid, C1FlexGridBase).SetUserData(row, col, value)
    End Sub

    Friend Shared Sub SetCellStyle(ByVal grid As Object, ByVal row As Integer, ByVal col As Integer, ByVal style As Object)
        DirectCast(grid, C1FlexGridBase).SetCellStyle(row, col, DirectCast(style, CellStyle))
    End Sub

    ''' <summary>
    ''' AutoSizeCol fits the column width to its current contents, so it only reflects cells filled
    ''' before the call.
    ''' </summary>
    Friend Shared Sub AutoSizeColumn(ByVal grid As Object, ByVal col As Integer)
        DirectCast(grid, C1FlexGridBase).AutoSizeCol(col)
    End Sub

    ''' <summary>
    ''' Control.MousePosition is in screen coordinates and is read at the moment of the call, not
    ''' taken from any earlier mouse event.
    ''' </summary>
    Friend Shared Function GetMousePosition() As Point
        Return Control.MousePosition
    End Function

    ''' <summary>
    ''' CInt rounds halves to the even integer, so 2.5 gives 2 and 3.5 gives 4; the string "12"
    ''' gives 12, Nothing gives 0, and a value outside Integer range raises OverflowException.
    ''' </summary>
    Friend Shared Function ToIntegerValue(ByVal value As Object) As Integer
        Return CInt(value)
    End Function

    ''' <summary>
    ''' Draws the control into the given rectangle of the bitmap; to capture an 80 by 20 control
    ''' whole, bounds would be (0, 0, 80, 20) on a bitmap at least that size.
    ''' </summary>
    Friend Shared Sub DrawControlToBitmap(ByVal control As Control, ByVal bitmap As Bitmap, ByVal bounds As Rectangle)
        control.DrawToBitmap(bitmap, bounds)
    End Sub

    ''' <summary>
    ''' GetHicon returns an unmanaged icon handle that the garbage collector does not free. Whoever
    ''' takes it owns it and must release it with the Win32 DestroyIcon call, or every call keeps
    ''' one GDI handle alive.
    ''' </summary>
    Friend Shared Function GetBitmapIcon(ByVal bitmap As Bitmap) As IntPtr
        Return bitmap.GetHicon()
    End Function

    ''' <summary>
    ''' Each call adds one more subscription, so calling this twice for the same control and handler
    ''' makes the handler run twice per event; the same holds for AddMouseDownHandler.
    ''' </summary>
    Friend Shared Sub AddMouseUpHandler(ByVal control As Object, ByVal handler As MouseEventHandler)
        AddHandler DirectCast(control, Control).MouseUp, handler
    End Sub

    Friend Shared Sub AddMouseDownHandler(ByVal control As Object, ByVal handler As MouseEventHandler)
        AddHandler DirectCast(control, Control).MouseDown, handler
    End Sub

    ''' <summary>
    ''' GetObjectValue returns a fresh boxed copy for a boxed value type and the same reference
    ''' otherwise, so the result does not see later changes made through the original boxed struct.
    ''' </summary>
    Friend Shared Function GetObjectValueCopy(ByVal value As Object) As Object
        Return System.Runtime.CompilerServices.RuntimeHelpers.GetObjectValue(value)
    End Function

    Friend Shared Sub SetAllowEditing(ByVal grid As Object, ByVal value As Boolean)
        DirectCast(grid, C1FlexGridBase).AllowEditing = value
    End Sub

    Friend Shared Sub SetAllowSorting(ByVal grid As Object, ByVal value As AllowSortingEnum)
        DirectCast(grid, C1FlexGridBase).AllowSorting = value
    End Sub

    Friend Shared Sub SetAllowDragging(ByVal grid As Object, ByVal value As AllowDraggingEnum)
        DirectCast(grid, C1FlexGridBase).AllowDragging = value
    End Sub

    ''' <summary>
    ''' The error rows of the layout grid: white text on red.
    ''' </summary>
    Friend Shared Function GetHighlightColor() As Color
        Return Color.Red
    End Function

    ''' <summary>
    ''' Lets a field label be dragged about the form: pressing starts the drag, moving follows the
    ''' pointer and releasing ends it.
    ''' </summary>
    Private NotInheritable Class ControlMouseHandler
        ''' <summary>
        ''' Both fields must be set before a handler is attached: a Nothing _ownerForm makes the
        ''' first forwarded event raise NullReferenceException, and a Nothing _sourceControl is
        ''' passed on to the form as Nothing.
        ''' </summary>
        Public _ownerForm As frmAccrualImportLayout
        ''' <summary>
        ''' Kept per instance so one handler method can tell the form which control raised the event
        ''' without reading sender.
        ''' </summary>
        Public _sourceControl As Control

        ''' <summary>
        ''' Ignores sender and e and hands only the stored control to the form's StartDragTracking.
        ''' </summary>
        Public Sub HandleMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            _ownerForm.StartDragTracking(_sourceControl)
        End Sub

        ''' <summary>
        ''' Joined to MouseMove: the label follows the pointer.
        ''' </summary>
        Public Sub HandleMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' Calls MoveDraggedControl on the form with the stored control; the mouse position in
            ' e is not passed on.
            _ownerForm.MoveDraggedControl(_sourceControl)
        End Sub

        ''' <summary>
        ''' Joined to MouseUp: the drag ends.
        ''' </summary>
        Public Sub HandleMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' Calls ClearControlDrag on the form with the stored control, again ignoring sender
            ' and e.
            _ownerForm.ClearControlDrag(_sourceControl)
        End Sub
    End Class
End Class
End Namespace
