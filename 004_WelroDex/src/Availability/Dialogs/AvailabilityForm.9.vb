' Shared helpers on the availability form that take plain Object arguments, cast them to the
' concrete type they need and forward one call or property access. The targets are WinForms
' controls, C1 docking tabs and pages, C1FlexGrid rows, columns and styles, and the availability,
' staff and time types. Because every cast is a CType or DirectCast, a wrong type raises
' InvalidCastException, and Nothing usually fails with NullReferenceException at the member
' access. Some helpers chain together: GetGridStyles feeds GetEmptyAreaStyle and then
' SetCellStyleBackColor, and GetGridColumns feeds the column getters and setters. DecodeString
' returns message text that helpers such as ShowMessage and SetGroupBoxText then cast to String.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Namespace Availability.Dialogs
    Partial Friend Class AvailabilityForm
        Inherits Form

        Friend Shared Sub SetPageTabVisible(page As Object, visible As Boolean)
            CType(page, C1DockingTabPage).TabVisible = visible
        End Sub

        ''' <summary>
        ''' The cast is to the project's unsorted string-keyed list of docking pages, not to
        ''' C1DockingTabPages. The count is widened to Long.
        ''' </summary>
        Friend Shared Function CountPages(pages As Object) As Long
            Return CType(pages, WelroDex.clUnSortedList(Of String, C1DockingTabPage)).Count()
        End Function

        Friend Shared Function GetControlTag(control As Object) As Object
            Return CType(control, Control).Tag
        End Function

        ''' <summary>
        ''' CInt rounds halves to even, so 2.5 gives 2 and 3.5 gives 4. A numeric string such as "7"
        ''' is also accepted.
        ''' </summary>
        Friend Shared Function ToInt(value As Object) As Integer
            Return CInt(value)
        End Function

        ''' <summary>
        ''' Each argument must already be a String or Nothing. String.Concat treats Nothing as
        ''' empty, so ("a", Nothing, "c") gives "ac".
        ''' </summary>
        Friend Shared Function ConcatStrings(first As Object, second As Object, third As Object) As Object
            Return String.Concat(DirectCast(first, String), DirectCast(second, String), DirectCast(third, String))
        End Function

        ''' <summary>
        ''' Indexes into C1DockingTabPages, unlike CountPages, which reads the project list type.
        ''' </summary>
        Friend Shared Function GetTabPageAt(pages As Object, index As Integer) As Object
            Return CType(pages, C1DockingTabPages)(index)
        End Function

        Friend Shared Function GetSelectedTab(dockingTab As Object) As Object
            Return CType(dockingTab, C1DockingTab).SelectedTab
        End Function

        Friend Shared Sub SetControlVisible(control As Object, visible As Boolean)
            CType(control, Control).Visible = visible
        End Sub

        Friend Shared Sub SetControlParent(control As Object, parent As Object)
            CType(control, Control).Parent = CType(parent, Control)
        End Sub

        Friend Shared Sub BringControlToFront(control As Object)
            CType(control, Control).BringToFront()
        End Sub

        ''' <summary>
        ''' Scrolls the tab strip so the currently selected tab header is shown; set the selection
        ''' first, or an older selection is scrolled to.
        ''' </summary>
        Friend Shared Sub ScrollTabIntoView(dockingTab As Object)
            CType(dockingTab, C1DockingTab).ScrollToSelectedTab()
        End Sub

        Friend Shared Sub InvalidateControl(control As Object)
            CType(control, Control).Invalidate()
        End Sub

        ''' <summary>
        ''' Application.DoEvents pumps the message queue, so handlers for clicks, paints or timers
        ''' can run before this returns.
        ''' </summary>
        Friend Shared Sub ProcessPendingEvents()
            Application.DoEvents()
        End Sub

        Friend Shared Sub RunStartupTask()
            Global.Startup.Placeholder.DoNothing()
        End Sub

        ''' <summary>
        ''' Shown fires once, after Load and the first display; AddFormLoadHandler attaches to the
        ''' earlier Load event.
        ''' </summary>
        Friend Shared Sub AddFormShownHandler(form As Object, handler As Object)
            AddHandler CType(form, Form).Shown, CType(handler, EventHandler)
        End Sub

        Friend Shared Sub AddKeyDownHandler(control As Object, handler As Object)
            AddHandler CType(control, Control).KeyDown, CType(handler, KeyEventHandler)
        End Sub

        Friend Shared Sub AddFormLoadHandler(form As Object, handler As Object)
            AddHandler CType(form, Form).Load, CType(handler, EventHandler)
        End Sub

        Friend Shared Function GetCurrentTime() As Date
            Return Now
        End Function

        ''' <summary>
        ''' Weekday returns 1 to 7, counted from firstDay. A Monday gives 1 with
        ''' FirstDayOfWeek.Monday and 2 with FirstDayOfWeek.Sunday.
        ''' </summary>
        Friend Shared Function GetWeekdayOf(value As Date, firstDay As FirstDayOfWeek) As Integer
            Return Weekday(value, firstDay)
        End Function

        Friend Shared Sub CloseForm(form As Object)
            CType(form, Form).Close()
        End Sub

        ''' <summary>
        ''' Converts an ObsaTo.Core.StaffList through the project staff API into its printing form.
        ''' The argument must be that exact list type.
        ''' </summary>
        Friend Shared Function ConvertStaffForPrinting(staffList As Object) As Object
            Return WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(CType(staffList, ObsaTo.Core.StaffList))
        End Function

        Friend Shared Function CountStaffEntries(entries As Object) As Integer
            Return CType(entries, List(Of WelroDex.clStaff.Entry)).Count
        End Function

        Friend Shared Function UnwrapObjectValue(value As Object) As Object
            Return value
        End Function

        ''' <summary>
        ''' The value must be a String. CLng parses it and rounds halves to even, so "12.5" gives 12
        ''' and "13.5" gives 14. Text that isn't numeric throws.
        ''' </summary>
        Friend Shared Function ParseLongValue(value As Object) As Long
            Return CLng(DirectCast(value, String))
        End Function

        ''' <summary>
        ''' Builds an availability entry for StaffId from an ObsaTo.Core.AvailabilityItem through
        ''' the project availability API.
        ''' </summary>
        Friend Shared Function ConvertAvailabilityEntry(StaffId As Long, item As Object) As Object
            Return WelroDex.AvailabilityUtilsv2_0.modAPIAvailabilityv2_0.ConvertEntry(StaffId, CType(item, ObsaTo.Core.AvailabilityItem))
        End Function

        Friend Shared Sub SetControlEnabled(control As Object, enabled As Boolean)
            CType(control, Control).Enabled = enabled
        End Sub

        ''' <summary>
        ''' Copies element by element into an existing array, treating each array as rows along its
        ''' last dimension and copying only the overlapping leading part of each row.
        ''' </summary>
        Friend Shared Function CopyArrayValues(source As Object, destination As Object) As Object
            Dim sourceArray As Array = DirectCast(source, Array)
            Dim destinationArray As Array = DirectCast(destination, Array)
            ' If either array is Nothing, destinationArray is returned unchanged, and it may
            ' itself be Nothing.
            If sourceArray Is Nothing OrElse destinationArray Is Nothing Then Return destinationArray
            Dim lastDimension As Integer = sourceArray.Rank - 1
            Dim sourceLength As Integer = sourceArray.GetLength(lastDimension)
            Dim destinationLength As Integer = destinationArray.GetLength(lastDimension)
            Dim count As Integer = Math.Min(sourceLength, destinationLength)
            ' Returning here when either last dimension is empty also keeps the block division
            ' below from dividing by zero.
            If count = 0 Then Return destinationArray
            ' Array.Copy sees a multidimensional array as one flat row-major run, so block N
            ' starts at N times the row length. For a 2x5 source and a 3x3 destination, count is 3
            ' and blocks is Min(10\5, 9\3) = 2. Source 0-2 goes to destination 0-2 and source 5-7
            ' to destination 3-5, and the third destination row is left as it was. A
            ' one-dimensional pair is one block of the shorter length.
            Dim blocks As Integer = Math.Min(sourceArray.Length \ sourceLength, destinationArray.Length \ destinationLength)
            For block As Integer = 0 To blocks - 1
                Array.Copy(sourceArray, block * sourceLength, destinationArray, block * destinationLength, count)
            Next
            ' The same destination instance is returned, now filled in place, so callers may
            ' ignore the result.
            Return destinationArray
        End Function

        ''' <summary>
        ''' Looks up the position of staffName in the ObsaTo staff list through the project staff
        ''' API; IncludeTerminated is passed through to decide whether terminated staff are
        ''' searched.
        ''' </summary>
        Friend Shared Function FindStaffIndex(staffList As Object, staffName As Object, IncludeTerminated As Boolean) As Integer
            Return WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(CType(staffList, ObsaTo.Core.StaffList), DirectCast(staffName, String), IncludeTerminated)
        End Function

        Friend Shared Function IsPayrollMode() As Boolean
            Return WelroDex._comodMain.IsPayroll()
        End Function

        Friend Shared Function CountStaffListItems(items As Object) As Integer
            Return CType(items, ObsaTo.Core.APICustomMongoList(Of ObsaTo.Core.StaffListItem)).Count
        End Function

        Friend Shared Function IsStaffTerminated(item As Object) As Boolean
            Return WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsTerminated(CType(item, ObsaTo.Core.StaffListItem))
        End Function

        ''' <summary>
        ''' StrComp returns -1, 0 or 1. Passing True compares without regard to case, so ("abc",
        ''' "ABC", True) gives 0, and Binary gives a nonzero result.
        ''' </summary>
        Friend Shared Function CompareStrings(first As Object, second As Object, textCompare As Boolean) As Integer
            Return StrComp(DirectCast(first, String), DirectCast(second, String), If(textCompare, CompareMethod.Text, CompareMethod.Binary))
        End Function

        Friend Shared Function CountDockingTabs(dockingTab As Object) As Integer
            Return CType(dockingTab, C1DockingTab).TabCount
        End Function

        Friend Shared Function IsPageTabVisible(page As Object) As Boolean
            Return CType(page, C1DockingTabPage).TabVisible
        End Function

        Friend Shared Function GetEntryDay(entry As Object, Index As Integer) As Object
            Return CType(entry, WelroDex.clAvailability.Entry)(Index)
        End Function

        Friend Shared Function IsTimeGreaterThan(first As Object, second As Object) As Boolean
            ' Relies on the > operator that clTime defines. Both arguments must be clTime
            ' instances.
            Return CType(first, WelroDex.clTime) > CType(second, WelroDex.clTime)
        End Function

        Friend Shared Function ShowMessage(owner As Object, text As Object, caption As Object) As DialogResult
            ' Shows the message through the project's own message box module, owned by the given
            ' window, and returns the button the user chose.
            Return WelroDex.MessageBox.modMessageBox.Show(CType(owner, IWin32Window), DirectCast(text, String), DirectCast(caption, String))
        End Function

        Friend Shared Function ConvertToText(value As Object) As Object
            Return CStr(value)
        End Function

        Friend Shared Function GetWaitCursor() As Object
            Return Cursors.WaitCursor
        End Function

        Friend Shared Sub SetControlCursor(control As Object, cursor As Object)
            CType(control, Control).Cursor = CType(cursor, Cursor)
        End Sub

        Friend Shared Sub SetSplitContainerDock(splitContainer As Object, dock As DockStyle)
            CType(splitContainer, SplitContainer).Dock = dock
        End Sub

        Friend Shared Function ParseDateValue(value As Object) As Date
            Return CDate(DirectCast(value, String))
        End Function

        Friend Shared Function CompareDates(first As Date, second As Date) As Integer
            Return Date.Compare(first, second)
        End Function

        Friend Shared Sub SetComboSelectedIndex(comboBox As Object, index As Integer)
            CType(comboBox, ComboBox).SelectedIndex = index
        End Sub

        Friend Shared Function GetComboSelectedIndex(comboBox As Object) As Integer
            Return CType(comboBox, ComboBox).SelectedIndex
        End Function

        ''' <summary>
        ''' Reads a property or field by name through CallByName with CallType.Get, passing
        ''' arguments as the index or parameter array. memberName must be a String and arguments an
        ''' Object array or Nothing.
        ''' </summary>
        Friend Shared Function LateGetMember(target As Object, targetType As Type, memberName As Object, arguments As Object, argumentNames As Object, typeArguments As Object, copyBack As Object) As Object
            Return CallByName(target, DirectCast(memberName, String), CallType.Get, DirectCast(arguments, Object()))
        End Function

        Friend Shared Sub ResetControlLayout(control As Object)
            Global.AppSettings.ControlHelpers.ControlHelper.ResetLayout(CType(control, Control))
        End Sub

        Friend Shared Sub RefreshControlBindings(control As Object)
            Global.AppSettings.ControlHelpers.ControlHelper.RefreshBindings(CType(control, Control))
        End Sub

        Friend Shared Sub RemoveCheckedChangedHandler(checkBox As Object, handler As Object)
            RemoveHandler CType(checkBox, CheckBox).CheckedChanged, CType(handler, EventHandler)
        End Sub

        Friend Shared Function GetGridStyles(grid As Object) As Object
            Return CType(grid, C1FlexGridBase).Styles
        End Function

        ''' <summary>
        ''' EmptyArea is the style for the grid area beyond the last row and column;
        ''' SetCellStyleBackColor can then recolor it.
        ''' </summary>
        Friend Shared Function GetEmptyAreaStyle(styles As Object) As Object
            Return CType(styles, CellStyleCollection).EmptyArea
        End Function

        Friend Shared Sub SetCellStyleBackColor(style As Object, color As Color)
            CType(style, CellStyle).BackColor = color
        End Sub

        ''' <summary>
        ''' Setting Count on the C1 row collection adds or removes rows at the end; SetColumnCount
        ''' does the same for columns.
        ''' </summary>
        Friend Shared Sub SetRowCount(rows As Object, count As Integer)
            CType(rows, RowCollection).Count = count
        End Sub

        Friend Shared Sub SetColumnCount(columns As Object, count As Integer)
            CType(columns, ColumnCollection).Count = count
        End Sub

        Friend Shared Function GetGridColumns(grid As Object) As Object
            Return CType(grid, C1FlexGridBase).Cols
        End Function

        ''' <summary>
        ''' Fixed is the number of leading header columns, so data columns start at this index.
        ''' </summary>
        Friend Shared Function GetFixedColumnCount(columns As Object) As Integer
            Return CType(columns, ColumnCollection).Fixed
        End Function

        Friend Shared Function GetColumnByIndex(columns As Object, index As Integer) As Object
            Return CType(columns, ColumnCollection)(index)
        End Function

        ''' <summary>
        ''' Turns a metadata token into a type handle; ResolveTypeFromHandle then yields a Type of
        ''' the kind SetRowColDataType takes.
        ''' </summary>
        Friend Shared Function GetTypeHandleFromToken(token As Integer) As RuntimeTypeHandle
            Return Global.Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
        End Function

        Friend Shared Function ResolveTypeFromHandle(handle As RuntimeTypeHandle) As Type
            Return Type.GetTypeFromHandle(handle)
        End Function

        Friend Shared Sub SetRowColDataType(rowCol As Object, dataType As Type)
            CType(rowCol, RowCol).DataType = dataType
        End Sub

        Friend Shared Sub SetColumnCaption(column As Object, caption As Object)
            CType(column, Column).Caption = DirectCast(caption, String)
        End Sub

        Friend Shared Sub SetColumnName(column As Object, name As Object)
            CType(column, Column).Name = DirectCast(name, String)
        End Sub

        ''' <summary>
        ''' Indexes the column collection by name and returns the Column object; FindColumnIndex
        ''' returns its position instead.
        ''' </summary>
        Friend Shared Function GetColumnByName(columns As Object, name As Object) As Object
            Return CType(columns, ColumnCollection)(DirectCast(name, String))
        End Function

        Friend Shared Sub SetRowColVisible(rowCol As Object, visible As Boolean)
            CType(rowCol, RowCol).Visible = visible
        End Sub

        Friend Shared Function CountPagedControls(collection As Object) As Integer
            Return CType(collection, System.Collections.ICollection).Count
        End Function

        Friend Shared Function GetPageCaptionText(page As Object) As Object
            Return CType(page, C1DockingTabPage).CaptionText
        End Function

        Friend Shared Function GetColumnIndex(column As Object) As Integer
            Return CType(column, Column).Index
        End Function

        ''' <summary>
        ''' Searches column col for text, starting at startRow. caseSensitive and fullMatch control
        ''' the match, and wrap lets the search continue from the top.
        ''' </summary>
        Friend Shared Function FindGridRow(grid As Object, text As Object, startRow As Integer, col As Integer, caseSensitive As Boolean, fullMatch As Boolean, wrap As Boolean) As Integer
            Return CType(grid, C1FlexGridBase).FindRow(DirectCast(text, String), startRow, col, caseSensitive, fullMatch, wrap)
        End Function

        Friend Shared Function GetControlTabIndex(control As Object) As Integer
            Return CType(control, Control).TabIndex
        End Function

        Friend Shared Function GetRowByIndex(rows As Object, index As Integer) As Object
            Return CType(rows, RowCollection)(index)
        End Function

        ''' <summary>
        ''' Writes through the grid's row and column-name indexer; GetGridCellValue reads through
        ''' the same indexer.
        ''' </summary>
        Friend Shared Sub SetGridCellValue(grid As Object, row As Integer, columnName As Object, value As Object)
            CType(grid, C1FlexGridBase)(row, DirectCast(columnName, String)) = value
        End Sub

        ''' <summary>
        ''' day must be a clAvailability.clDay; it is stored at Index in the entry, mirroring
        ''' GetEntryDay.
        ''' </summary>
        Friend Shared Sub SetAvailabilityDay(entry As Object, Index As Integer, day As Object)
            CType(entry, WelroDex.clAvailability.Entry)(Index) = CType(day, WelroDex.clAvailability.clDay)
        End Sub

        Friend Shared Sub SetPageImage(page As Object, image As Object)
            CType(page, C1DockingTabPage).Image = CType(image, Image)
        End Sub

        Friend Shared Sub SetButtonBackColor(button As Object, color As Color)
            CType(button, ButtonBase).BackColor = color
        End Sub

        Friend Shared Function GetApplicationInstance() As Object
            Return My.Application
        End Function

        ''' <summary>
        ''' Expects an ApplicationServices.AssemblyInfo such as My.Application.Info, not the
        ''' application object that GetApplicationInstance returns.
        ''' </summary>
        Friend Shared Function GetAssemblyDirectoryPath(info As Object) As Object
            Return CType(info, ApplicationServices.AssemblyInfo).DirectoryPath
        End Function

        ''' <summary>
        ''' Opens the help file or URL at helpUrl; navigator and parameter choose the topic, keyword
        ''' or index entry.
        ''' </summary>
        Friend Shared Sub ShowContextHelp(parent As Object, helpUrl As Object, navigator As HelpNavigator, parameter As Object)
            Help.ShowHelp(CType(parent, Control), DirectCast(helpUrl, String), navigator, parameter)
        End Sub

        Friend Shared Function IsComponentInDesignMode(component As Object) As Boolean
            Return Global.ColorImaging.UiHelpers.IsRunningInDesigner(CType(component, System.ComponentModel.IComponent))
        End Function

        ''' <summary>
        ''' Collapsing Panel2 hides it and gives Panel1 the whole container.
        ''' </summary>
        Friend Shared Sub SetPanel2Collapsed(splitContainer As Object, collapsed As Boolean)
            CType(splitContainer, SplitContainer).Panel2Collapsed = collapsed
        End Sub

        Friend Shared Function FindColumnIndex(columns As Object, name As Object) As Integer
            Return CType(columns, ColumnCollection).IndexOf(DirectCast(name, String))
        End Function

        Friend Shared Function GetCellUserData(grid As Object, row As Integer, columnName As Object) As Object
            Return CType(grid, C1FlexGridBase).GetUserData(row, DirectCast(columnName, String))
        End Function

        Friend Shared Function GetGridCellValue(grid As Object, row As Integer, columnName As Object) As Object
            Return CType(grid, C1FlexGridBase)(row, DirectCast(columnName, String))
        End Function

        ''' <summary>
        ''' CBool turns any nonzero number into True, and it takes "True" or "False" strings; other
        ''' text throws.
        ''' </summary>
        Friend Shared Function ParseBooleanValue(value As Object) As Boolean
            Return CBool(value)
        End Function

        ''' <summary>
        ''' Returns True when the values differ. With textCompare and two strings, case is ignored,
        ''' so ("Abc", "abc", True) gives False.
        ''' </summary>
        Friend Shared Function IsNotEqualValue(first As Object, second As Object, textCompare As Boolean) As Boolean
            If textCompare AndAlso TypeOf first Is String AndAlso TypeOf second Is String Then
                Return StrComp(DirectCast(first, String), DirectCast(second, String), CompareMethod.Text) <> 0
            End If
            ' Otherwise the late-bound <> applies VB's own comparison rules for the runtime types,
            ' including the Option Compare setting for strings.
            Return CBool(first <> second)
        End Function

        Friend Shared Function CountGridRows(rows As Object) As Integer
            Return CType(rows, RowCollection).Count
        End Function

        Friend Shared Function IsCheckBoxChecked(checkBox As Object) As Boolean
            Return CType(checkBox, CheckBox).Checked
        End Function

        Friend Shared Sub AddSelectedIndexChangingHandler(dockingTab As Object, handler As Object)
            AddHandler CType(dockingTab, C1DockingTab).SelectedIndexChanging, CType(handler, SelectedIndexChangingEventHandler)
        End Sub

        ''' <summary>
        ''' Implementers take an availability entry to update, plus an optional extra argument that
        ''' defaults to Nothing.
        ''' </summary>
        Public Interface AvailabilityUpdater
            Sub ExtUpdateAvailability(entry As WelroDex.clAvailability.Entry, Optional argument As Object = Nothing)
        End Interface

        ''' <summary>
        ''' The leave and availability screens carry this mark; it asks for no members.
        ''' </summary>
        Public Interface ILeaveView
        End Interface

        ''' <summary>
        ''' Looks up message text by integer id in the project string table; the Object result can
        ''' be handed straight to helpers that cast to String.
        ''' </summary>
        Friend Shared Function DecodeString(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        ''' <summary>
        ''' The accessors from here take the form as Object and return one of its controls; any
        ''' other type of target throws InvalidCastException.
        ''' </summary>
        Friend Shared Function GetButtonsPanel(ByVal target As Object) As Object
            Return DirectCast(target, AvailabilityForm).pnlButtons
        End Function

        Friend Shared Function GetEndTimePicker(ByVal target As Object) As Object
            Return DirectCast(target, AvailabilityForm).tmeEndTime
        End Function

        Friend Shared Function GetNotAtAllRadio(ByVal target As Object) As Object
            Return DirectCast(target, AvailabilityForm)._radNotAtAll
        End Function

        Friend Shared Function GetStaffCombo(ByVal target As Object) As Object
            Return DirectCast(target, AvailabilityForm).cboStaff
        End Function

        Friend Shared Function GetStaffGroup(ByVal target As Object) As Object
            Return DirectCast(target, AvailabilityForm).grpStaff
        End Function

        ''' <summary>
        ''' value must be a String or Nothing; the cast is to GroupBox, so the result of
        ''' GetStaffGroup fits here.
        ''' </summary>
        Friend Shared Sub SetGroupBoxText(ByVal target As Object, ByVal value As Object)
            DirectCast(target, GroupBox).Text = DirectCast(value, String)
        End Sub

        ''' <summary>
        ''' Passes DayIndex and Abbreviate to the main module's routine of the same name and returns
        ''' its weekday name unchanged.
        ''' </summary>
        Friend Shared Function GetWeekdayNameFromGarviDexDayIndex(ByVal DayIndex As Integer, ByVal Abbreviate As Boolean) As String
            Return Global.WelroDex._comodMain.GetWeekdayNameFromGarviDexDayIndex(DayIndex, Abbreviate)
        End Function
    End Class
End Namespace
