' Shared helpers that each cast an Object argument to one concrete Windows Forms, collection or
' application type and then do a single property read or write, event subscription, conversion or
' call on it. They let callers holding untyped references work with this form, its controls and
' the roster, staff and SMS result data behind it. None of the helpers declares a field, so they
' share no state of their own. Every cast is DirectCast: an argument of the wrong type raises
' InvalidCastException, and Nothing passes the cast only to fail at the member access, unless a
' string operator or function accepts Nothing. Order matters only where the underlying API needs
' it, such as layout resumption, auto-scaling setup and handler subscription.
Imports WelroDex.ClickSend

Namespace WelroDex
Partial Public Class frmSMSSend
    Inherits System.Windows.Forms.Form

    Friend Shared Sub SetComboShowSelectAll(target As Object, value As Boolean)
        DirectCast(target, ucChkcombo)._ShowSelectAll = value
    End Sub

    Friend Shared Sub SetComboDisplayMember(target As Object, value As Object)
        DirectCast(target, ucChkcombo).DisplayMember = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetComboLoadingData(target As Object, value As Boolean)
        DirectCast(target, ucChkcombo).LoadingData = value
    End Sub

    ''' <summary>
    ''' Returns the form's HelpToolTip as Object; SetToolTipIsBalloon must receive it (or another
    ''' ToolTip) or its cast fails.
    ''' </summary>
    Friend Shared Function GetHelpToolTip(target As Object) As Object
        Return DirectCast(target, frmSMSSend).HelpToolTip
    End Function

    Friend Shared Sub SetToolTipIsBalloon(target As Object, value As Boolean)
        DirectCast(target, ToolTip).IsBalloon = value
    End Sub

    ''' <summary>
    ''' The Windows Forms designer sets AutoScaleDimensions before AutoScaleMode, so scaling is
    ''' computed against the right base size; callers should keep that order.
    ''' </summary>
    Friend Shared Sub SetAutoScaleDimensions(target As Object, value As SizeF)
        DirectCast(target, ContainerControl).AutoScaleDimensions = value
    End Sub

    Friend Shared Sub SetAutoScaleMode(target As Object, value As AutoScaleMode)
        DirectCast(target, ContainerControl).AutoScaleMode = value
    End Sub

    ''' <summary>
    ''' ClientSize is the interior area, excluding the border and title bar.
    ''' </summary>
    Friend Shared Sub SetFormClientSize(target As Object, value As Size)
        DirectCast(target, Form).ClientSize = value
    End Sub

    ''' <summary>
    ''' False removes the title-bar system menu together with the minimize, maximize and close
    ''' buttons.
    ''' </summary>
    Friend Shared Sub SetFormControlBox(target As Object, value As Boolean)
        DirectCast(target, Form).ControlBox = value
    End Sub

    ''' <summary>
    ''' Returns the Control.ControlCollection typed as Object, so callers must cast it back before
    ''' adding children.
    ''' </summary>
    Friend Shared Function GetControlControls(target As Object) As Object
        Return DirectCast(target, Control).Controls
    End Function

    Friend Shared Sub SetFormBorderStyle(target As Object, value As FormBorderStyle)
        DirectCast(target, Form).FormBorderStyle = value
    End Sub

    ''' <summary>
    ''' With KeyPreview True the form receives key events before the focused control, which lets a
    ''' KeyDown handler attached to the form through AddControlKeyDownHandler see keys typed in any
    ''' child.
    ''' </summary>
    Friend Shared Sub SetFormKeyPreview(target As Object, value As Boolean)
        DirectCast(target, Form).KeyPreview = value
    End Sub

    Friend Shared Sub SetFormMaximizeBox(target As Object, value As Boolean)
        DirectCast(target, Form).MaximizeBox = value
    End Sub

    Friend Shared Sub SetFormShowInTaskbar(target As Object, value As Boolean)
        DirectCast(target, Form).ShowInTaskbar = value
    End Sub

    ''' <summary>
    ''' StartPosition only takes effect if set before the form is first shown.
    ''' </summary>
    Friend Shared Sub SetFormStartPosition(target As Object, value As FormStartPosition)
        DirectCast(target, Form).StartPosition = value
    End Sub

    Friend Shared Sub SetFormText(target As Object, value As Object)
        DirectCast(target, Form).Text = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Pairs with an earlier SuspendLayout; passing True also lays out pending changes at once,
    ''' while False defers them until PerformControlLayout or the next layout pass.
    ''' </summary>
    Friend Shared Sub ResumeControlLayout(target As Object, performLayout As Boolean)
        DirectCast(target, Control).ResumeLayout(performLayout)
    End Sub

    Friend Shared Sub PerformControlLayout(target As Object)
        DirectCast(target, Control).PerformLayout()
    End Sub

    ''' <summary>
    ''' Removing a delegate that is not subscribed does nothing and raises no error; delegates match
    ''' by target object and method.
    ''' </summary>
    Friend Shared Sub RemoveControlClickHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, Control).Click, DirectCast(handler, EventHandler)
    End Sub

    ''' <summary>
    ''' AddHandler does not check for an existing subscription, so adding the same handler twice
    ''' makes it run twice per click; pair with the Remove helper when re-attaching.
    ''' </summary>
    Friend Shared Sub AddControlClickHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, Control).Click, DirectCast(handler, EventHandler)
    End Sub

    Friend Shared Sub RemoveControlTextChangedHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, Control).TextChanged, DirectCast(handler, EventHandler)
    End Sub

    Friend Shared Sub AddControlTextChangedHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, Control).TextChanged, DirectCast(handler, EventHandler)
    End Sub

    Friend Shared Sub RemoveComboSelectedIndexChangedHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, ComboBox).SelectedIndexChanged, DirectCast(handler, EventHandler)
    End Sub

    ''' <summary>
    ''' Together with the Remove helper above, this lets callers detach the handler while filling or
    ''' reselecting the combo, because setting SelectedIndex or SelectedItem in code raises
    ''' SelectedIndexChanged.
    ''' </summary>
    Friend Shared Sub AddComboSelectedIndexChangedHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, ComboBox).SelectedIndexChanged, DirectCast(handler, EventHandler)
    End Sub

    Friend Shared Sub AddControlMouseHoverHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, Control).MouseHover, DirectCast(handler, EventHandler)
    End Sub

    ''' <summary>
    ''' The handler must already be a ucChkcombo.SelectedIndexChangedEventHandler; a plain
    ''' EventHandler with a matching signature still fails the cast, as delegate types do not
    ''' convert.
    ''' </summary>
    Friend Shared Sub RemoveUcSelectedIndexChangedHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, ucChkcombo).SelectedIndexChanged, DirectCast(handler, ucChkcombo.SelectedIndexChangedEventHandler)
    End Sub

    Friend Shared Sub AddUcSelectedIndexChangedHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, ucChkcombo).SelectedIndexChanged, DirectCast(handler, ucChkcombo.SelectedIndexChangedEventHandler)
    End Sub

    Friend Shared Sub InvokeBootstrap()
        Startup.Placeholder.DoNothing()
    End Sub

    Friend Shared Sub AddControlKeyDownHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, Control).KeyDown, DirectCast(handler, KeyEventHandler)
    End Sub

    ''' <summary>
    ''' Shown is raised only the first time the form is displayed, after Load.
    ''' </summary>
    Friend Shared Sub AddFormShownHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, Form).Shown, DirectCast(handler, EventHandler)
    End Sub

    Friend Shared Function GetStringListCount(target As Object) As Integer
        Return DirectCast(target, List(Of String)).Count
    End Function

    Friend Shared Function GetComboItems(target As Object) As Object
        Return DirectCast(target, ComboBox).Items
    End Function

    ''' <summary>
    ''' Returns the index at which the item was stored; when the combo is sorted this is the sorted
    ''' position, not the end of the list. Adding Nothing throws ArgumentNullException.
    ''' </summary>
    Friend Shared Function AddComboItem(target As Object, item As Object) As Integer
        Return DirectCast(target, ComboBox.ObjectCollection).Add(item)
    End Function

    ''' <summary>
    ''' -1 clears the selection; any other value outside 0 to Count-1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Sub SetComboSelectedIndex(target As Object, index As Integer)
        DirectCast(target, ComboBox).SelectedIndex = index
    End Sub

    ''' <summary>
    ''' Uses the Visual Basic Format function with a named or custom style string, under the current
    ''' culture.
    ''' </summary>
    Friend Shared Function FormatValue(value As Object, style As Object) As Object
        Return Format(value, DirectCast(style, String))
    End Function

    Friend Shared Function GetComboItemCount(target As Object) As Integer
        Return DirectCast(target, ComboBox.ObjectCollection).Count
    End Function

    ''' <summary>
    ''' Returns a negative number, zero or a positive number by comparing ticks only, so Kind is
    ''' ignored.
    ''' </summary>
    Friend Shared Function CompareDateTimes(first As DateTime, second As DateTime) As Integer
        Return DateTime.Compare(first, second)
    End Function

    Friend Shared Sub CloseForm(target As Object)
        DirectCast(target, Form).Close()
    End Sub

    Friend Shared Sub AddFormLoadHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, Form).Load, DirectCast(handler, EventHandler)
    End Sub

    Friend Shared Function IsComponentInDesignMode(target As Object) As Boolean
        Return ColorImaging.UiHelpers.IsRunningInDesigner(DirectCast(target, System.ComponentModel.IComponent))
    End Function

    Friend Shared Sub SetControlVisible(target As Object, value As Boolean)
        DirectCast(target, Control).Visible = value
    End Sub

    ''' <summary>
    ''' A Nothing or empty oldValue throws, while a Nothing newValue removes every occurrence; for
    ''' example "a-b-c" with "-" and Nothing gives "abc".
    ''' </summary>
    Friend Shared Function ReplaceString(text As Object, oldValue As Object, newValue As Object) As Object
        Return DirectCast(text, String).Replace(DirectCast(oldValue, String), DirectCast(newValue, String))
    End Function

    ''' <summary>
    ''' CLng parses under the current culture and rounds halves to even, so "2.5" gives 2 and "3.5"
    ''' gives 4; non-numeric text throws InvalidCastException.
    ''' </summary>
    Friend Shared Function ParseLong(text As Object) As Long
        Return CLng(DirectCast(text, String))
    End Function

    ''' <summary>
    ''' Resets the Visual Basic Err object, undoing what SetProjectError recorded.
    ''' </summary>
    Friend Shared Sub ClearProjectError()
        Err.Clear()
    End Sub

    Friend Shared Function GetStaffMobileNo(entry As Object) As Object
        Return RosterRules2.StaffRosterHelpers.GetMobileNo(DirectCast(entry, clStaff.Entry))
    End Function

    ''' <summary>
    ''' Local time, including the time of day, not just the date.
    ''' </summary>
    Friend Shared Function GetCurrentTime() As DateTime
        Return Now
    End Function

    Friend Shared Function GetGroupAt(target As Object, PeriodStartDate As DateTime) As Object
        Return DirectCast(target, clGroups).At(PeriodStartDate)
    End Function

    ''' <summary>
    ''' Returns -1, 0 or 1, and treats Nothing as an empty string. With textCompare True, "abc" and
    ''' "ABC" give 0; in binary mode they give 1, because "a" sorts after "A" by character code.
    ''' </summary>
    Friend Shared Function CompareStrings(first As Object, second As Object, textCompare As Boolean) As Integer
        Return StrComp(DirectCast(first, String), DirectCast(second, String), If(textCompare, CompareMethod.Text, CompareMethod.Binary))
    End Function

    ''' <summary>
    ''' The &amp; operator treats a Nothing string as empty, so Nothing and "x" give "x"; the same
    ''' holds for the three- and four-part versions.
    ''' </summary>
    Friend Shared Function ConcatStrings2(first As Object, second As Object) As Object
        Return DirectCast(first, String) & DirectCast(second, String)
    End Function

    Friend Shared Function ConcatStrings4(first As Object, second As Object, third As Object, fourth As Object) As Object
        Return DirectCast(first, String) & DirectCast(second, String) & DirectCast(third, String) & DirectCast(fourth, String)
    End Function

    Friend Shared Function GetPayGroupRoleIndex(target As Object, first As Object, second As Object) As Integer
        Return DirectCast(target, clGroups.clPayGroup).IndexOfRole(DirectCast(first, String), DirectCast(second, String))
    End Function

    Friend Shared Function GetSplitBreakDifferential(target As Object) As Integer
        Return DirectCast(target, clGarviDexSettings).SplitBreakDifferential
    End Function

    Friend Shared Function ConcatStrings3(first As Object, second As Object, third As Object) As Object
        Return DirectCast(first, String) & DirectCast(second, String) & DirectCast(third, String)
    End Function

    Friend Shared Function GetSplitCount(target As Object) As Integer
        Return DirectCast(target, List(Of clHoursRoster.clSplit)).Count
    End Function

    Friend Shared Function CompareTimes(first As Object, second As Object) As Integer
        Return DirectCast(first, clTime) - DirectCast(second, clTime)
    End Function

    ''' <summary>
    ''' CDbl follows the current culture's decimal separator, so "1,5" and "1.5" parse differently
    ''' from one locale to another.
    ''' </summary>
    Friend Shared Function ParseDouble(text As Object) As Double
        Return CDbl(DirectCast(text, String))
    End Function

    Friend Shared Function GetListViewItems(target As Object) As Object
        Return DirectCast(target, ListView).Items
    End Function

    ''' <summary>
    ''' Returns the newly created ListViewItem, so callers can add subitems or set Tag on it.
    ''' </summary>
    Friend Shared Function AddListViewItem(target As Object, text As Object) As Object
        Return DirectCast(target, ListView.ListViewItemCollection).Add(DirectCast(text, String))
    End Function

    ''' <summary>
    ''' The SubItems collection starts with the item's own text at index 0, so the first added
    ''' subitem lands at index 1.
    ''' </summary>
    Friend Shared Function GetListViewItemSubItems(target As Object) As Object
        Return DirectCast(target, ListViewItem).SubItems
    End Function

    Friend Shared Function AddSubItem(target As Object, text As Object) As Object
        Return DirectCast(target, ListViewItem.ListViewSubItemCollection).Add(DirectCast(text, String))
    End Function

    ''' <summary>
    ''' Integers format without grouping separators, so 1234 gives "1234" and -5 gives "-5".
    ''' </summary>
    Friend Shared Function IntToString(value As Integer) As Object
        Return CStr(value)
    End Function

    Friend Shared Sub SetListViewItemTag(target As Object, value As Object)
        DirectCast(target, ListViewItem).Tag = value
    End Sub

    ''' <summary>
    ''' When the ListView shows check boxes, setting Checked in code raises the item-check events
    ''' just as a user click does.
    ''' </summary>
    Friend Shared Sub SetListViewItemChecked(target As Object, value As Boolean)
        DirectCast(target, ListViewItem).Checked = value
    End Sub

    ''' <summary>
    ''' Records the exception in the Visual Basic Err object so Err.Number and Err.Description
    ''' reflect it until ClearProjectError is called.
    ''' </summary>
    Friend Shared Sub SetProjectError(ex As Object)
        Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(DirectCast(ex, Exception))
    End Sub

    Friend Shared Function GetComboText(target As Object) As Object
        Return DirectCast(target, ComboBox).Text
    End Function

    ''' <summary>
    ''' A Nothing string yields DateTime.MinValue rather than throwing; other text is parsed under
    ''' the current culture, so day and month order depends on locale.
    ''' </summary>
    Friend Shared Function ParseDateTime(text As Object) As DateTime
        Return Convert.ToDateTime(DirectCast(text, String))
    End Function

    ''' <summary>
    ''' Nothing elements in the array count as empty strings, but a Nothing array throws
    ''' ArgumentNullException.
    ''' </summary>
    Friend Shared Function ConcatStringArray(values As Object) As Object
        Return String.Concat(DirectCast(values, String()))
    End Function

    ''' <summary>
    ''' Later elements shift down by one, so removing index 1 from five splits leaves the old index
    ''' 2 at index 1; loops that remove should run from the end.
    ''' </summary>
    Friend Shared Sub RemoveSplitAt(target As Object, index As Integer)
        DirectCast(target, List(Of clHoursRoster.clSplit)).RemoveAt(index)
    End Sub

    Friend Shared Function GetDayRosterBreakMinutes(target As Object) As Integer
        Return DirectCast(target, clHoursRoster.clDay).RosterBreakMinutes
    End Function

    Friend Shared Function GetControlVisible(target As Object) As Boolean
        Return DirectCast(target, Control).Visible
    End Function

    Friend Shared Function GetTextBoxText(target As Object) As Object
        Return DirectCast(target, TextBox).Text
    End Function

    ''' <summary>
    ''' Removes leading and trailing white space only; a Nothing argument throws
    ''' NullReferenceException.
    ''' </summary>
    Friend Shared Function TrimString(text As Object) As Object
        Return DirectCast(text, String).Trim()
    End Function

    Friend Shared Function GetCheckedItemCount(target As Object) As Integer
        Return DirectCast(target, ListView.CheckedListViewItemCollection).Count
    End Function

    ''' <summary>
    ''' CheckedItems holds only the checked rows, in display order.
    ''' </summary>
    Friend Shared Function GetCheckedItems(target As Object) As Object
        Return DirectCast(target, ListView).CheckedItems
    End Function

    Friend Shared Function GetListViewItemTag(target As Object) As Object
        Return DirectCast(target, ListViewItem).Tag
    End Function

    ''' <summary>
    ''' The index counts checked items only; if only the fourth row is checked, it is index 0 here.
    ''' </summary>
    Friend Shared Function GetCheckedItemAt(target As Object, index As Integer) As Object
        Return DirectCast(target, ListView.CheckedListViewItemCollection)(index)
    End Function

    ''' <summary>
    ''' Both operands are Object, so &amp; converts each to a string at run time: "Total: " and 12
    ''' give "Total: 12", and Nothing counts as empty.
    ''' </summary>
    Friend Shared Function ConcatObjects(first As Object, second As Object) As Object
        Return first & second
    End Function

    Friend Shared Function ObjectToString(value As Object) As Object
        Return CStr(value)
    End Function

    Friend Shared Function GetSmsResultCount(target As Object) As Integer
        Return DirectCast(target, List(Of SMSResult)).Count
    End Function

    Friend Shared Function GetSmsUsageCount(target As Object) As Integer
        Return DirectCast(target, SMSResult).UsageCount()
    End Function

    Friend Shared Function GetObjectListCount(target As Object) As Integer
        Return DirectCast(target, List(Of Object)).Count
    End Function

    Friend Shared Function GetDayListCount(target As Object) As Integer
        Return DirectCast(target, ObsaTo.Core.Roster.DayList).Count
    End Function

    Friend Shared Function GetDayListKeyAt(target As Object, index As Integer) As DateTime
        Return DirectCast(target, ObsaTo.Core.Roster.DayList).Keys(index)
    End Function

    Friend Shared Function GetDayListItem(target As Object, key As DateTime) As Object
        Return DirectCast(target, ObsaTo.Core.Roster.DayList)(key)
    End Function

    ''' <summary>
    ''' KeyCode excludes modifier keys, so Ctrl+S reports Keys.S; check the event's Control, Shift
    ''' or Alt properties separately.
    ''' </summary>
    Friend Shared Function GetKeyCode(target As Object) As Keys
        Return DirectCast(target, KeyEventArgs).KeyCode
    End Function

    Friend Shared Sub StartVideoAssistance()
        _comodMain.StartVideoAssist()
    End Sub

    Friend Shared Sub ClearListViewItems(target As Object)
        DirectCast(target, ListView.ListViewItemCollection).Clear()
    End Sub

    Friend Shared Function GetComboSelectedItem(target As Object) As Object
        Return DirectCast(target, ComboBox).SelectedItem
    End Function

    ''' <summary>
    ''' CDate accepts a Date unchanged and parses strings under the current culture; anything else
    ''' throws InvalidCastException.
    ''' </summary>
    Friend Shared Function ConvertToDate(value As Object) As DateTime
        Return CDate(value)
    End Function

    Friend Shared Function GetRowCount(target As Object) As Integer
        Return DirectCast(target, List(Of clHoursRoster.clRow)).Count
    End Function

    Friend Shared Function GetRowMinutesForWeek2(target As Object, ForSMSOnly As Boolean) As Long
        Return DirectCast(target, clHoursRoster.clRow).MinutesRosteredForWeek2(ForSMSOnly)
    End Function

    Friend Shared Function GetRowMinutesForWeek1(target As Object, ForSMSOnly As Boolean) As Long
        Return DirectCast(target, clHoursRoster.clRow).MinutesRosteredForWeek1(ForSMSOnly)
    End Function

    ''' <summary>
    ''' Returns -1 when nothing is selected.
    ''' </summary>
    Friend Shared Function GetComboSelectedIndex(target As Object) As Integer
        Return DirectCast(target, ComboBox).SelectedIndex
    End Function

    ''' <summary>
    ''' Clearing the items also leaves the combo with no selection, so SelectedIndex reads -1
    ''' afterward.
    ''' </summary>
    Friend Shared Sub ClearComboItems(target As Object)
        DirectCast(target, ComboBox.ObjectCollection).Clear()
    End Sub

    ''' <summary>
    ''' Returns its argument unchanged.
    ''' </summary>
    Friend Shared Function GetObjectValue(value As Object) As Object
        Return value
    End Function

    Friend Shared Sub SetComboSelectedItem(target As Object, item As Object)
        DirectCast(target, ComboBox).SelectedItem = item
    End Sub

    ''' <summary>
    ''' Sorting uses the ListView's ListViewItemSorter if one is set, otherwise the Sorting order
    ''' applied to item text.
    ''' </summary>
    Friend Shared Sub SortListView(target As Object)
        DirectCast(target, ListView).Sort()
    End Sub

    Friend Shared Function GetDepartmentCount(target As Object) As Integer
        Return DirectCast(target, List(Of clGarviDexSettings.clDepartment)).Count
    End Function

    ''' <summary>
    ''' Throws ArgumentOutOfRangeException for an index outside 0 to Count-1.
    ''' </summary>
    Friend Shared Function GetListViewItemAt(target As Object, index As Integer) As Object
        Return DirectCast(target, ListView.ListViewItemCollection)(index)
    End Function

    Friend Shared Function GetListViewItemCount(target As Object) As Integer
        Return DirectCast(target, ListView.ListViewItemCollection).Count
    End Function

    Friend Shared Function GetSubItemCount(target As Object) As Integer
        Return DirectCast(target, ListViewItem.ListViewSubItemCollection).Count
    End Function

    ''' <summary>
    ''' Index 0 is the item's main text; columns after the first start at 1.
    ''' </summary>
    Friend Shared Function GetSubItemAt(target As Object, index As Integer) As Object
        Return DirectCast(target, ListViewItem.ListViewSubItemCollection)(index)
    End Function

    Friend Shared Sub SetSubItemText(target As Object, text As Object)
        DirectCast(target, ListViewItem.ListViewSubItem).Text = DirectCast(text, String)
    End Sub

    Friend Shared Function GetStaffEntryCount(target As Object) As Integer
        Return DirectCast(target, List(Of clStaff.Entry)).Count
    End Function

    Friend Shared Function IsStaffTerminated(entry As Object) As Boolean
        Return DirectCast(entry, clStaff.Entry).IsTerminated
    End Function

    ''' <summary>
    ''' Delegates to the form's own IncludethisEmployee, so the target must be this form type.
    ''' </summary>
    Friend Shared Function IsIncludedEmployee(target As Object, StaffIndex As Integer) As Boolean
        Return DirectCast(target, frmSMSSend).IncludethisEmployee(StaffIndex)
    End Function

    Friend Shared Function AllDepartmentsAccessible(target As Object) As Boolean
        Return DirectCast(target, clAccess).AllDepartmentsAccessible()
    End Function

    ''' <summary>
    ''' Passes the numeric id straight to StringTable.GetMessageText and returns its result untyped.
    ''' </summary>
    Friend Shared Function GetResourceObject(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' This and the following accessors return one named control of the form as Object; a target of
    ''' any other form type fails the cast.
    ''' </summary>
    Friend Shared Function GetDeptsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmSMSSend).pnlDepts
    End Function

    Friend Shared Function GetInstructLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmSMSSend).lblInstruct
    End Function

    Friend Shared Function GetMainListView(ByVal target As Object) As Object
        Return DirectCast(target, frmSMSSend).lvwMain
    End Function

    Friend Shared Function GetMessagePanel(ByVal target As Object) As Object
        Return DirectCast(target, frmSMSSend).pnlMessage
    End Function

    Friend Shared Function GetMessageTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmSMSSend).txtMessage
    End Function

    Friend Shared Function GetRosterCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmSMSSend).cboRoster
    End Function

    Friend Shared Function GetRosterPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmSMSSend).pnlRoster
    End Function
End Class
End Namespace
