' Gives frmMultiSiteTimeSheets a set of shared helpers that take Object arguments, cast them with
' DirectCast to the WinForms, C1FlexGrid or application type they need, and then read one field,
' set one property, wire one event or make one library call. Setup code can use them to build the
' form step by step: fetch a control, set its name, size, location and text, add it to a parent's
' control collection and attach handlers. StartInitialization must be matched by
' FinishInitialization, and each layout suspension by a resume, with the property settings in
' between. A wrong argument type raises InvalidCastException at the cast, and a Nothing target a
' NullReferenceException.
Namespace WelroDex
Partial Class frmMultiSiteTimeSheets
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The field setters cast value to the field's control type before storing it on the form
    ''' passed as target, so a Nothing value clears the field, and a control of another type throws
    ''' InvalidCastException before anything is assigned.
    ''' </summary>
    Friend Shared Sub SetPanel1(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).Panel1 = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetChkSelSites(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).chkSelSites = DirectCast(value, System.Windows.Forms.CheckBox)
    End Sub

    Friend Shared Sub SetPanel2(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).Panel2 = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetLabel7(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).Label7 = DirectCast(value, System.Windows.Forms.Label)
    End Sub

    Friend Shared Sub SetCmbStaffList(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).cmbStaffList = DirectCast(value, System.Windows.Forms.ComboBox)
    End Sub

    ''' <summary>
    ''' Writes the field chkexpstaff, whose lower-case spelling differs from the method name;
    ''' GetChkExpStaff reads the same field.
    ''' </summary>
    Friend Shared Sub SetChkExpStaff(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).chkexpstaff = DirectCast(value, System.Windows.Forms.CheckBox)
    End Sub

    Friend Shared Sub SetChkExpSite(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).chkExpSite = DirectCast(value, System.Windows.Forms.CheckBox)
    End Sub

    Friend Shared Sub SetButClose(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).butClose = DirectCast(value, System.Windows.Forms.Button)
    End Sub

    Friend Shared Sub SetChkHideBlankCols(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).chkHideBlankCols = DirectCast(value, System.Windows.Forms.CheckBox)
    End Sub

    Friend Shared Sub SetChkIncNonPayroll(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).chkIncNonPayroll = DirectCast(value, System.Windows.Forms.CheckBox)
    End Sub

    Friend Shared Sub SetChkIncPayroll(target As Object, value As Object)
        DirectCast(target, frmMultiSiteTimeSheets).chkIncPayroll = DirectCast(value, System.Windows.Forms.CheckBox)
    End Sub

    ''' <summary>
    ''' The form accessors cast form to frmMultiSiteTimeSheets and return the field as Object, so
    ''' the result must be cast again, or passed to another helper here, before its control members
    ''' can be used.
    ''' </summary>
    Friend Shared Function GetGrdTimeSheets(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).grdTimeSheets
    End Function

    ''' <summary>
    ''' Calls BeginInit on any ISupportInitialize object; until FinishInitialization calls EndInit
    ''' on the same object, the component may defer work that depends on several properties
    ''' together, so the two calls must bracket the property settings.
    ''' </summary>
    Friend Shared Sub StartInitialization(target As Object)
        DirectCast(target, System.ComponentModel.ISupportInitialize).BeginInit()
    End Sub

    Friend Shared Function GetSplitContainer1(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).SplitContainer1
    End Function

    ''' <summary>
    ''' PauseLayout and FreezeLayout make the same SuspendLayout call; suspensions stack, so layout
    ''' resumes only after a matching ResumeControlLayout or ReleaseControlLayout for every one of
    ''' them.
    ''' </summary>
    Friend Shared Sub PauseLayout(target As Object)
        DirectCast(target, System.Windows.Forms.Control).SuspendLayout()
    End Sub

    ''' <summary>
    ''' Returns the second SplitterPanel of a SplitContainer, which is a different control from the
    ''' form's own Panel2 field returned by GetPanel2.
    ''' </summary>
    Friend Shared Function GetSplitPanel2(container As Object) As Object
        Return DirectCast(container, System.Windows.Forms.SplitContainer).Panel2
    End Function

    Friend Shared Function GetGrdSites(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).grdsites
    End Function

    Friend Shared Sub FreezeLayout(target As Object)
        DirectCast(target, System.Windows.Forms.Control).SuspendLayout()
    End Sub

    Friend Shared Function GetDtpStartDate(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).dtpStartDate
    End Function

    ''' <summary>
    ''' Returns whatever StringTable.GetMessageText gives for index, typed as Object; the text
    ''' setters below accept such an Object and cast it to String, so a non-String result would fail
    ''' there.
    ''' </summary>
    Friend Shared Function ResolveItemByIndex(index As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(index)
    End Function

    Friend Shared Sub SetControlName(target As Object, value As Object)
        DirectCast(target, System.Windows.Forms.Control).Name = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetControlSize(target As Object, value As System.Drawing.Size)
        DirectCast(target, System.Windows.Forms.Control).Size = value
    End Sub

    Friend Shared Sub SetControlTabIndex(target As Object, value As Integer)
        DirectCast(target, System.Windows.Forms.Control).TabIndex = value
    End Sub

    Friend Shared Function GetDtpEndDate(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).dtpEndDate
    End Function

    Friend Shared Sub SetControlLocation(target As Object, value As System.Drawing.Point)
        DirectCast(target, System.Windows.Forms.Control).Location = value
    End Sub

    ''' <summary>
    ''' With AutoSize True a label sizes itself to its text, so a Size set through SetControlSize
    ''' can be replaced when the text changes.
    ''' </summary>
    Friend Shared Sub SetLabelAutoSize(target As Object, value As Boolean)
        DirectCast(target, System.Windows.Forms.Label).AutoSize = value
    End Sub

    Friend Shared Function GetLabel1(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).Label1
    End Function

    Friend Shared Sub SetLabelText(target As Object, value As Object)
        DirectCast(target, System.Windows.Forms.Label).Text = DirectCast(value, String)
    End Sub

    Friend Shared Function GetLabel2(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).Label2
    End Function

    Friend Shared Function GetLabel3(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).Label3
    End Function

    ''' <summary>
    ''' The grid setters cast to C1FlexGridBase, so any grid deriving from it is accepted.
    ''' </summary>
    Friend Shared Sub SetGridAllowFiltering(target As Object, value As Boolean)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).AllowFiltering = value
    End Sub

    ''' <summary>
    ''' BorderStyle here is the C1 grid's own BorderStyleEnum on its ScrollableControl base, not the
    ''' WinForms BorderStyle enum, so the value must come from the C1 enum.
    ''' </summary>
    Friend Shared Sub SetScrollableBorderStyle(target As Object, value As C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
        DirectCast(target, C1.Win.C1FlexGrid.Util.BaseControls.ScrollableControl).BorderStyle = value
    End Sub

    ''' <summary>
    ''' ColumnInfo takes the grid's column layout as one formatted string; the cast requires value
    ''' to be a String or Nothing.
    ''' </summary>
    Friend Shared Sub SetGridColumnInfo(target As Object, value As Object)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).ColumnInfo = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Returns the grid's Rows collection, which SetRowColDefaultSize accepts as a RowColCollection
    ''' to set the default row height.
    ''' </summary>
    Friend Shared Function GetGridRows(grid As Object) As Object
        Return DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).Rows
    End Function

    Friend Shared Sub SetGridVisualStyle(target As Object, value As C1.Win.C1FlexGrid.VisualStyle)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).VisualStyle = value
    End Sub

    Friend Shared Function GetButRefresh(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).butRefresh
    End Function

    ''' <summary>
    ''' The button setters cast to ButtonBase, which both Button and CheckBox derive from, so
    ''' SetButtonText, SetButtonAutoSize and SetButtonUseVisualStyleBackColor also work on the
    ''' form's check boxes.
    ''' </summary>
    Friend Shared Sub SetButtonText(target As Object, value As Object)
        DirectCast(target, System.Windows.Forms.ButtonBase).Text = DirectCast(value, String)
    End Sub

    Friend Shared Function GetButPrint(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).butPrint
    End Function

    Friend Shared Sub SetButtonUseVisualStyleBackColor(target As Object, value As Boolean)
        DirectCast(target, System.Windows.Forms.ButtonBase).UseVisualStyleBackColor = value
    End Sub

    ''' <summary>
    ''' In WinForms, setting Dock replaces the Anchor setting and setting Anchor clears Dock, so
    ''' whichever of SetControlAnchor and SetControlDock runs last decides how the control follows
    ''' its parent.
    ''' </summary>
    Friend Shared Sub SetControlAnchor(target As Object, value As System.Windows.Forms.AnchorStyles)
        DirectCast(target, System.Windows.Forms.Control).Anchor = value
    End Sub

    ''' <summary>
    ''' FixedPanel names the SplitContainer panel that keeps its size when the container is resized,
    ''' so the other panel takes all of the change; with Panel1 fixed at 200 pixels and the
    ''' container widened by 100, only Panel2 grows.
    ''' </summary>
    Friend Shared Sub SetSplitFixedPanel(target As Object, value As System.Windows.Forms.FixedPanel)
        DirectCast(target, System.Windows.Forms.SplitContainer).FixedPanel = value
    End Sub

    ''' <summary>
    ''' GetChildControls and GetControlCollection do the same thing, returning the live Controls
    ''' collection of a control; AddChildControl then adds a child to such a collection, which makes
    ''' that control the child's parent.
    ''' </summary>
    Friend Shared Function GetChildControls(control As Object) As Object
        Return DirectCast(control, System.Windows.Forms.Control).Controls
    End Function

    Friend Shared Sub AddChildControl(collection As Object, child As Object)
        DirectCast(collection, System.Windows.Forms.Control.ControlCollection).Add(DirectCast(child, System.Windows.Forms.Control))
    End Sub

    Friend Shared Function GetPanel1(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).Panel1
    End Function

    Friend Shared Function GetPanel2(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).Panel2
    End Function

    Friend Shared Sub SetGridAllowEditing(target As Object, value As Boolean)
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGridBase).AllowEditing = value
    End Sub

    Friend Shared Sub SetControlDock(target As Object, value As System.Windows.Forms.DockStyle)
        DirectCast(target, System.Windows.Forms.Control).Dock = value
    End Sub

    Friend Shared Sub SetRowColDefaultSize(target As Object, value As Integer)
        DirectCast(target, C1.Win.C1FlexGrid.RowColCollection).DefaultSize = value
    End Sub

    Friend Shared Function GetChkSelSites(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).chkSelSites
    End Function

    Friend Shared Sub SetButtonAutoSize(target As Object, value As Boolean)
        DirectCast(target, System.Windows.Forms.ButtonBase).AutoSize = value
    End Sub

    ''' <summary>
    ''' Checked is a two-state view of CheckState: setting Checked True gives CheckState.Checked,
    ''' while CheckState.Indeterminate, which this file can set only through SetCheckBoxCheckState,
    ''' still reads as Checked True.
    ''' </summary>
    Friend Shared Sub SetCheckBoxChecked(target As Object, value As Boolean)
        DirectCast(target, System.Windows.Forms.CheckBox).Checked = value
    End Sub

    Friend Shared Function GetChkExpDate(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).chkExpDate
    End Function

    Friend Shared Function GetCmbStaffList(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).cmbStaffList
    End Function

    Friend Shared Function GetChkExpSite(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).chkExpSite
    End Function

    Friend Shared Function GetLabel7(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).Label7
    End Function

    ''' <summary>
    ''' AutoCompleteMode decides whether typed text is completed from the combo's items; with Sorted
    ''' True the items stay in alphabetical order, including items added later.
    ''' </summary>
    Friend Shared Sub SetComboAutoCompleteMode(target As Object, value As System.Windows.Forms.AutoCompleteMode)
        DirectCast(target, System.Windows.Forms.ComboBox).AutoCompleteMode = value
    End Sub

    Friend Shared Sub SetComboSorted(target As Object, value As Boolean)
        DirectCast(target, System.Windows.Forms.ComboBox).Sorted = value
    End Sub

    Friend Shared Function GetChkExpStaff(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).chkexpstaff
    End Function

    Friend Shared Sub SetCheckBoxCheckState(target As Object, value As System.Windows.Forms.CheckState)
        DirectCast(target, System.Windows.Forms.CheckBox).CheckState = value
    End Sub

    Friend Shared Function GetButClose(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).butClose
    End Function

    Friend Shared Function GetButSaveToXL(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).butSaveToXL
    End Function

    Friend Shared Function GetChkHideBlankCols(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).chkHideBlankCols
    End Function

    Friend Shared Function GetChkIncNonPayroll(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).chkIncNonPayroll
    End Function

    Friend Shared Function GetChkIncPayroll(form As Object) As Object
        Return DirectCast(form, frmMultiSiteTimeSheets).chkIncPayroll
    End Function

    ''' <summary>
    ''' AutoScaleDimensions records the unit size the form was laid out at, and at run time the form
    ''' scales by the ratio of current to recorded size; with AutoScaleMode.Font, a recorded 6 by 13
    ''' and a current 7 by 15 scale widths by 7/6 and heights by 15/13.
    ''' </summary>
    Friend Shared Sub SetContainerAutoScaleDimensions(target As Object, value As System.Drawing.SizeF)
        DirectCast(target, System.Windows.Forms.ContainerControl).AutoScaleDimensions = value
    End Sub

    Friend Shared Sub SetContainerAutoScaleMode(target As Object, value As System.Windows.Forms.AutoScaleMode)
        DirectCast(target, System.Windows.Forms.ContainerControl).AutoScaleMode = value
    End Sub

    Friend Shared Sub SetFormClientSize(target As Object, value As System.Drawing.Size)
        DirectCast(target, System.Windows.Forms.Form).ClientSize = value
    End Sub

    Friend Shared Function GetControlCollection(control As Object) As Object
        Return DirectCast(control, System.Windows.Forms.Control).Controls
    End Function

    ''' <summary>
    ''' DoubleBuffered and MaximizedBounds are Protected members, so these two setters cast to
    ''' frmMultiSiteTimeSheets, whose own shared methods may reach them; a cast to a plain Control
    ''' or Form would not compile.
    ''' </summary>
    Friend Shared Sub SetControlDoubleBuffered(target As Object, value As Boolean)
        DirectCast(target, frmMultiSiteTimeSheets).DoubleBuffered = value
    End Sub

    Friend Shared Sub SetFormStartPosition(target As Object, value As System.Windows.Forms.FormStartPosition)
        DirectCast(target, System.Windows.Forms.Form).StartPosition = value
    End Sub

    Friend Shared Sub SetFormText(target As Object, value As Object)
        DirectCast(target, System.Windows.Forms.Form).Text = DirectCast(value, String)
    End Sub

    Friend Shared Sub FinishInitialization(target As Object)
        DirectCast(target, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    ''' <summary>
    ''' ResumeControlLayout and ReleaseControlLayout are the same call; with performLayout True the
    ''' control lays out its children at once when the suspend count reaches zero, while False
    ''' leaves pending layout until ApplyControlLayout or the next layout event.
    ''' </summary>
    Friend Shared Sub ResumeControlLayout(target As Object, performLayout As Boolean)
        DirectCast(target, System.Windows.Forms.Control).ResumeLayout(performLayout)
    End Sub

    Friend Shared Sub ApplyControlLayout(target As Object)
        DirectCast(target, System.Windows.Forms.Control).PerformLayout()
    End Sub

    Friend Shared Sub ReleaseControlLayout(target As Object, performLayout As Boolean)
        DirectCast(target, System.Windows.Forms.Control).ResumeLayout(performLayout)
    End Sub

    ''' <summary>
    ''' The event helpers cast handler to the event's delegate type, EventHandler for most and
    ''' KeyEventHandler for KeyDown, so mixing them up throws InvalidCastException. RemoveHandler
    ''' detaches only a delegate equal to one attached, the same method on the same target, and does
    ''' nothing otherwise; attaching the same delegate twice makes it run twice per event.
    ''' </summary>
    Friend Shared Sub RemoveDtpValueChangedHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, System.Windows.Forms.DateTimePicker).ValueChanged, DirectCast(handler, System.EventHandler)
    End Sub

    ''' <summary>
    ''' ValueChanged fires on each change of the picker's Value, including changes made by code, so
    ''' a handler can be removed with RemoveDtpValueChangedHandler while dates are set in code and
    ''' re-added afterwards.
    ''' </summary>
    Friend Shared Sub AddDtpValueChangedHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, System.Windows.Forms.DateTimePicker).ValueChanged, DirectCast(handler, System.EventHandler)
    End Sub

    Friend Shared Sub RemoveControlClickHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, System.Windows.Forms.Control).Click, DirectCast(handler, System.EventHandler)
    End Sub

    Friend Shared Sub AddControlClickHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, System.Windows.Forms.Control).Click, DirectCast(handler, System.EventHandler)
    End Sub

    Friend Shared Sub RemoveCheckBoxCheckedChangedHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, System.Windows.Forms.CheckBox).CheckedChanged, DirectCast(handler, System.EventHandler)
    End Sub

    Friend Shared Sub AddCheckBoxCheckedChangedHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, System.Windows.Forms.CheckBox).CheckedChanged, DirectCast(handler, System.EventHandler)
    End Sub

    Friend Shared Sub RemoveControlKeyDownHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, System.Windows.Forms.Control).KeyDown, DirectCast(handler, System.Windows.Forms.KeyEventHandler)
    End Sub

    Friend Shared Sub RemoveControlTextChangedHandler(target As Object, handler As Object)
        RemoveHandler DirectCast(target, System.Windows.Forms.Control).TextChanged, DirectCast(handler, System.EventHandler)
    End Sub

    Friend Shared Sub AddControlKeyDownHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, System.Windows.Forms.Control).KeyDown, DirectCast(handler, System.Windows.Forms.KeyEventHandler)
    End Sub

    ''' <summary>
    ''' Leave fires when focus moves away from the control, and SelectedIndexChanged when the
    ''' combo's selected index changes, whether by the user or by code.
    ''' </summary>
    Friend Shared Sub AddControlLeaveHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, System.Windows.Forms.Control).Leave, DirectCast(handler, System.EventHandler)
    End Sub

    Friend Shared Sub AddComboSelectedIndexChangedHandler(target As Object, handler As Object)
        AddHandler DirectCast(target, System.Windows.Forms.ComboBox).SelectedIndexChanged, DirectCast(handler, System.EventHandler)
    End Sub

    ''' <summary>
    ''' CheckForIllegalCrossThreadCalls is a shared property of Control, so the value applies to
    ''' every control in the process, not to this form alone; with False, WinForms stops raising its
    ''' InvalidOperationException for access from a thread other than the one that created the
    ''' control.
    ''' </summary>
    Friend Shared Sub SetCrossThreadCallCheck(value As Boolean)
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = value
    End Sub

    ''' <summary>
    ''' Returns, in screen coordinates, the working area of the screen holding the largest part of
    ''' the control: the desktop without task bars and docked bars.
    ''' </summary>
    Friend Shared Function GetControlWorkingArea(control As Object) As System.Drawing.Rectangle
        Return System.Windows.Forms.Screen.GetWorkingArea(DirectCast(control, System.Windows.Forms.Control))
    End Function

    ''' <summary>
    ''' MaximizedBounds sets the size and position a maximized form takes; a rectangle from
    ''' GetControlWorkingArea keeps a maximized form clear of the task bar.
    ''' </summary>
    Friend Shared Sub SetFormMaximizedBounds(target As Object, value As System.Drawing.Rectangle)
        DirectCast(target, frmMultiSiteTimeSheets).MaximizedBounds = value
    End Sub

    ''' <summary>
    ''' Date.Compare returns a negative number when first is earlier, zero when equal and a positive
    ''' number when later, so a start before an end gives a negative result.
    ''' </summary>
    Friend Shared Function CompareDateTimes(first As Date, second As Date) As Integer
        Return Date.Compare(first, second)
    End Function

    ''' <summary>
    ''' ShowDialog shows the form modally and blocks the calling thread until it closes, then
    ''' returns the DialogResult set by the form or its buttons, or Cancel when the window's close
    ''' box closed it.
    ''' </summary>
    Friend Shared Function ShowFormDialog(form As Object) As System.Windows.Forms.DialogResult
        Return DirectCast(form, System.Windows.Forms.Form).ShowDialog()
    End Function

    ''' <summary>
    ''' StrComp returns -1, 0 or 1; textCompare True ignores case, so "abc" against "ABC" gives 0,
    ''' while binary comparison orders by character code and gives 1, because "a" is code 97 and "A"
    ''' is 65.
    ''' </summary>
    Friend Shared Function CompareStringsWithOption(left As Object, right As Object, textCompare As Boolean) As Integer
        Return StrComp(DirectCast(left, String), DirectCast(right, String), If(textCompare, CompareMethod.Text, CompareMethod.Binary))
    End Function

    ''' <summary>
    ''' ExecutablePath is the full path of the running executable, file name included.
    ''' </summary>
    Friend Shared Function GetExecutablePath() As Object
        Return System.Windows.Forms.Application.ExecutablePath
    End Function

    ''' <summary>
    ''' InStrRev gives the 1-based position of the last match at or before start, or 0 when there is
    ''' none; start -1 searches from the end, so "." in "a.b.c" gives 4, and with start 3 it gives
    ''' 2.
    ''' </summary>
    Friend Shared Function FindLastSubstringPosition(source As Object, search As Object, start As Integer, compare As CompareMethod) As Integer
        Return InStrRev(DirectCast(source, String), DirectCast(search, String), start, compare)
    End Function

    ''' <summary>
    ''' VB's &amp; treats a Nothing string as empty, so ConcatStrings("a", Nothing) gives "a", while
    ''' a non-String argument fails the DirectCast first.
    ''' </summary>
    Friend Shared Function ConcatStrings(first As Object, second As Object) As Object
        Return DirectCast(first, String) & DirectCast(second, String)
    End Function

    ''' <summary>
    ''' WriteXml writes the grid to the named file in the grid's own XML format.
    ''' </summary>
    Friend Shared Sub SaveGridXml(grid As Object, fileName As Object)
        DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase).WriteXml(DirectCast(fileName, String))
    End Sub

    ''' <summary>
    ''' Clearing the SortedList removes every key and drops its references to the inner List(Of
    ''' clSubmitted) values without clearing those lists, so code still holding one of them keeps
    ''' its items.
    ''' </summary>
    Friend Shared Sub ClearSubmittedList(list As Object)
        DirectCast(list, SortedList(Of String, List(Of clSubmitted))).Clear()
    End Sub

    Friend Shared Sub ClearStaffList(list As Object)
        DirectCast(list, SortedList(Of String, clStaff)).Clear()
    End Sub

    ''' <summary>
    ''' Indexes the C1FlexGrid Row by column name and returns that row's cell value for the column
    ''' as Object.
    ''' </summary>
    Friend Shared Function GetRowValueByName(row As Object, columnName As Object) As Object
        Return DirectCast(row, C1.Win.C1FlexGrid.Row)(DirectCast(columnName, String))
    End Function

    Friend Shared Function GetHostApplication() As Object
        Return My.Application
    End Function

    ''' <summary>
    ''' Count of a ReadOnlyCollection follows the list it wraps, so it changes whenever that list
    ''' changes.
    ''' </summary>
    Friend Shared Function GetReadOnlyCount(collection As Object) As Integer
        Return DirectCast(collection, System.Collections.ObjectModel.ReadOnlyCollection(Of String)).Count
    End Function

    ''' <summary>
    ''' Reads Cloud.Session.modSession.OrigUsername on each call; no value is cached here.
    ''' </summary>
    Friend Shared Function GetOriginalUsername() As Object
        Return Cloud.Session.modSession.OrigUsername
    End Function

    ''' <summary>
    ''' Reads clPaths' default property with two String keys; both keys must be String or Nothing
    ''' for the casts to pass.
    ''' </summary>
    Friend Shared Function GetPathByKeys(paths As Object, firstKey As Object, secondKey As Object) As Object
        Return DirectCast(paths, clPaths)(DirectCast(firstKey, String), DirectCast(secondKey, String))
    End Function

    Friend Shared Sub ClearStringList(list As Object)
        DirectCast(list, List(Of String)).Clear()
    End Sub

    ''' <summary>
    ''' Returns 0 for an empty list, and a Nothing list throws NullReferenceException.
    ''' </summary>
    Friend Shared Function GetSubmittedCount(list As Object) As Integer
        Return DirectCast(list, List(Of clSubmitted)).Count
    End Function

    ''' <summary>
    ''' Unwraps application types for callers holding Object: this reads the TotalMinutes of a clDay
    ''' nested in clSubmitted, and FormatTimeText below returns the text clTime.ToString produces.
    ''' </summary>
    Friend Shared Function GetDayTotalMinutes(ByVal target As Object) As Integer
        Return DirectCast(target, clSubmitted.clDay).TotalMinutes
    End Function

    Friend Shared Function FormatTimeText(ByVal time As Object) As Object
        Return DirectCast(time, Global.WelroDex.clTime).ToString()
    End Function

    ''' <summary>
    ''' Takes the current time from App.RosterHelpers.GetCurrentTime rather than Date.Now, so
    ''' callers get whatever time that helper supplies.
    ''' </summary>
    Friend Shared Function GetCurrentTimestamp() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    ''' <summary>
    ''' Stands, like StartupHelpers.StartupTasks.RunStartupTask, for a statement
    ''' left out, and does nothing: GetRosterDatesrange, the twin of GetTimeSheets with the same
    ''' parameters, ends in RunStartupTask where GetTimeSheets ends in this call.
    ''' </summary>
    Private Sub ExecuteDeferredAction()
    End Sub
End Class
End Namespace
