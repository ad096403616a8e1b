' Holds the designer-declared controls and the item state of a popup list form, plus a set of
' shared helpers that other code calls with untyped arguments. Most helpers either forward to a
' shared member of another module, or DirectCast an Object to a Control, Form, CheckBox, Delegate,
' NewCombo or this popup and read or set one member, so a wrong type raises InvalidCastException
' rather than returning a default. ControlList, SortedControlList, ControlByText and
' HiddenControls keep the item controls in their several orders and groupings. Layout suspension
' on the list panel is bracketed by ResetControlStyle first and PrepareControl afterwards.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewComboPopup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is still disposed if clearing the item controls or
        ' disposing the container throws.
        Try
            ' Managed objects are only touched when disposing is True. The popup's own item
            ' controls are cleared before the designer container is disposed.
            If disposing Then
                ClearOldControls()
                ' _components stays Nothing unless the designer created a container, so the check
                ' avoids a NullReferenceException.
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods in the other part of this class attach to these controls
    ''' with Handles clauses.
    ''' </summary>
    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents nlblSearch As NewLabel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents nlTxtFilter As NewTextBox
    Friend WithEvents nlbtnCancel As NewButton
    Friend WithEvents nlBtnDone As NewButton
    Friend WithEvents fpnlList As System.Windows.Forms.FlowLayoutPanel
    ''' <summary>
    ''' Unlike the other designer controls, this checkbox is Public, so code outside the assembly
    ''' can reach it too.
    ''' </summary>
    Public WithEvents chkSelectAll As NewCheckBox
    Friend WithEvents nchkAlphaGroup As NewCheckBox
    Friend WithEvents pnldock As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel

