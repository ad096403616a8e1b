' Declares the designer-managed half of a roster strip user control: its disposal, its right-click
' context menu and tooltip, its colour and visibility state for roles and departments, and the
' events it raises to its host. Most of the file is a set of shared one-line wrappers that take an
' Object, cast it with DirectCast to a concrete WinForms, keyboard or domain type, and return one
' member or forward to a helper module. Because DirectCast does not convert, passing the wrong
' type throws InvalidCastException, and passing Nothing fails as soon as a member is read.
Imports SolriNia
Imports ObsaTo
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Math
Imports C1.Win.C1Chart
Imports System.Collections.Generic

Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose, not during finalization, when the
        ' objects they reference may already have been collected.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whatever the flag is, so the control's own handle and resources are
        ' always released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tipMain As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' The menu raised on a right click over the strip; WithEvents lets handlers elsewhere in the
    ''' partial class attach to it and its items with Handles clauses.
    ''' </summary>
    Friend WithEvents mnuRightClick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFromPatientUntilClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiFromPatientUntilRequired As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is a separator, despite its prefix, so it carries no text of its own.
    ''' </summary>
    Friend WithEvents tstbCustom As System.Windows.Forms.ToolStripSeparator

#Region "Declarations"

    ''' <summary>
    ''' clBlocks is the type whose StartTimePos is reached through GetStartTimePosition below.
    ''' </summary>
    Private mBlocks As clBlocks

    '  represents the lists that can be searched to locate right clicks etc 

    'below,the booleans tracking whether to show the role or not are no
    'longer terribly important. all the lines are drawn since the
    'implementation of "suppress all lines
    Private mbDeptVisible() As Boolean
    ''' <summary>
    ''' Role and department state is kept as separate parallel arrays, one for visibility and one
    ''' each for text and fill colours.
    ''' </summary>
    Private mbRoleVisible() As Boolean
    Private mcolRoleText() As Color
    Private mcolRoleFill() As Color
    Private mcolDeptText() As Color
    Private mcolDeptFill() As Color
    ''' <summary>
    ''' The normal and invalid text and fill pairs are single colours, not arrays, so they hold one
    ''' value for the whole strip.
    ''' </summary>
    Private mcolNormText As Color
    Private mcolNormFill As Color
    Private mcolInvalidText As Color
    Private mcolInvalidFill As Color

    ''' <summary>
    ''' Clock marks drawn on the strip; a mobile mark shows the hand cursor from GetExternalValue.
    ''' </summary>
    Private mClockMarks() As ClockMark
    Private msActionText As String

    'this holds the department that new splits for the current departments go into
    Private msDeptForNewSplits As String
    Private msSoleDepartment As String   'holds the only visible department that can be clocked in to
    Private msDefaultDepartment As String 'holds the "primary" department of the clock
    ''' <summary>
    ''' The read and save delegates are supplied by the host, so the last insert-into minutes value
    ''' is stored wherever the host keeps it and not in this control.
    ''' </summary>
    Private mcbReadLastInsertIntoMinutes As Func(Of Int32)
    Private mcbSaveLastInsertIntoMinutes As Action(Of Int32)

#End Region
#Region "Variables"

    Private VisibleRolesAndDepartments As List(Of String)

    ''' <summary>
    ''' A single flag for the whole strip, not one per row.
    ''' </summary>
    Private mbIsAltRow As Boolean

