' Handles the roster form's responses to picking a site in ComboBox1, to refresh requests and to
' switching between the roster, pays, sales and budget views. OnPeriodChanged first checks for
' unsaved changes and site access, and on failure puts back the previously selected site. It then
' loads the roster for App.RosterHelpers.RosterDate if one exists, or offers to create one through
' CreateRosterForm, and finishes by syncing rosters and reloading leave. The view handlers follow
' one pattern: restyle the radio button, stop if it was unchecked, pass _selectedDepartments to
' that view's control, then call LoadSiteOptions and UpdateViewVisibility.
Imports WelroDex

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits Form
#Region " Shared "

    ''' <summary>
    ''' prevSite is read from DefaultSiteName before any checks run, so every early exit can restore
    ''' the combo box to the site that was showing.
    ''' </summary>
    Private Sub OnPeriodChanged(sender As Object, e As System.EventArgs)
        Dim cbo As ComboBox = sender
        Dim selDate As Date = App.RosterHelpers.RosterDate
        Dim prevSite As String = App.RosterHelpers.DefaultSiteName
        Dim rosDates As List(Of String)
        Dim frm As RosterDialogs.CreateRosterForm = Nothing

        ' The access object is cloned once and then reused by later calls, because the field is
        ' only filled while it is Nothing.
        If _access Is Nothing Then _access = _comodMain.Clone(Of clAccess)(_comodFiles.Access)
        If Not ConfirmSaveChanges() Then
            ' The handler is detached while SelectedItem is reset, so the revert does not raise
            ' SelectedIndexChanged and re-enter this method. It is attached again straight
            ' afterwards.
            RemoveHandler ComboBox1.SelectedIndexChanged, AddressOf OnPeriodChanged
            ComboBox1.SelectedItem = prevSite
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf OnPeriodChanged
            Exit Sub
        End If

        If Not App.RosterHelpers.CheckUserSiteAccess(Me, CStr(cbo.SelectedItem), _access) Then
            RemoveHandler ComboBox1.SelectedIndexChanged, AddressOf OnPeriodChanged
            ComboBox1.SelectedItem = prevSite
            ' The access check is run again for the restored site, so access state matches the
            ' site now shown.
            App.RosterHelpers.CheckUserSiteAccess(Me, prevSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf OnPeriodChanged
            Exit Sub
        End If

        ' When the sender's name matches this stored text, the method only resets the welcome view
        ' and window title, runs the startup task and returns without loading a roster.
        If cbo.Name = StringTable.StringTable.GetMessageText(779188) Then
            GetWelcomeControl().Visible = False
            ApplyThemeAndLayout()
            GetWelcomeControl().SetScrollBarValue(App.RosterHelpers.MaxRows)
            ' The title joins the assembly name, the four version parts and the selected item,
            ' using stored separator strings between them.
            Me.Text = My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(51200) &
                CStr(My.Application.Info.Version.Major) & StringTable.StringTable.GetMessageText(17374) &
                CStr(My.Application.Info.Version.Minor) & StringTable.StringTable.GetMessageText(17374) &
                CStr(My.Application.Info.Version.Build) & StringTable.StringTable.GetMessageText(51208) &
                CStr(My.Application.Info.Version.Revision) & StringTable.StringTable.GetMessageText(44902) &
                cbo.SelectedItem & StringTable.StringTable.GetMessageText(16844)
            ' A second suffix is added only when inactive items are shown and server data changes
            ' are not disabled.
            If App.RosterHelpers.ShowInactive Then
                Me.Text = Me.Text & StringTable.StringTable.GetMessageText(776832)
                If Not Cloud.Session.modSession.DisableChangesToDataOnServer Then
                    Me.Text = Me.Text & StringTable.StringTable.GetMessageText(776872)
                End If
            End If
            StartupHelpers.StartupTasks.RunStartupTask()
            Exit Sub
        End If

        ' Not binds looser than <=, so this rejects roster dates earlier than the first timesheet
        ' start date. The user is told, and the previous site, its access state and the startup
        ' tasks are restored.
        If Not _comodFiles.SiteSettings.StartDateOfFirstTimesheet <= App.RosterHelpers.RosterDate Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(779234), MsgBoxStyle.OkOnly, Nothing)
            RemoveHandler ComboBox1.SelectedIndexChanged, AddressOf OnPeriodChanged
            ComboBox1.SelectedItem = prevSite
            App.RosterHelpers.CheckUserSiteAccess(Me, prevSite, _access)
            RunStartupTasks()
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf OnPeriodChanged
            Exit Sub
        End If

        LoadSiteOptions()
        _comodSerialise.ReadFinalisedRosters(Nothing, False, True, True)

        ' Matching uses CStr(selDate), so a roster is found only if the returned list uses the
        ' same date text format.
        rosDates = _comodMain.GetRosterFileDates(Nothing, selDate, True, False, False, True, 0, True, False, Nothing)
        If rosDates.Contains(CStr(selDate)) Then
            LoadRosterDetails(selDate)
        Else
            ' The prompt picks one of two stored texts depending on FortnightlyRoster. Answering
            ' No restores the previous site.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me,
                    StringTable.StringTable.GetMessageText(779372) &
                    If(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) &
                    StringTable.StringTable.GetMessageText(125916) &
                    App.RosterHelpers.RosterDate.ToString(StringTable.StringTable.GetMessageText(131112)) &
                    StringTable.StringTable.GetMessageText(779406),
                    MsgBoxStyle.YesNo, Nothing) = DialogResult.No Then
                ComboBox1.SelectedItem = prevSite
                Exit Sub
            End If

            ' The creation dialog opens directly on its second panel, with navigation hidden,
            ' Create enabled and the start date preset to selDate.
            frm = New RosterDialogs.CreateRosterForm(rosDates, New List(Of String), False)
            frm.calStartDate.SelectionRange.Start = selDate
            frm.pnlStep1.Visible = False
            frm.pnlStep2.Visible = True
            frm.btnPrev.Visible = False
            frm.btnNext.Visible = False
            frm.btnCreate.Enabled = True
            frm.ShowDialog(Me)

            ' If _proceedWithSave is set after the dialog closes, the selection is reverted and no
            ' roster is shown.
            If frm._proceedWithSave Then
                frm.Dispose()
                ComboBox1.SelectedItem = prevSite
                Exit Sub
            End If

            ' When all sites load together, the entry list is emptied before syncing from the
            ' start date chosen in the dialog.
            If _comodFiles.Access.LoadAllSites Then
                App.RosterHelpers.RosterEntries = New List(Of App.RosterHelpers.RosterEntry)
                RunSiteSync(frm.SelectedStartDate)
            End If

            ' The dialog's choices are read here, before it is disposed on the next line.
            ShowRoster(selDate, frm._resetNames, frm.PreviousRosterDate, frm.CopyNames, frm._templateRadioSelected, frm.TemplateName)
            frm.Dispose()
            frm = Nothing
            RunStartupTasks()
        End If

        ' Both the load path and the create path reach this point. It closes the hours form,
        ' clears undo history, syncs rosters and loads leave for selDate's year.
        If _hoursForm IsNot Nothing Then _hoursForm.Close()
        If _comodMain.rstUndoRedo IsNot Nothing Then _comodMain.rstUndoRedo.Reset()
        SyncRosters()
        _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Nothing, CStr(selDate.Year), False, False)
        mRosterControl.populateLeave()
    End Sub

    Private Sub OnRefreshRequested(sender As Object, e As System.EventArgs)
        ReloadRoster()
    End Sub

    ''' <summary>
    ''' After the save check, this clears the modified and published labels, the lock flag, the day
    ''' list and undo history. It then rebuilds the title from DefaultSiteName, selects the roster
    ''' view and deletes the roster file.
    ''' </summary>
    Private Sub ReloadRoster()
        If Not ConfirmSaveChanges() Then Exit Sub

        If _hoursForm IsNot Nothing Then _hoursForm.Close()
        lblLastModified.Text = ""
        lblPublished.Text = ""
        App.RosterHelpers.IsLocked = False

        _currentRoster2.Days = New ObsaTo.Core.Roster.DayList

        If _comodMain.rstUndoRedo IsNot Nothing Then _comodMain.rstUndoRedo.Reset()

        Me.Text = My.Application.Info.AssemblyName & StringTable.StringTable.GetMessageText(51200) &
            CStr(My.Application.Info.Version.Major) & StringTable.StringTable.GetMessageText(17374) &
            CStr(My.Application.Info.Version.Minor) & StringTable.StringTable.GetMessageText(17374) &
            CStr(My.Application.Info.Version.Build) & StringTable.StringTable.GetMessageText(51208) &
            CStr(My.Application.Info.Version.Revision) & StringTable.StringTable.GetMessageText(44902) &
            App.RosterHelpers.DefaultSiteName & StringTable.StringTable.GetMessageText(16844)

        radRoster.Checked = True
        ApplyThemeAndLayout()
        DeleteRosterFile(False)
        _isLoading = False
        GetWelcomeControl().SetScrollBarValue(App.RosterHelpers.MaxRows)
    End Sub

    ''' <summary>
    ''' The visibility event, department filter and UpdateViewVisibility run only when
    ''' _allDepartments is set. Otherwise the method only restyles the button and records the filter
    ''' text.
    ''' </summary>
    Private Sub ApplyDepartmentFilter(sender As System.Object, e As System.EventArgs)

        HighlightRadioButton(radRoster)

        If Not radRoster.Checked Then Exit Sub
        _currentFilter = StringTable.StringTable.GetMessageText(619104)

        If Not _allDepartments Then Exit Sub
        If radRoster.Checked Then GetRosterControl().RaiseSetPrintAndSortAndDateVisibilityEvent()
        If _allDepartments Then
            GetRosterControl().NewDepartmentFilter = _selectedDepartments
            LoadSiteOptions()
        End If
        UpdateViewVisibility(False)
    End Sub

    Private Sub ApplyPaysFilter(sender As System.Object, e As System.EventArgs)

        HighlightRadioButton(radPays)

        If Not radPays.Checked Then Exit Sub

        _currentFilter = StringTable.StringTable.GetMessageText(776416)
        ' The pays control is initialised before the department filter is given to it.
        ctlPays.InitializePays()
        ctlPays.NewDepartmentFilter = _selectedDepartments
        LoadSiteOptions()

        UpdateViewVisibility(False)

    End Sub

    Private Sub ApplySalesFilter(sender As System.Object, e As System.EventArgs) Handles radSales.CheckedChanged

        HighlightRadioButton(radSales)
        If Not radSales.Checked Then Exit Sub

        If radSales.Checked Then pnlRosterDate.Visible = False

        ctlSales.SetDepartmentFilter(_selectedDepartments)
        ' CBool turns any non-zero RosterType into True.
        ctlSales.IsRotatingOrTemplate = CBool(App.RosterHelpers.RosterType)
        LoadSiteOptions()
        UpdateViewVisibility(False)
    End Sub

    Private Sub ApplyBudgetFilter(sender As System.Object, e As System.EventArgs)

        HighlightRadioButton(radBudget)
        If Not radBudget.Checked Then Exit Sub

        If radBudget.Checked Then pnlRosterDate.Visible = False

        ctlBudget.SetDepartmentFilter(_selectedDepartments, True)

        LoadSiteOptions()
        UpdateViewVisibility(False)
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both the newly checked button and the one losing its check, so this
    ''' sets the selected button to 12pt bold and returns the other to 8pt regular. Each call
    ''' creates a new Font.
    ''' </summary>
    Private Sub HighlightRadioButton(rb As RadioButton)
        If rb.Checked Then
            rb.Font = New Font(rb.Font.FontFamily, 12, FontStyle.Bold)
        Else
            rb.Font = New Font(rb.Font.FontFamily, 8, FontStyle.Regular)
        End If
    End Sub
#End Region

End Class
End Namespace
