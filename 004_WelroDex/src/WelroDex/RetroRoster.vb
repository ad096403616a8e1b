' Holds the per-cycle day count and a shift helper for the roster form, and exposes shared Friend
' members that give untyped access to the form's own controls and to grid, combo, tool-strip and
' cell-style objects. Each accessor takes Object arguments, casts them with DirectCast to the
' concrete type, and then reads or writes one property or calls one method. The other helpers pass
' their arguments straight to shared members on other classes. Dispose releases two print fonts
' and the component container only on explicit disposal, and the Finally block runs the base
' Dispose whether or not those calls throw.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RetroRoster
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Days per roster cycle: 14 when the fortnightly setting is on, otherwise 7. This initializer
    ''' runs when the form is constructed, before InitializeComponent, so that setting must already
    ''' be readable then.
    ''' </summary>
    Private _cycleLength As Integer = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
    Private _isInitialized As Boolean = True
    Private ghost As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Created by a field initializer, so the helper exists before InitializeComponent runs and
    ''' before any control event can reach it.
    ''' </summary>
    Private _shiftHelper As RetroRoster.clGShifthelper = New RetroRoster.clGShifthelper
    ''' <summary>
    ''' Shared, so this is one slot common to every RetroRoster instance rather than one per form.
    ''' </summary>
    Private Shared _defaultInstance As RetroRoster

    ''' <summary>
    ''' VB runs field initializers such as _cycleLength and _shiftHelper before this body, so they
    ''' cannot use any control that InitializeComponent creates.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is always disposed, even if disposing the
        ' components throws.
        Try
            ' The print fonts and the components are released only on an explicit Dispose call,
            ' the components only if the container was ever created.
            If disposing Then
                ' These calls are not guarded, so both fonts must be non-null whenever
                ' Dispose(True) runs. If either is null, a NullReferenceException escapes, though
                ' the Finally block still disposes the base form.
                _printHeaderFont.Dispose()
                _printFooterFont.Dispose()
            End If
            ' A form whose designer never created a container leaves _components as Nothing, so
            ' the check avoids a null dereference.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards its arguments unchanged, so the item type accepted and the value returned are
    ''' decided entirely by the target member.
    ''' </summary>
    Friend Shared Function AddComboItem(ByVal target As Object, ByVal item As Object) As Integer
        Return Global.WelroDex.frmSMSSend.AddComboItem(target, item)
    End Function

    Friend Shared Sub ClearComboItems(ByVal target As Object)
        Global.WelroDex.frmSMSSend.ClearComboItems(target)
    End Sub

    ''' <summary>
    ''' Takes a single packed Integer and leaves the split into alpha and colour channels to the
    ''' forwarded helper.
    ''' </summary>
    Friend Shared Function ColorFromArgb(ByVal a As Integer) As Color
        Return Global.RosterPrinting2.RosterPrintHelper.ColorFromArgb(a)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function ConvertToText(ByVal value As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertToText(value)
    End Function

    Friend Shared Function GetComboItems(ByVal target As Object) As Object
        Return Global.WelroDex.frmLorvoNoConfig.GetComboItems(target)
    End Function

    Friend Shared Function GetGridStyles(ByVal grid As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridStyles(grid)
    End Function

    Friend Shared Sub SetCellValue(ByVal grid As Object, ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
        Global.WelroDex.clsGenericAccrImport.SetCellValue(grid, row, col, value)
    End Sub

    Friend Shared Function StartsWithText(ByVal a As Object, ByVal b As Object) As Boolean
        Return Global.WelroDex.RosterStripAPIv1_0.StartsWithText(a, b)
    End Function

    ''' <summary>
    ''' Reads the older ContextMenu property, not ContextMenuStrip, so a control that only has a
    ''' strip attached yields Nothing.
    ''' </summary>
    Friend Shared Function GetContextMenu(ByVal target As Object) As Object
        Return DirectCast(target, Control).ContextMenu
    End Function

    ''' <summary>
    ''' DirectCast passes Nothing through, so a null target throws NullReferenceException on the
    ''' member access. A non-RetroRoster object throws InvalidCastException instead.
    ''' </summary>
    Friend Shared Function GetDeptsMenu(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).mnuDepts
    End Function

    Friend Shared Function GetDropDownItems(ByVal target As Object) As Object
        Return DirectCast(target, ToolStripDropDownItem).DropDownItems
    End Function

    Friend Shared Function GetLegendGrid(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).grdLegend
    End Function

    Friend Shared Function GetRolesMenu(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).mnuRoles
    End Function

    Friend Shared Function GetRosterCombo(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).cmbroster
    End Function

    ''' <summary>
    ''' Returns whatever object was last stored on the row or column, with no conversion. It is
    ''' Nothing if nothing was stored.
    ''' </summary>
    Friend Shared Function GetRowUserData(ByVal target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.RowCol).UserData
    End Function

    Friend Shared Function GetWeek1Grid(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).grdWeek1
    End Function

    Friend Shared Sub SetCellBackColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, C1.Win.C1FlexGrid.CellStyle).BackColor = value
    End Sub

    Friend Shared Sub SetCellForeColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, C1.Win.C1FlexGrid.CellStyle).ForeColor = value
    End Sub

    Friend Shared Sub SetCellTextAlign(ByVal target As Object, ByVal value As C1.Win.C1FlexGrid.TextAlignEnum)
        DirectCast(target, C1.Win.C1FlexGrid.CellStyle).TextAlign = value
    End Sub

    Friend Shared Sub SetToolStripBackColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, ToolStripItem).BackColor = value
    End Sub

    Friend Shared Sub SetToolStripForeColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, ToolStripItem).ForeColor = value
    End Sub

    ''' <summary>
    ''' DirectCast requires the value to already be a String, so a number throws instead of
    ''' converting. AddCellStyle uses CStr for its name and does convert.
    ''' </summary>
    Friend Shared Sub SetToolStripItemName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ToolStripItem).Name = DirectCast(value, String)
    End Sub

    Friend Shared Function GetRows(ByVal target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.C1FlexGrid).Rows
    End Function

    ''' <summary>
    ''' Sets how many rows at the top of the grid stay fixed as headers. GetRowAt indexes across
    ''' those fixed rows as well.
    ''' </summary>
    Friend Shared Sub SetFixedRows(ByVal rows As Object, ByVal value As Integer)
        DirectCast(rows, C1.Win.C1FlexGrid.RowCollection).Fixed = value
    End Sub

    Friend Shared Function GetDeptCombo(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).cmbDepts
    End Function

    Friend Shared Sub ClearToolStripItems(ByVal items As Object)
        DirectCast(items, ToolStripItemCollection).Clear()
    End Sub

    Friend Shared Sub SetSelectedComboIndex(ByVal combo As Object, ByVal index As Integer)
        DirectCast(combo, ComboBox).SelectedIndex = index
    End Sub

    ''' <summary>
    ''' Counts through ICollection, so any collection type that implements it is accepted.
    ''' CountDeptColours does exactly the same.
    ''' </summary>
    Friend Shared Function CountGroupColours(ByVal colours As Object) As Integer
        Return DirectCast(colours, System.Collections.ICollection).Count
    End Function

    Friend Shared Function CountDeptColours(ByVal colours As Object) As Integer
        Return DirectCast(colours, System.Collections.ICollection).Count
    End Function

    ''' <summary>
    ''' Attaches the style to a single cell, overriding the row and column styles for that cell
    ''' only.
    ''' </summary>
    Friend Shared Sub ApplyCellStyle(ByVal grid As Object, ByVal row As Integer, ByVal col As Integer, ByVal style As Object)
        DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).SetCellStyle(row, col, DirectCast(style, C1.Win.C1FlexGrid.CellStyle))
    End Sub

    ''' <summary>
    ''' CStr lets a numeric name through: 5 becomes the style name "5". The new style starts from
    ''' the settings of basedOn.
    ''' </summary>
    Friend Shared Function AddCellStyle(ByVal styles As Object, ByVal name As Object, ByVal basedOn As Object) As Object
        Return DirectCast(styles, C1.Win.C1FlexGrid.CellStyleCollection).Add(CStr(name), DirectCast(basedOn, C1.Win.C1FlexGrid.CellStyle))
    End Function

    Friend Shared Function FindCellStyle(ByVal styles As Object, ByVal name As Object) As Object
        Return DirectCast(styles, C1.Win.C1FlexGrid.CellStyleCollection)(CStr(name))
    End Function

    ''' <summary>
    ''' Resizes every column to fit its current contents, so call it after the cells have been
    ''' filled.
    ''' </summary>
    Friend Shared Sub AutoSizeGridColumns(ByVal grid As Object)
        DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).AutoSizeCols()
    End Sub

    ''' <summary>
    ''' Sets a process-wide static flag. Setting it to False turns off the debugger check for
    ''' cross-thread access on every control in the application, not just this form.
    ''' </summary>
    Friend Shared Sub SetCrossThreadCheck(ByVal value As Boolean)
        Control.CheckForIllegalCrossThreadCalls = value
    End Sub

    ''' <summary>
    ''' Resolves memberName at run time. The copyBack array marks which arguments, passed by
    ''' reference, receive values written back.
    ''' </summary>
    Friend Shared Function LateGetProperty(ByVal instance As Object, ByVal type As Type, ByVal memberName As String, ByVal arguments As Object(), ByVal argumentNames As String(), ByVal typeArguments As Type(), ByVal copyBack As Boolean()) As Object
        Return Microsoft.VisualBasic.CompilerServices.NewLateBinding.LateGet(instance, type, memberName, arguments, argumentNames, typeArguments, copyBack)
    End Function

    ''' <summary>
    ''' Returns the control the menu was opened over, which lets one shared menu serve several
    ''' grids.
    ''' </summary>
    Friend Shared Function GetMenuSourceControl(ByVal menu As Object) As Object
        Return DirectCast(menu, ContextMenuStrip).SourceControl
    End Function

    ''' <summary>
    ''' The Nothing guard avoids an exception here; an item not currently hosted in a strip still
    ''' returns Nothing from GetCurrentParent.
    ''' </summary>
    Friend Shared Function GetItemParent(ByVal item As Object) As Object
        If item Is Nothing Then Return Nothing
        Return DirectCast(item, ToolStripItem).GetCurrentParent()
    End Function

    Friend Shared Function GetCurrentRow(ByVal grid As Object) As Integer
        Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).Row
    End Function

    Friend Shared Function GetCurrentColumn(ByVal grid As Object) As Integer
        Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).Col
    End Function

    ''' <summary>
    ''' Searches only column col, beginning at rowStart. When wrap is True, a search that passes the
    ''' last row continues from the top.
    ''' </summary>
    Friend Shared Function FindRowByText(ByVal grid As Object, ByVal text As Object, ByVal rowStart As Integer, ByVal col As Integer, ByVal caseSensitive As Boolean, ByVal fullMatch As Boolean, ByVal wrap As Boolean) As Integer
        Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).FindRow(CStr(text), rowStart, col, caseSensitive, fullMatch, wrap)
    End Function

    Friend Shared Function FindColumnByName(ByVal cols As Object, ByVal name As Object) As Object
        Return DirectCast(cols, C1.Win.C1FlexGrid.ColumnCollection)(CStr(name))
    End Function

    ''' <summary>
    ''' Uses VB conversion rules rather than a plain cast: "True" becomes True, 0 becomes False and
    ''' Nothing becomes False.
    ''' </summary>
    Friend Shared Function ConvertToBool(ByVal value As Object) As Boolean
        Return CBool(value)
    End Function

    ''' <summary>
    ''' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4. Nothing becomes 0, and
    ''' non-numeric text throws InvalidCastException.
    ''' </summary>
    Friend Shared Function ConvertToInt(ByVal value As Object) As Integer
        Return CInt(value)
    End Function

    ''' <summary>
    ''' The index counts from the first row of the grid, so with one fixed row, index 1 is the first
    ''' data row.
    ''' </summary>
    Friend Shared Function GetRowAt(ByVal rows As Object, ByVal index As Integer) As Object
        Return DirectCast(rows, C1.Win.C1FlexGrid.RowCollection)(index)
    End Function

    ''' <summary>
    ''' The roster must be an ObsaTo.Core.Roster. It is converted into the clRoster printing model
    ''' starting at startDate.
    ''' </summary>
    Friend Shared Function BuildPrintableRoster(ByVal startDate As Date, ByVal roster As Object) As clRoster
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function

    ''' <summary>The title of a numbered message, read from the hidden string table.</summary>
    Friend Shared Function GetMsgTitle(ByVal id As Integer) As String
        ' The id is passed unchanged to the string table, so an unknown id gives whatever that
        ' lookup returns for it.
        Return StringTable.StringTable.GetMessageText(id)
    End Function
End Class

End Namespace