#Region "Global Variables"
    Public ControlList As List(Of Control)
    Public SortedControlList As List(Of Control)
    ' this SortedList will contain the captions of the original list as the key, and the specific list of Controls as the value. 
    ' The Key and the Values will correspond to an index in the Sorted List
    Public ControlByText As SortedList(Of String, List(Of Control))
    ''' <summary>
    ''' Every field here starts as Nothing, 0 or False until code elsewhere in the class assigns it.
    ''' </summary>
    Public HiddenControls As List(Of Control)
    Public ReturnIndex As Integer
    Public ReturnStext As String
    ' in our local collection, there could be more than 1 entries (rows) with the same name/caption 
    ' (6 rows in the parent combo with the same value becomes 1 item in the child collection which contains 6 rows with the same text.)
    Private WithEvents SearchTimer As System.Windows.Forms.Timer
    Private _isDirty As Boolean
    Private _checkedIndex As Integer
    Private _maxTextWidth As Integer
    Private _filterActive As Boolean
#End Region

    ''' <summary>
    ''' Returns Object, so callers have to convert the message text themselves.
    ''' </summary>
    Friend Shared Function LookupItemByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetControlCollection(ByVal control As Object) As Object
        Return Global.WelroDex.frmMultiSiteTimeSheets.GetControlCollection(control)
    End Function

    Friend Shared Function GetWaitCursor() As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetWaitCursor()
    End Function

    Friend Shared Function GetWhiteColor() As Color
        Return Global.RosterPrinting2.RosterPrintHelper.GetWhiteColor()
    End Function

    ' The back colour of a ticked item: the hover blue the unticked items use for their text.
    Friend Shared Function GetButtonHoverColor() As Color
        ' Reads the BUTTON_BLUE_HOVER constant, so every call gives the same colour.
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.BUTTON_BLUE_HOVER
    End Function

    Friend Shared Sub HideControl(ByVal control As Object)
        Global.App.RosterHelpers.HideControl(control)
    End Sub

    Friend Shared Sub RemoveCheckedChangedHandler(ByVal checkBox As Object, ByVal handler As Object)
        Global.Availability.Dialogs.AvailabilityForm.RemoveCheckedChangedHandler(checkBox, handler)
    End Sub

    Friend Shared Sub SetButtonBackColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetButtonBackColor(target, value)
    End Sub

    Friend Shared Sub SetControlCursor(ByVal control As Object, ByVal cursor As Object)
        Global.Availability.Dialogs.AvailabilityForm.SetControlCursor(control, cursor)
    End Sub

    Friend Shared Sub SetControlForeColor(ByVal target As Object, ByVal value As Color)
        Global.App.RosterSelection.DayGroupForm.SetControlForeColor(target, value)
    End Sub

    Friend Shared Sub SetControlVisible(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    Friend Shared Function ToUpperText(ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.ToUpperText(text)
    End Function

    ''' <summary>
    ''' Target must be a NewCombo, not merely a Control, or the cast throws.
    ''' </summary>
    Friend Shared Function GetCheckBoxes(ByVal target As Object) As Boolean
        Return DirectCast(target, NewCombo).CheckBoxes
    End Function

    Friend Shared Function GetControlLocation(ByVal target As Object) As Point
        Return DirectCast(target, Control).Location
    End Function

    Friend Shared Function GetControlMargin(ByVal target As Object) As Padding
        Return DirectCast(target, Control).Margin
    End Function

    Friend Shared Function GetControlText(ByVal target As Object) As Object
        Return DirectCast(target, Control).Text
    End Function

    ''' <summary>
    ''' Together with GetDelegateTarget and InvokeMethod this calls a handler through reflection,
    ''' for example InvokeMethod(GetDelegateMethod(d), GetDelegateTarget(d), args).
    ''' </summary>
    Friend Shared Function GetDelegateMethod(ByVal target As Object) As Object
        Return DirectCast(target, [Delegate]).Method
    End Function

    ''' <summary>
    ''' Target is Nothing for a delegate bound to a Shared method, and MethodInfo.Invoke accepts
    ''' Nothing as the instance in that case.
    ''' </summary>
    Friend Shared Function GetDelegateTarget(ByVal target As Object) As Object
        Return DirectCast(target, [Delegate]).Target
    End Function

    Friend Shared Function GetDialogResult(ByVal target As Object) As DialogResult
        Return DirectCast(target, Form).DialogResult
    End Function

    ''' <summary>
    ''' Casting to frmNewComboPopup gives shared code access to this instance's list panel. The same
    ''' pattern is used for the filter box, parent combo and timer below.
    ''' </summary>
    Friend Shared Function GetListPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewComboPopup).fpnlList
    End Function

    Friend Shared Function IsControlVisible(ByVal target As Object) As Boolean
        Return DirectCast(target, Control).Visible
    End Function

    Friend Shared Sub SetControlTag(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Tag = value
    End Sub

    Friend Shared Sub SetDialogResult(ByVal target As Object, ByVal value As DialogResult)
        DirectCast(target, Form).DialogResult = value
    End Sub

    Friend Shared Function GetFilterTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewComboPopup).nlTxtFilter
    End Function

    Friend Shared Function GetStringLength(ByVal target As Object) As Integer
        Return Global.WelroDex.MYOB.modMYOBAPI.GetStringLength(target)
    End Function

    Friend Shared Function IsChecked(ByVal target As Object) As Boolean
        Return DirectCast(target, CheckBox).Checked
    End Function

    ''' <summary>
    ''' Instance form of GetFilterTimer; both return the same SearchTimer field.
    ''' </summary>
    Friend Function GetSearchTimer() As Timer
        Return SearchTimer
    End Function

    Friend Shared Function GetDefaultCursor() As Cursor
        Return Cursors.Default
    End Function

    ''' <summary>
    ''' Clears the list in place, so every other reference to the same List(Of Control) also sees it
    ''' empty.
    ''' </summary>
    Friend Shared Sub ClearControlList(ByVal list As Object)
        DirectCast(list, List(Of Control)).Clear()
    End Sub

    Friend Shared Function GetParentCombo(ByVal target As Object) As NewCombo
        Return DirectCast(target, frmNewComboPopup).mParentCombo
    End Function

    ''' <summary>
    ''' Argument must be a List(Of Boolean); an empty list gives 0.
    ''' </summary>
    Friend Shared Function GetFlagCount(ByVal flags As Object) As Integer
        Return DirectCast(flags, List(Of Boolean)).Count
    End Function

    Friend Shared Function GetFilterTimer(ByVal target As Object) As Timer
        Return DirectCast(target, frmNewComboPopup).SearchTimer
    End Function

    ''' <summary>
    ''' Handler must already be an EventHandler delegate. Adding the same handler twice makes it run
    ''' twice per CheckedChanged.
    ''' </summary>
    Friend Shared Sub AddCheckedChangedHandler(ByVal checkBox As Object, ByVal handler As Object)
        AddHandler DirectCast(checkBox, CheckBox).CheckedChanged, DirectCast(handler, EventHandler)
    End Sub

    ''' <summary>
    ''' Exceptions thrown by the invoked method come back wrapped in a TargetInvocationException.
    ''' </summary>
    Friend Shared Function InvokeMethod(ByVal method As Object, ByVal target As Object, ByVal arguments As Object()) As Object
        Return DirectCast(method, Reflection.MethodInfo).Invoke(target, arguments)
    End Function

    ' The list panel stops laying out while its items are reshown or scrolled, and is laid out
    ' and redrawn once afterwards.
    Friend Shared Sub ResetControlStyle(ByVal panel As Object)
        ' Must be balanced by a later PrepareControl on the same panel, or the panel stays
        ' suspended.
        ControlTools.ControlLayout.BeginUpdate(DirectCast(panel, Control))
    End Sub

    Friend Shared Sub PrepareControl(ByVal panel As Object)
        ' Call only after ResetControlStyle on the same panel, once the items have been changed.
        ControlTools.ControlLayout.EndUpdate(DirectCast(panel, Control))
    End Sub
End Class
End Namespace