#End Region
#Region "Events"

    Public Event SelectionChanged As SelectionChangedEventHandler
    Public Event ActionClicked As ActionClickedEventHandler
    Public Event ManualEntry As ManualEntryEventHandler 'pass the text in
    Public Event InsertRow As InsertRowEventHandler
    Public Event CopyAcrossRosterClicked As CopyAcrossRosterClickedEventHandler
    Public Event BackupRosterStrip As BackupRosterStripEventHandler
    ''' <summary>
    ''' The three Refer_ mouse events pass mouse activity on the strip out to the host.
    ''' </summary>
    Public Event Refer_MouseMove As Refer_MouseMoveEventHandler
    Public Event Refer_MouseUp As Refer_MouseUpEventHandler
    Public Event Refer_MouseDown As Refer_MouseDownEventHandler
    Public Event GetNewShiftRef As GetNewShiftRefEventHandler
#End Region

    Public ForceSmallFont As Boolean
    Public SplitEndType As enmSplitEnds


    Public mbRosterByEmployeeView As Boolean

    Public ShiftRef As SolriNia.Core.Shift  'when the render is used, can be used to store reference to prior, after or shift being displayed. 

    ''' <summary>
    ''' The wrappers from here on are shared, so they hold no reference to any one strip; an
    ''' instance reaches them only by passing itself or one of its objects as the Object argument.
    ''' </summary>
    Friend Shared Function GetResourceString(ByVal id As Integer) As String
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function CompareTimes(ByVal first As Object, ByVal second As Object) As Integer
        Return Global.WelroDex.frmSMSSend.CompareTimes(first, second)
    End Function

    Friend Shared Function ConcatFourStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
        Return Global.WelroDex.Xero.modXero.ConcatFourStrings(first, second, third, fourth)
    End Function

    Friend Shared Function GetCursor(ByVal ctl As Object) As Object
        Return Global.CompilerShims.RosterHelpers.GetCursor(ctl)
    End Function

    Friend Shared Function GetLoggedInUserIndex(ByVal access As Object) As Integer
        Return Global.CompilerShims.RosterHelpers.GetLoggedInUserIndex(access)
    End Function

    Friend Shared Function GetStringListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetStringListCount(target)
    End Function

    Friend Shared Function StartProcess(ByVal fileName As Object) As Object
        Return Global.WelroDex.Xero.modXero.StartProcess(fileName)
    End Function

    Friend Shared Function GetClearMenuItem(ByVal target As Object) As Object
        ' The menu item getters need a RosterStripAPIv1_0 instance as the target; any other object
        ' throws.
        Return DirectCast(target, RosterStripAPIv1_0).tsmiClear
    End Function

    Friend Shared Function GetCopyMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, RosterStripAPIv1_0).tsmiCopy
    End Function

    Friend Shared Function GetCutMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, RosterStripAPIv1_0).tsmiCut
    End Function

    Friend Shared Function GetDropDownItems(ByVal target As Object) As Object
        Return DirectCast(target, ToolStripDropDownItem).DropDownItems
    End Function

    Friend Shared Function GetInsertIntoShiftMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, RosterStripAPIv1_0).tsmiInsertIntoShift
    End Function

    Friend Shared Function GetItemName(ByVal target As Object) As String
        Return DirectCast(target, ToolStripItem).Name
    End Function

    Friend Shared Function GetKeyboard(ByVal target As Object) As Object
        ' Used together with GetDefaultValue: My.Computer goes in, and its Keyboard comes out for
        ' IsCtrlKeyDown and IsShiftKeyDown.
        Return DirectCast(target, Devices.Computer).Keyboard
    End Function

    Friend Shared Function GetMouseButton(ByVal target As Object) As MouseButtons
        Return DirectCast(target, MouseEventArgs).Button
    End Function

    Friend Shared Function GetMouseX(ByVal target As Object) As Integer
        ' MouseEventArgs coordinates are relative to the client area of the control that raised
        ' the event, not to the screen.
        Return DirectCast(target, MouseEventArgs).X
    End Function

    Friend Shared Function GetMouseY(ByVal target As Object) As Integer
        Return DirectCast(target, MouseEventArgs).Y
    End Function

    Friend Shared Function GetPasteMenuItem(ByVal target As Object) As Object
        Return DirectCast(target, RosterStripAPIv1_0).tsmiPaste
    End Function

    Friend Shared Function GetRightClickMenu(ByVal target As Object) As Object
        Return DirectCast(target, RosterStripAPIv1_0).mnuRightClick
    End Function

    Friend Shared Function GetSearchTextBox(ByVal target As Object) As Object
        Return DirectCast(target, RosterStripAPIv1_0).tstbSearch
    End Function

    Friend Shared Function GetSplitGroupCount(ByVal target As Object) As Integer
        Return DirectCast(target, SolriNia.Core.APIIDGroupList(Of SolriNia.Core.Split)).Count
    End Function

    Friend Shared Function GetTipMain(ByVal target As Object) As Object
        Return DirectCast(target, RosterStripAPIv1_0).tipMain
    End Function

    Friend Shared Function GetToolStripItems(ByVal target As Object) As Object
        Return DirectCast(target, ToolStrip).Items
    End Function

    Friend Shared Function IsCtrlKeyDown(ByVal target As Object) As Boolean
        ' The key state is read at the moment of the call, not taken from any event arguments.
        Return DirectCast(target, Devices.Keyboard).CtrlKeyDown
    End Function

    Friend Shared Sub SetItemText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ToolStripItem).Text = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetItemVisible(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ToolStripItem).Visible = value
    End Sub

    Friend Shared Function GetArrangedElementCount(ByVal target As Object) As Integer
        ' The Controls collection of a control derives from ArrangedElementCollection, so it can
        ' be counted here.
        Return DirectCast(target, Windows.Forms.Layout.ArrangedElementCollection).Count
    End Function

    Friend Shared Function IsShiftKeyDown(ByVal target As Object) As Boolean
        Return DirectCast(target, Devices.Keyboard).ShiftKeyDown
    End Function

    Friend Shared Function GetRebrandForeColor() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
    End Function

    Friend Shared Function GetToolStripItemAt(ByVal items As Object, ByVal index As Integer) As Object
        ' The index must lie between 0 and Count - 1 of the collection, or the indexer throws.
        Return DirectCast(items, ToolStripItemCollection)(index)
    End Function

    Friend Shared Function IsSystemEngineerUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    Friend Shared Sub SetItemEnabled(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ToolStripItem).Enabled = value
    End Sub

    Friend Shared Function IsRebrandDarkMode() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    Friend Shared Function GetItemTag(ByVal target As Object) As Object
        Return DirectCast(target, ToolStripItem).Tag
    End Function

    Friend Shared Function GetSearchSeparator(ByVal target As Object) As ToolStripItem
        Return DirectCast(target, RosterStripAPIv1_0).tstbSearchSeperator
    End Function

    Friend Shared Sub ShowDropDown(ByVal menu As Object, ByVal owner As Control, ByVal x As Integer, ByVal y As Integer)
        DirectCast(menu, ContextMenuStrip).Show(owner, x, y)
    End Sub

    Friend Shared Function AreCursorsEqual(ByVal first As Object, ByVal second As Cursor) As Boolean
        ' Object.Equals accepts Nothing on either side: two Nothing values are equal, and only one
        ' Nothing gives False.
        Return Object.Equals(first, second)
    End Function

    ''' <summary>The local computer, whose Keyboard gives the Shift and Ctrl state.</summary>
    Friend Shared Function GetDefaultValue() As Devices.Computer
        Return My.Computer
    End Function

    ''' <summary>Late-bound "a > b", as the menu item tags hold boxed indexes.</summary>
    Friend Shared Function IsObjectGreater(ByVal first As Object, ByVal second As Object, ByVal textCompare As Boolean) As Boolean
        ' The comparison is resolved at run time from the boxed types. For example, boxed integers
        ' 5 and 3 give True, but the strings "10" and "9" are compared as text and give False;
        ' textCompare True makes string comparison ignore case.
        Return CompilerServices.Operators.ConditionalCompareObjectGreater(first, second, textCompare)
    End Function

    ''' <summary>The pointer over a mobile clock mark, which opens its map position when clicked.</summary>
    Friend Shared Function GetExternalValue() As Cursor
        Return Cursors.Hand
    End Function

    Private Shared Function IndexOfDepartment(ByVal departments As clDepartments, ByVal name As String) As Integer
        ' The result is the position of the name within the department list's Items.
        Return departments.Items.IndexOf(name)
    End Function

    Friend Shared Function IsTimeAtOrAfter(ByVal first As Object, ByVal second As Object) As Boolean
        ' Both arguments must be clTime, and the result comes from the >= operator that clTime
        ' defines.
        Return DirectCast(first, clTime) >= DirectCast(second, clTime)
    End Function

    Private Shared Function GetStartTimePosition(ByVal blocks As clBlocks, ByVal time As clTime) As Integer
        Return blocks.StartTimePos(time)
    End Function

    Private Shared Function ColorFromValue(ByVal argb As Integer) As Color
        ' The integer packs alpha, red, green and blue from the high byte down. For example
        ' &HFFFF0000 gives A=255, R=255, G=0 and B=0, which is opaque red; a value whose top byte
        ' is zero gives a fully transparent colour.
        Return Color.FromArgb(argb)
    End Function

    ''' <summary>The lighter top of a piece's gradient fill.</summary>
    Private Shared Function GetLighterColor(ByVal colour As Color) As Color
        ' ControlPaint.Light returns a lighter shade of the colour given, so the top and bottom of
        ' the gradient keep the same hue.
        Return ControlPaint.Light(colour)
    End Function

    Friend Shared Sub SetToolTipText(ByVal tip As Object, ByVal target As Control, ByVal text As String)
        ' Setting a tooltip replaces any text already set for that control on the same ToolTip.
        DirectCast(tip, ToolTip).SetToolTip(target, text)
    End Sub
End Class
End Namespace
