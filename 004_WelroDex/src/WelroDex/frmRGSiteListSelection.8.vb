' Supports a site-selection form. It provides bulk check toggles for the state, batch and
' report-group list views, saves the current site selection as a named report group, shows or
' hides sub-site rows in the site grid, and runs a one-shot load timer. Each bulk toggle sets
' every item while the ApplyFilter ItemChecked handler is detached, then runs ApplyFilter once.
' Saving asks for a group name and confirms before replacing a group found case-insensitively
' through _groupLabels. It then rebuilds that group's list in _groupSites from the selected site
' keys and calls SaveReportGroups. The shared helpers take Object arguments and cast them to the
' form or a control type to read or assign fields, and ActiveInstance holds the form instance they
' can return.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared form reference read by IsInstanceNull and GetInstance; nothing in this file assigns
    ''' it, so both reflect whatever other code stores here.
    ''' </summary>
    Friend Shared ActiveInstance As frmRGSiteListSelection

    ''' <summary>
    ''' Works out which toggle raised the event by comparing sender with each toggle checkbox, so
    ''' one handler can serve the states, batches and report-groups toggles. Only the list view
    ''' belonging to the matching toggle is changed.
    ''' </summary>
    Private Sub SetAllCheckStates(sender As Object, e As EventArgs) Handles chkToggleAllBatches.CheckedChanged
        Dim i As Integer

        If sender Is GetChkStatesToggle(Me) Then
            ' ApplyFilter is detached before items are checked, otherwise every SetItemChecked
            ' would raise ItemChecked and rerun the filter once per item.
            RemoveItemCheckedHandler(GetLvwStates(Me), New ItemCheckedEventHandler(AddressOf ApplyFilter))
            For i = 0 To GetListViewItemCount(GetListItems(_lvwstates)) - 1
                ' Removing the handler again inside the loop leaves the event unchanged once it is
                ' already detached, because removing a delegate that is not attached is a no-op.
                RemoveItemCheckedHandler(_lvwstates, New ItemCheckedEventHandler(AddressOf ApplyFilter))
                SetItemChecked(GetListItemAt(GetListItems(GetLvwStates(Me)), i), IsCheckBoxChecked(GetChkStatesToggle(Me)))
            Next
            ' Re-attached once after every item is set, so later single-item clicks filter again.
            AddItemCheckedHandler(_lvwstates, New ItemCheckedEventHandler(AddressOf ApplyFilter))
        End If

        ' Batch block: each item takes chkToggleAllBatches.Checked, using the same detach, set,
        ' re-attach order as the states block.
        If sender Is GetChkToggleAllBatches(Me) Then
            RemoveItemCheckedHandler(GetLvwBatches(Me), New ItemCheckedEventHandler(AddressOf ApplyFilter))
            For i = 0 To GetListViewItemCount(CType(GetLvwBatches(Me), ListView).Items) - 1
                RemoveHandler _lvwbatches.ItemChecked, AddressOf ApplyFilter
                SetItemChecked(GetListItemAt(GetListItems(GetLvwBatches(Me)), i), chkToggleAllBatches.Checked)
            Next
            AddItemCheckedHandler(_lvwbatches, New ItemCheckedEventHandler(AddressOf ApplyFilter))
        End If

        ' Report-group block: each item in _lvReportGroups takes the state of the report-groups
        ' toggle.
        If sender Is GetChkToggleReportGroups(Me) Then
            RemoveItemCheckedHandler(_lvReportGroups, New ItemCheckedEventHandler(AddressOf ApplyFilter))
            For iReportGroups As Integer = 0 To GetListViewItemCount(GetListItems(GetLvReportGroups(Me))) - 1
                RemoveHandler CType(GetLvReportGroups(Me), ListView).ItemChecked, AddressOf ApplyFilter
                SetItemChecked(_lvReportGroups.Items(iReportGroups), IsCheckBoxChecked(GetChkToggleReportGroups(Me)))
            Next
            AddItemCheckedHandler(GetLvReportGroups(Me), New ItemCheckedEventHandler(AddressOf ApplyFilter))
        End If

        ' One filter pass covers all the items changed above, and it still runs when sender
        ' matches none of the three toggles.
        Call ApplyFilter(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Asks for a group name until the user enters a new name, confirms an overwrite or cancels,
    ''' then stores the currently selected site keys under that name and persists all report groups.
    ''' </summary>
    Private Sub SaveUserSiteSelections(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strUAS As String
        Dim selectedname As String
        Dim i As Integer

        Do
            ' The suggested default name joins a message text with the current user name and is
            ' shown as the prompt's initial value.
            strUAS = CStr(ConcatTwoStrings(StringResources2.StringTable.GetMessageText(535900), _comodFiles.Access.UserName))
            strUAS = Helpers2.SkinModule.PromptInput(StringResources2.StringTable.GetMessageText(535952), CStr(GetResourceByIndex(536024)), strUAS)
            ' An empty result ends the method, so nothing is changed or saved.
            If strUAS = "" Then Return
            ' Lookup keys are trimmed and lowercased, so " North " and "north" both match an
            ' existing "north" entry and trigger the overwrite question.
            If Not _groupLabels.ContainsKey(CStr(ToLowerText(strUAS.Trim()))) Then Exit Do

            ' DefaultButton2 makes No the default answer. Answering No goes back to the prompt
            ' instead of saving.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ConcatTwoStrings(strUAS, StringResources2.StringTable.GetMessageText(536062))), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, GetResourceByIndex(536154)) = System.Windows.Forms.DialogResult.No Then Continue Do
            ' On Yes, the stored label for the matching key is fetched and that group is removed
            ' from _groupSites, so the new list replaces it instead of merging with it.
            selectedname = _groupLabels(CStr(ToLowerText(TrimText(strUAS))))
            _groupSites.Remove(selectedname)
            Exit Do
        Loop

        ' The new group is keyed by the text exactly as entered, without trimming or lowercasing,
        ' and starts with an empty list.
        _groupSites.Add(strUAS, New List(Of String))

        ' The loop bound comes from the form's default property called with False, and the keys
        ' come from SelectedSitesList(True). A key already in the list is skipped, so the saved
        ' group holds no duplicates.
        For i = 0 To Me(False) - 1
            If _groupSites(strUAS).Contains(Me.SelectedSitesList(True).Keys(i)) Then Continue For 'ignore if it has already been added
            'add it in
            _groupSites(strUAS).Add(Me.SelectedSitesList(True).Keys(i))
        Next

        ' Writes the updated groups out once, after the list is complete.
        SaveReportGroups()
    End Sub

    Private Sub OnReportAsSubsitesChanged(sender As Object, e As EventArgs)
        ' Passes the current state of the report-as-subsites checkbox straight to Showsubsites.
        Showsubsites(IsCheckBoxChecked(GetChkReportAsSubsites(Me)))
    End Sub

    ''' <summary>
    ''' Shows or hides grid rows whose second named column is non-empty and differs from the first
    ''' named column. When hiding, it also sets a named cell in each such row to False.
    ''' </summary>
    Sub Showsubsites(ByVal ShowThem As Boolean)

        ' Nothing changes when both the centralised-bureau flag and the this-location-is-bureau
        ' flag are set. And evaluates both flags, but only their combined value decides.
        If _comodFiles.GarviDex.CentralisedPayrollBureau And _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then Exit Sub

        ' Row 0 is excluded by subtracting one and starting at 1. For example, Rows.Count 6 gives
        ' data rows 1 through 5.
        Dim nsites As Integer = CType(GetSiteGrid(Me), C1FlexGridBase).Rows.Count - 1

        For iSite As Integer = 1 To nsites
            If IsNotEqualConditional(CType(GetSiteGrid(Me), C1FlexGridBase).Item(iSite, CStr(GetResourceByIndex(43298))), CType(GetSiteGrid(Me), C1FlexGridBase).Item(iSite, StringResources2.StringTable.GetMessageText(535792)), False) Then
                If GetGridCell(GetSiteGrid(Me), iSite, StringResources2.StringTable.GetMessageText(535792)) <> "" Then
                    grdSiteList.Rows(iSite).Visible = ShowThem
                    If Not ShowThem Then
                        ' Hidden rows have this cell cleared to False, so a row the user can no
                        ' longer see is not left set.
                        SetGridCellByName(GetSiteGrid(Me), iSite, GetResourceByIndex(320574), False)
                    End If
                End If
            End If
        Next

    End Sub

    Private Sub OnLoadTimerTick(ByVal sender As Object, ByVal e As EventArgs)
        ' The timer is disabled before DoLoad, so this tick runs the load once rather than on
        ' every interval.
        CType(InvokeFormMethod(Me), System.Windows.Forms.Timer).Enabled = False
        DoLoad()
    End Sub

#Region "access methods"
    ''' <summary>
    ''' The cast throws InvalidCastException when the object does not implement IDisposable.
    ''' </summary>
    Friend Shared Sub DisposeObject(a As Object)
        CType(a, IDisposable).Dispose()
    End Sub

    Friend Shared Function IsInstanceNull() As Boolean
        Return ActiveInstance Is Nothing
    End Function
    Friend Shared Function GetInstance() As frmRGSiteListSelection
        Return ActiveInstance
    End Function
    ''' <summary>
    ''' Resolves an integer token to a RuntimeTypeHandle through ModuleTokenResolver;
    ''' GetTypeFromHandle below turns that handle into a Type.
    ''' </summary>
    Friend Shared Function GetTypeHandleFromToken(token As Integer) As RuntimeTypeHandle
        Return Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
    End Function
    Friend Shared Function GetTypeFromHandle(a As RuntimeTypeHandle) As Type
        Return Type.GetTypeFromHandle(a)
    End Function
    ''' <summary>
    ''' The setters below cast the first argument to the form and the second to the field's control
    ''' type, so a wrong type raises InvalidCastException at assignment time.
    ''' </summary>
    Friend Shared Sub SetSitesPanel(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).pnlSites = CType(b, Panel)
    End Sub
    Friend Shared Sub SetGridPanel(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).pnlGrid = CType(b, Panel)
    End Sub
    Friend Shared Sub SetSitesSplitContainer(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).scSites = CType(b, SplitContainer)
    End Sub
    Friend Shared Sub SetAddFilterTab(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._tpaddfilter = CType(b, C1DockingTab)
    End Sub
    Friend Shared Sub SetBatchGroupCheck(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).ucbyTS = CType(b, uctGroupCheck)
    End Sub
    Friend Shared Sub SetLabel2Control(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).Label2 = CType(b, Label)
    End Sub
    Friend Shared Sub SetUnsubmittedCheckBox(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._chkSelectUnSubmitted = CType(b, CheckBox)
    End Sub
    Friend Shared Sub SetSubmittedCheckBox(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._chkSelectSubmitted = CType(b, CheckBox)
    End Sub
    Friend Shared Sub SetProcessedCheckBox(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._chkSelectProcessed = CType(b, CheckBox)
    End Sub
    Friend Shared Sub SetTppgbTabPage(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._tppgb = CType(b, C1DockingTabPage)
    End Sub
    Friend Shared Sub SetBatchesListView(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._lvwbatches = CType(b, ListView)
    End Sub
    Friend Shared Sub SetStatesTabPage(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._tpstates = CType(b, C1DockingTabPage)
    End Sub
    Friend Shared Sub SetUcStates(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).ucstates = CType(b, uctGroupCheck)
    End Sub
    Friend Shared Sub SetStatesToggle(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).chkstatestoggle = CType(b, CheckBox)
    End Sub
    Friend Shared Sub SetStatesListView(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._lvwstates = CType(b, ListView)
    End Sub
    Friend Shared Sub SetPortalGroupsTab(a As Object, b As Object)
        CType(a, frmRGSiteListSelection)._tpPortalGroups = CType(b, C1DockingTabPage)
    End Sub
    Friend Shared Sub SetSportalGroupsControl(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).ucSportalGroups = CType(b, uctGroupCheck)
    End Sub
    Friend Shared Sub SetReportGroupsToggle(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).chkToggleReportGroups = CType(b, CheckBox)
    End Sub
    Friend Shared Sub SetReportAsSubsitesCheck(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).chkReportAsSubsites = CType(b, CheckBox)
    End Sub
    Friend Shared Sub SetWaitPanel(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).pnlwait = CType(b, Panel)
    End Sub
    Friend Shared Sub SetLoadingLabel(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).lblLoading = CType(b, Label)
    End Sub
    Friend Shared Sub SetWaitProgressBar(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).pbwait = CType(b, ProgressBar)
    End Sub
    Friend Shared Sub SetPanel1(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).Panel1 = CType(b, Panel)
    End Sub
    Friend Shared Sub SetCountLabel(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).lblcnt = CType(b, Label)
    End Sub
    Friend Shared Sub SetFilterPanel(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).pnlFilter = CType(b, Panel)
    End Sub
    Friend Shared Sub SetAdvFilterCheck(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).chkAdvFilter = CType(b, CheckBox)
    End Sub
    Friend Shared Sub SetLabel1(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).Label1 = CType(b, Label)
    End Sub
    Friend Shared Sub SetFilterTextBox(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).txtfilter = CType(b, TextBox)
    End Sub
    ''' <summary>
    ''' Despite its name, this passes the timer to SetFilterTimer rather than assigning LoadTimer.
    ''' </summary>
    Friend Shared Sub SetLoadTimer(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).SetFilterTimer(CType(b, System.Windows.Forms.Timer))
    End Sub
    ''' <summary>
    ''' Assigns the LoadTimer field; the setter named SetLoadTimer does not touch it.
    ''' </summary>
    Friend Shared Sub SetRefreshTimer(a As Object, b As Object)
        CType(a, frmRGSiteListSelection).LoadTimer = CType(b, System.Windows.Forms.Timer)
    End Sub
    Friend Shared Sub SuspendControlLayout(a As Object)
        CType(a, Control).SuspendLayout()
    End Sub
    ''' <summary>
    ''' The getters return fields typed as Object, so callers cast the result back before using
    ''' control members.
    ''' </summary>
    Friend Shared Function GetGridPanel(a As Object) As Object
        Return CType(a, frmRGSiteListSelection).pnlGrid
    End Function
    Friend Shared Function GetSitesSplitContainer(a As Object) As Object
        Return CType(a, frmRGSiteListSelection).scSites
    End Function
    ''' <summary>
    ''' Starts an ISupportInitialize batch on the object, which is expected to be closed by a
    ''' matching EndInit call.
    ''' </summary>
    Friend Shared Sub BeginInitControl(a As Object)
        CType(a, System.ComponentModel.ISupportInitialize).BeginInit()
    End Sub
    Friend Shared Function GetAddFilterTab(a As Object) As Object
        Return CType(a, frmRGSiteListSelection)._tpaddfilter
    End Function
    Friend Shared Function GetTsDateTab(a As Object) As Object
        Return CType(a, frmRGSiteListSelection)._tpTsDate
    End Function
    Friend Shared Function GetTppgbTabPage(a As Object) As Object
        Return CType(a, frmRGSiteListSelection)._tppgb
    End Function
    Friend Shared Function GetStatesTabPage(a As Object) As Object
        Return CType(a, frmRGSiteListSelection)._tpstates
    End Function
    Friend Shared Function GetUcStates(a As Object) As Object
        Return CType(a, frmRGSiteListSelection).ucstates
    End Function
    Friend Shared Function GetPortalGroupsTab(a As Object) As Object
        Return CType(a, frmRGSiteListSelection)._tpPortalGroups
    End Function
    Friend Shared Function GetSportalGroupsControl(a As Object) As Object
        Return CType(a, frmRGSiteListSelection).ucSportalGroups
    End Function
    Friend Shared Function GetSiteGrid(a As Object) As Object
        Return CType(a, frmRGSiteListSelection).grdSiteList
    End Function
    Friend Shared Function GetTickPanel(a As Object) As Object
        Return CType(a, frmRGSiteListSelection).pnlTick
    End Function
    Friend Shared Function GetSitesPanel(a As Object) As Object
        Return CType(a, frmRGSiteListSelection).pnlSites
    End Function
    ''' <summary>
    ''' The first argument must be a ControlCollection, such as the value GetControls returns, and
    ''' the second must be a Control.
    ''' </summary>
    Friend Shared Sub AddControl(a As Object, b As Object)
        CType(a, Control.ControlCollection).Add(CType(b, Control))
    End Sub
    Friend Shared Function GetControls(a As Object) As Object
        Return CType(a, Control).Controls
    End Function
    Friend Shared Function GetFilterPanel(a As Object) As Object
        Return CType(a, frmRGSiteListSelection).pnlFilter
    End Function
    ''' <summary>
    ''' Sets the Dock style on any Control passed as Object.
    ''' </summary>
    Friend Shared Sub SetDock(a As Object, b As System.Windows.Forms.DockStyle)
        CType(a, Control).Dock = b
    End Sub
#End Region
End Class
End Namespace
