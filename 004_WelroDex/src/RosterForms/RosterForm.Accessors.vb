' Lets code outside RosterForm reach the form's controls and views, and the modules it uses, with
' each member doing one cast or one call. Most members are Shared, take the form, a view or a list
' as Object, cast it with DirectCast, and then read one field or forward one call. A wrong type
' throws InvalidCastException, and a Nothing target fails with NullReferenceException when its
' member is read. Several accessors with different names return the same field, such as four for
' radRoster and three for pnlMenu, so changing that field changes what all of them return. Some
' members come in pairs, such as AddSelectionHandler and RemoveSelectionHandler or
' BlockRefreshCalls and UnblockRefreshCalls, where the second undoes what the first attaches or
' blocks.
Imports WelroDex

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>The lock taken while the automatic-save state of the page is read or changed.</summary>
    Private NotInheritable Class PageState
    End Class

    ' ---- the roster view and the other views the form hosts ----

    Private Function GetRosterControl() As ILeaveView
        ' Instance form of the accessor. The Shared overload below reads the same mRosterControl
        ' from a form passed as Object, so both always return the same view.
        Return mRosterControl
    End Function

    Friend Shared Function GetRosterControl(ByVal target As Object) As ILeaveView
        ' DirectCast needs target to already be a RosterForm, or it throws InvalidCastException. A
        ' Nothing target passes the cast but then throws NullReferenceException when the field is
        ' read.
        Return DirectCast(target, RosterForm).mRosterControl
    End Function

    Friend Shared Function GetFormInstance(ByVal target As Object) As ILeaveView
        ' Returns the roster view held in mRosterControl, the same value GetRosterControl returns,
        ' and not the form passed in.
        Return DirectCast(target, RosterForm).mRosterControl
    End Function

    Friend Shared Sub SetTabControl(ByVal target As Object, ByVal value As Object)
        ' The only writer of mRosterControl in this file. The value must implement ILeaveView or
        ' the cast throws. Nothing is accepted and clears the view, and after that the three
        ' getters above return Nothing.
        DirectCast(target, RosterForm).mRosterControl = DirectCast(value, ILeaveView)
    End Sub

    Private Function GetWelcomeControl() As WelroDex.uctWelcome
        Return ctlWelcome
    End Function

    Friend Shared Function GetWelcomeControl(ByVal target As Object) As WelroDex.uctWelcome
        ' Typed as uctWelcome, so callers can use its members without a cast. RefreshHelpdeskOpen
        ' below takes the same control as Object and casts it back itself.
        Return DirectCast(target, RosterForm).ctlWelcome
    End Function

    Friend Shared Function GetPaysView(ByVal target As Object) As Object
        ' GetPaysView, GetRosterGrid and GetPaysTabControl all return ctlPays as Object.
        ' SetPaysRosterByEmployee and SelectPaysTab cast it back to uctPays.
        Return DirectCast(target, RosterForm).ctlPays
    End Function

    Friend Shared Function GetRosterGrid(ByVal target As Object) As Object
        ' Same ctlPays control as GetPaysView.
        Return DirectCast(target, RosterForm).ctlPays
    End Function

    Friend Shared Function GetPaysTabControl(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).ctlPays
    End Function

    Friend Shared Function GetBudgetView(ByVal target As Object) As Object
        ' GetBudgetView and GetMainControl both return ctlBudget.
        Return DirectCast(target, RosterForm).ctlBudget
    End Function

    Friend Shared Function GetMainControl(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).ctlBudget
    End Function

    Friend Shared Function GetSalesView(ByVal target As Object) As Object
        ' SendToUctForm casts this value to uctSales, so this is the object it expects.
        Return DirectCast(target, RosterForm).ctlSales
    End Function

    ' ---- the form's own controls ----

    Friend Shared Function GetDetailRadio(ByVal target As Object) As Object
        ' GetDetailRadio, GetScheduleRadio, GetLeaveRadio and GetDefaultViewOption all return
        ' radRoster, so any of them reads or sets the same radio button.
        Return DirectCast(target, RosterForm).radRoster
    End Function

    Friend Shared Function GetScheduleRadio(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).radRoster
    End Function

    Friend Shared Function GetLeaveRadio(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).radRoster
    End Function

    Friend Shared Function GetDefaultViewOption(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).radRoster
    End Function

    Friend Shared Function GetSalesOptionControl(ByVal target As Object) As Object
        ' radSales is the only other radio button this file exposes.
        Return DirectCast(target, RosterForm).radSales
    End Function

    Friend Shared Function GetFilterComboBox(ByVal target As Object) As Object
        ' AddSelectionHandler and RemoveSelectionHandler cast their argument to ComboBox, so this
        ' control works with them.
        Return DirectCast(target, RosterForm).ComboBox1
    End Function

    Friend Shared Function GetDepartmentComboBox(ByVal target As Object) As Object
        ' GetDepartmentComboBox, GetDepartmentChecklist and GetChecklistControl all return
        ' UctComboboxChecklist1. Only the one below is typed.
        Return DirectCast(target, RosterForm).UctComboboxChecklist1
    End Function

    Friend Shared Function GetDepartmentChecklist(ByVal target As Object) As WelroDex.uctComboboxChecklist
        Return DirectCast(target, RosterForm).UctComboboxChecklist1
    End Function

    Friend Shared Function GetChecklistControl(ByVal target As Object) As Object
        ' AddCheckedItem compares a collection with this control's Items to decide whether to set
        ' a tick.
        Return DirectCast(target, RosterForm).UctComboboxChecklist1
    End Function

    Friend Shared Function GetEditButton(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).btnOther
    End Function

    Friend Shared Function GetRosterToolbar(ByVal target As Object) As Object
        ' GetRosterToolbar, GetRosterGridPanel and GetEditToolbar all return pnlMenu, so hiding or
        ' resizing through one affects all three.
        Return DirectCast(target, RosterForm).pnlMenu
    End Function

    Friend Shared Function GetRosterGridPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).pnlMenu
    End Function

    Friend Shared Function GetEditToolbar(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).pnlMenu
    End Function

    Friend Shared Function GetEditPanel(ByVal target As Object) As Object
        ' Returns pnlDepartment, not pnlMenu, unlike the toolbar accessors above.
        Return DirectCast(target, RosterForm).pnlDepartment
    End Function

    Friend Shared Function GetDateNavigator(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).pnlRosterDate
    End Function

    Friend Shared Function GetStatusLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterForm).lblPublished
    End Function

    Friend Shared Function GetStatusLink(ByVal target As Object) As LinkLabel
        Return DirectCast(target, RosterForm).lblLastModified
    End Function

    Friend Shared Function GetHeaderLabel(ByVal target As Object) As Label
        Return DirectCast(target, RosterForm).lblDay
    End Function

    Friend Shared Function GetHeightOfControl(ByVal target As Object) As Integer
        ' Casts to Control rather than RosterForm, so it accepts any control. For example, a panel
        ' 40 pixels high returns 40.
        Return DirectCast(target, Control).Height
    End Function

    ' ---- lists ----

    Friend Shared Sub ClearListItems(ByVal items As Object)
        ' Accepts any collection that implements IList, such as the Items of a ComboBox or a
        ' ListBox.
        DirectCast(items, IList).Clear()
    End Sub

    Friend Shared Sub InsertListItem(ByVal items As Object, ByVal index As Integer, ByVal item As Object)
        ' An index from 0 to Count is accepted, and Count appends to the end. Outside that range
        ' the IList throws ArgumentOutOfRangeException.
        DirectCast(items, IList).Insert(index, item)
    End Sub

    Friend Shared Function GetListItemAt(ByVal items As Object, ByVal index As Integer) As Object
        Return DirectCast(items, IList)(index)
    End Function

    Friend Shared Function GetCheckedItemAt(ByVal items As Object, ByVal index As Integer) As Object
        ' Reads exactly as GetListItemAt does. It does not check whether the item at the index is
        ' ticked.
        Return DirectCast(items, IList)(index)
    End Function

    Friend Shared Function GetListBoxIndexOf(ByVal items As Object, ByVal item As Object) As Integer
        ' Returns -1 when the item is not in the list.
        Return DirectCast(items, IList).IndexOf(item)
    End Function

    ''' <summary>Adds an item to the department checklist and ticks it or not.</summary>
    Private Sub AddCheckedItem(ByVal items As Object, ByVal item As Object, ByVal isChecked As Boolean)
        ' IList.Add returns the position the item landed at, which may not be the end of a sorted
        ' list. SetItemChecked needs that position, not Count - 1.
        Dim index As Integer = DirectCast(items, IList).Add(item)
        ' Compares references. Only the checklist's own Items collection gets a tick state; any
        ' other list receives the item and isChecked is ignored.
        If items Is UctComboboxChecklist1.Items Then UctComboboxChecklist1.SetItemChecked(index, isChecked)
    End Sub

    Friend Shared Sub AddUniqueItem(ByVal list As ObsaTo.Core.APIUnorderedUniqueList(Of String), ByVal item As String)
        ' Skips values already present. For a list holding "Bar", adding "Bar" changes nothing and
        ' adding "Cafe" leaves two entries.
        If Not list.Contains(item) Then list.Add(item)
    End Sub

    Friend Shared Sub ClearLeaveDates(ByVal leaveDates As Object)
        DirectCast(leaveDates, WelroDex.clsLeaveDates).Clear()
    End Sub

    Friend Shared Function ContainsFinalisedTemplate(ByVal finalisedRosters As Object, ByVal templateName As String) As Boolean
        Return DirectCast(finalisedRosters, WelroDex.clFinalisedRosters).ContainsTemplate(templateName)
    End Function

    ' ---- combo handlers ----

    Friend Shared Sub AddSelectionHandler(ByVal combo As Object, ByVal handler As EventHandler)
        ' Attaching the same handler twice makes it run twice on each selection change, so each
        ' call here needs a matching RemoveSelectionHandler.
        AddHandler DirectCast(combo, ComboBox).SelectedIndexChanged, handler
    End Sub

    Friend Shared Sub RemoveSelectionHandler(ByVal combo As Object, ByVal handler As EventHandler)
        ' Removing a handler that was never attached does nothing. A delegate only matches one
        ' with the same method and the same target object.
        RemoveHandler DirectCast(combo, ComboBox).SelectedIndexChanged, handler
    End Sub

    Friend Shared Sub DetachSelectedIndexChanged(ByVal combo As Object, ByVal handler As EventHandler)
        ' Same removal as RemoveSelectionHandler.
        RemoveHandler DirectCast(combo, ComboBox).SelectedIndexChanged, handler
    End Sub

    ' ---- the roster view ----

    Friend Shared Sub BlockRefreshCalls(ByVal view As Object)
        ' Paired with UnblockRefreshCalls below. Refresh calls made to the view in between go
        ' through the view's own blocking.
        DirectCast(view, ILeaveView).BlockCallsToRefreshMe()
    End Sub

    Friend Shared Sub UnblockRefreshCalls(ByVal view As Object, ByVal refresh As Boolean)
        ' The refresh flag is passed to UnblockCallsToRefreshMe unchanged.
        DirectCast(view, ILeaveView).UnblockCallsToRefreshMe(refresh)
    End Sub

    Friend Shared Sub FixSplitDepartment2(ByVal view As Object)
        DirectCast(view, ILeaveView).FixSplitDepartment()
    End Sub

    Friend Shared Sub ApplyRosterByEmployee(ByVal view As Object, ByVal byEmployee As Boolean)
        ' This and the next four members each cast the view to ILeaveView and forward one call
        ' with its arguments unchanged.
        DirectCast(view, ILeaveView).ExtSetRosterByEmployee(byEmployee)
    End Sub

    Friend Shared Sub PopulateLeave(ByVal view As Object)
        DirectCast(view, ILeaveView).populateLeave()
    End Sub

    Friend Shared Sub LoadBaseWeekSpan(ByVal view As Object)
        DirectCast(view, ILeaveView).LoadEightOrFourWeekBaseTS()
    End Sub

    Friend Shared Sub SortTabControl(ByVal view As Object, ByVal sortMethod As modEnums.enmRosterSort)
        DirectCast(view, ILeaveView).ExtSort(sortMethod)
    End Sub

    Friend Shared Sub SelectTabIndex(ByVal view As Object, ByVal index As Integer)
        DirectCast(view, ILeaveView).SelectTab(index)
    End Sub

    Friend Shared Sub RefreshBoundaryDays(ByVal view As Object, ByVal lastDayOfPrevious As ObsaTo.Core.Roster.Day, ByVal firstDayOfNext As ObsaTo.Core.Roster.Day)
        ' Casts to the concrete uctRosterAPIv2_0 rather than ILeaveView, so any other ILeaveView
        ' passed here throws InvalidCastException.
        DirectCast(view, WelroDex.uctRosterAPIv2_0).RefreshLastAndFirstDays(lastDayOfPrevious, firstDayOfNext)
    End Sub

    Friend Shared Function GetPreviousDayInfo(ByVal view As Object, ByVal staffCode As String, ByVal dayIndex As Integer) As ObsaTo.Core.Roster.Shift
        ' Needs the same concrete view type as RefreshBoundaryDays.
        Return DirectCast(view, WelroDex.uctRosterAPIv2_0).GetPrevDayInfo(staffCode, dayIndex)
    End Function

    Friend Shared Function FilterDayRange(ByVal fromDay As ObsaTo.Core.Roster.Day, ByVal fromDate As Date, ByVal toDate As Date) As ObsaTo.Core.Roster.Day
        ' Makes the same CopyDay call as RosterEditor.CopyDayToDate.
        Return WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.CopyDay(fromDay, fromDate, toDate)
    End Function

    Private Shared Function IsInDepartment(ByVal staffCode As String, ByVal department As String) As Boolean
        ' Passes the logged-in session's Username as the first argument, so the same staff code
        ' and department can give a different answer for another user.
        Return Global.RosterRules2.StaffRosterHelpers.IsStaffInDepartment(WelroDex.Cloud.Session.modSession.Username, staffCode, department)
    End Function

    ' ---- pays, sales, welcome ----

    Friend Shared Sub SetPaysRosterByEmployee(ByVal pays As Object, ByVal byEmployee As Boolean)
        DirectCast(pays, WelroDex.uctPays).ExtSetRosterByEmployee(byEmployee)
    End Sub

    Friend Shared Sub SelectPaysTab(ByVal pays As Object, ByVal index As Integer)
        DirectCast(pays, WelroDex.uctPays).SelectTab(index)
    End Sub

    Friend Shared Sub SendToUctForm(ByVal sales As Object, ByVal owner As Object)
        ' The owner is cast to Form before ExtSend, so it must be a Form.
        DirectCast(sales, WelroDex.uctSales).ExtSend(DirectCast(owner, Form))
    End Sub

    Friend Shared Sub RefreshHelpdeskOpen(ByVal welcome As Object)
        DirectCast(welcome, WelroDex.uctWelcome).UpdateHelpdeskOpen()
    End Sub

    ' ---- saving, checking and publishing ----

    Friend Shared Sub SaveFormLayout(ByVal form As Object)
        ' WriteLocOpts gets the form itself; UploadLocalOptions below passes the same form to the
        ' server upload instead.
        WelroDex._comodSerialise.WriteLocOpts(DirectCast(form, Form))
    End Sub

    Friend Shared Sub UploadLocalOptions(ByVal form As Object)
        WelroDex._comodSerialise.UploadLocOptsToServer(DirectCast(form, Form))
    End Sub

    Friend Shared Sub ResetUndoRedo(ByVal undoRedo As Object)
        DirectCast(undoRedo, WelroDex.clsUndoRedo).Reset()
    End Sub

    Friend Shared Function GetPreviousSaveFile(ByVal undoRedo As Object) As String
        ' PrevSaveFile and NextSaveFile read from the same clsUndoRedo object that ResetUndoRedo
        ' resets.
        Return DirectCast(undoRedo, WelroDex.clsUndoRedo).PrevSaveFile()
    End Function

    Friend Shared Function GetNextSaveFile(ByVal undoRedo As Object) As String
        Return DirectCast(undoRedo, WelroDex.clsUndoRedo).NextSaveFile()
    End Function

    Friend Shared Function ProcessRosterUpdate(ByVal owner As Form, ByVal roster As WelroDex.clRoster, ByVal rosterV1 As SolriNia.Core.Roster, ByVal rosterV2 As ObsaTo.Core.Roster) As Boolean
        ' RunRosterAllocation receives all three roster forms of the same roster together with the
        ' owner form. RosterEditor.ConfirmRosterChange makes the identical call.
        Return Global.RosterCalculations.RosterHelpers.RunRosterAllocation(owner, roster, rosterV1, rosterV2)
    End Function

    Friend Shared Function ValidateRosterUpdate(ByVal owner As Form, ByVal roster As WelroDex.clRoster, ByVal rosterV1 As SolriNia.Core.Roster, ByVal rosterV2 As ObsaTo.Core.Roster) As Boolean
        ' Same argument set as ProcessRosterUpdate, passed to ValidateRosterStaff.
        ' RosterEditor.ValidateRosterEdit makes the identical call.
        Return Global.RosterCalculations.RosterHelpers.ValidateRosterStaff(owner, roster, rosterV1, rosterV2)
    End Function

    Friend Shared Sub SendRosterChangeEmail(ByVal originalRoster As ObsaTo.Core.Roster, ByVal roster As ObsaTo.Core.Roster, ByVal staffList As ObsaTo.Core.StaffList, ByVal beingDeleted As Boolean)
        WelroDex.modSportal.Send_RosterChangeEmail(originalRoster, roster, staffList, beingDeleted)
    End Sub

    Friend Shared Function LoadPublishedRoster(ByVal siteCode As String, ByVal rosterDate As Date, ByVal suppressErrors As Boolean) As ObsaTo.Core.Roster
        ' suppressErrors is passed through unchanged to GetPublishedRosterSnapShot.
        Return WelroDex.modRosterPublishing.GetPublishedRosterSnapShot(siteCode, rosterDate, suppressErrors)
    End Function

    Friend Shared Function DeletePublishedSnapshot(ByVal siteCode As String, ByVal rosterDate As Date) As Boolean
        ' Returns the Boolean result of DeletePublishedRosterSnapShot unchanged.
        Return WelroDex.modRosterPublishing.DeletePublishedRosterSnapShot(siteCode, rosterDate)
    End Function

    ''' <summary>True when the roster as it was read had a published day, so its deletion is published too.</summary>
    Friend Shared Function IsRosterValid(ByVal roster As ObsaTo.Core.Roster) As Boolean
        Return WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.Published(roster)
    End Function

    Friend Shared Sub DeleteFilesMatching(ByVal directory As String, ByVal fileNameStart As String)
        WelroDex._comodMain.DeleteFiles(directory, fileNameStart)
    End Sub

    ' ---- session and start-up ----

    Friend Shared Sub ForceSessionLogin(ByVal userName As Object, ByVal password As Object, ByVal siteName As Object, ByVal alsoForceOrigLoginDetails As Boolean)
        ' The four values are passed to ForceLogin unchanged and still typed as Object.
        Global.CompilerShims.RosterHelpers.ForceLogin(userName, password, siteName, alsoForceOrigLoginDetails)
    End Sub

    Friend Shared Sub RunStartupTasks()
        Global.StartupHelpers.StartupTasks.RunStartupTask()
    End Sub

    Friend Shared Sub CloseDebugWindowOf(ByVal api As ObsaTo.Core)
        ' A Nothing api is skipped, so this can be called before any api object exists.
        If api IsNot Nothing Then api.CloseDebugWindow()
    End Sub

    Friend Shared Sub StartVideoAssistant()
        WelroDex._comodMain.StartVideoAssist()
    End Sub

    ''' <summary>
    ''' The roster stays open while the user closes the window: it is put away as the refresh
    ''' does, after the usual question about unsaved changes, and the form stays up.
    ''' </summary>
    Private Sub HandleLockedRoster()
        ReloadRoster()
    End Sub

    Private Sub ApplyThemeAndLayout()
        LayoutControls()
    End Sub

    ' ---- small helpers ----

    Friend Shared Sub PlayBeep()
        Beep()
    End Sub

    Friend Shared Sub ShowControl(ByVal form As Object)
        ' Show is not modal; it returns at once and the form stays open beside its caller.
        DirectCast(form, Form).Show()
    End Sub

    Friend Shared Function GetObjectValueCopy(ByVal value As Object) As Object
        ' Returns its argument unchanged.
        Return value
    End Function

    Friend Shared Function ConvertIntToString(ByVal value As Integer) As Object
        ' For example, 42 gives "42" and -7 gives "-7". The result is a String typed as Object.
        Return CStr(value)
    End Function

    Friend Shared Function SelectByCondition(ByVal condition As Boolean, ByVal whenTrue As Object, ByVal whenFalse As Object) As Object
        ' Both whenTrue and whenFalse are evaluated by the caller before this runs, unlike an
        ' inline If, which evaluates only the chosen one.
        Return If(condition, whenTrue, whenFalse)
    End Function

    Friend Shared Function IsAllDepartmentsAccessible(ByVal access As Object) As Boolean
        ' Makes the same call as RosterEditor.AreAllDepartmentsAccessible.
        Return DirectCast(access, WelroDex.clAccess).AllDepartmentsAccessible()
    End Function

    Friend Shared Function CompareStrings(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    Friend Shared Function ConcatStrings(ByVal ParamArray parts() As String) As String
        ' String.Concat treats Nothing elements as empty. For example, ("Week ", Nothing, "3")
        ' gives "Week 3".
        Return String.Concat(parts)
    End Function

End Class
End Namespace
