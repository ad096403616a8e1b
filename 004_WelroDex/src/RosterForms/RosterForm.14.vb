' Switches the form between its roster, pays, budget, sales and leave views, handles closing, and
' loads rotating rosters and templates into the roster view. SwitchSite and MarkSitesDirty set the
' _closing and _isReadOnly flags before calling Close, and OnFormClosing reads those flags to
' choose its path. Some close paths hide this form and show a new RosterForm, or ask for another
' site first. The two load methods block the roster control's refresh calls, read the roster, fill
' the view and then unblock refresh calls on each path that returns.
Imports System.ServiceModel
Imports System.Net.Mail
Imports System.Net.Mime
Imports WelroDex

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits Form

#Region " Variables "
    'Form specific variables

    'Bridato 1 data collections
    Private _legacyBaseRoster As SolriNia.Core.Roster

    'BridaToAPI 2.0 data collections

#End Region

#Region " Functions "
    ''' <summary>
    ''' With blnHideAll every view is hidden and the radio buttons are ignored; otherwise each
    ''' view's visibility copies the Checked state of its radio button.
    ''' </summary>
    Private Sub UpdateViewVisibility(Optional ByVal blnHideAll As Boolean = False)
        If blnHideAll = True Then
            GetRosterControl().Visible = False
            DirectCast(GetPaysView(Me), Control).Visible = False
            DirectCast(GetBudgetView(Me), Control).Visible = False
            ctlSales.Visible = False
            Exit Sub
        End If

        GetRosterControl().Visible = radRoster.Checked
        DirectCast(GetPaysView(Me), Control).Visible = DirectCast(GetPaysRadio(Me), RadioButton).Checked
        DirectCast(GetBudgetView(Me), Control).Visible = DirectCast(GetBudgetRadio(Me), RadioButton).Checked
        DirectCast(GetSalesView(Me), Control).Visible = radSales.Checked
    End Sub

    ''' <summary>
    ''' The radios are tested in a fixed order (leave, budget, pays, sales), and only the first
    ''' checked one gets its ExtSend call; if none is checked nothing is sent.
    ''' </summary>
    Private Sub OnViewRadioChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If DirectCast(GetLeaveRadio(Me), RadioButton).Checked = True Then
            DirectCast(GetFormInstance(Me), ILeaveView).ExtSend(False, False, Me, Nothing, False)
            Exit Sub
        End If

        If DirectCast(GetBudgetRadio(Me), RadioButton).Checked = True Then
            ctlBudget.ExtSend(False)
            Exit Sub
        End If

        If DirectCast(GetPaysRadio(Me), RadioButton).Checked = True Then
            DirectCast(GetPaysView(Me), uctPays).ExtSend(False)
            Exit Sub
        End If

        If radSales.Checked = True Then
            SendToUctForm(GetSalesView(Me), Me)
        End If
    End Sub

    ''' <summary>
    ''' Setting _closing before Close sends OnFormClosing down the site-selection path instead of a
    ''' plain close.
    ''' </summary>
    Private Sub SwitchSite()
        _closing = True
        Close()
    End Sub

    ''' <summary>
    ''' With _isReadOnly set and _closing left False, OnFormClosing hides this form and opens a
    ''' fresh RosterForm in its place.
    ''' </summary>
    Private Sub MarkSitesDirty()
        _isReadOnly = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' The close that follows the message runs OnFormClosing with the current _closing and
    ''' _isReadOnly flags.
    ''' </summary>
    Private Sub ShowInfoMessage()
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(LoadResourceString(779500)), MsgBoxStyle.OkOnly, Nothing)
        Me.Close()
    End Sub
#End Region

#Region " Form Events "
    Private Sub OnFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Dim frm As frmSelectSite
        Dim strOriginalSite As String

        ' The dropdown handlers are detached first and attached again on each path that cancels
        ' the close.
        RemoveHandler cboSort.DropDown, AddressOf OnComboDropDown
        RemoveHandler ComboBox1.DropDown, AddressOf OnComboDropDown

        ' The shared entry list is emptied before any cancel check runs, so it is cleared even
        ' when the close is later cancelled.
        If _comodFiles.Access.LoadAllSites = True Then
            App.RosterHelpers.RosterEntries = New List(Of App.RosterHelpers.RosterEntry)
        End If

        ' Only a close started by the user is stopped by a locked roster; closes from code or from
        ' Windows pass this check.
        If e.CloseReason = CloseReason.UserClosing AndAlso App.RosterHelpers.IsLocked = True Then
            e.Cancel = True
            HandleLockedRoster()
            AddHandler cboSort.DropDown, AddressOf OnComboDropDown
            AddHandler ComboBox1.DropDown, AddressOf OnComboDropDown
            Exit Sub
        End If

        ' A False result keeps the form open with its dropdown handlers attached again.
        If ConfirmSaveChanges() = False Then
            e.Cancel = True
            AddHandler cboSort.DropDown, AddressOf OnComboDropDown
            AddHandler ComboBox1.DropDown, AddressOf OnComboDropDown
            Exit Sub
        End If

        UploadLocalOptions(Me)
        e.Cancel = False

        ' Any exception from the audit call is swallowed so that it cannot stop the close.
        Try
            Send_BridaToAudit(WelroDex.Cloud.Session.modSession.Username, CStr(GetAccessUserName(_comodFiles.Access)), "", CStr(LoadResourceString(779620)), CStr(LoadResourceString(779646)), True)
        Catch ex As Exception
        End Try

        ' Without a site switch, a normal close only saves placement; a read-only close also hides
        ' this form, recomputes the colour scheme and shows a new RosterForm.
        If _closing = False Then
            If _isReadOnly = False Then
                SaveWindowPlacement()
                Exit Sub
            End If

            Me.Visible = False
            SaveWindowPlacement()
            Helpers2.SkinModule.ActiveColors = Helpers2.SkinModule.ResolveColorScheme()

            Dim frmReadOnly As New RosterForm
            frmReadOnly.Show()

            _isReadOnly = False
            Exit Sub
        End If

        strOriginalSite = App.RosterHelpers.DefaultSiteName

        'Re-get sites - there could be more than 1 now
        _sites = _comodMain.GetAccessibleSites(Me, Nothing, False, False)

        ' With zero or one accessible site there is nothing to choose, so the flag is reset and
        ' the close goes on.
        If _sites.Count <= 1 Then
            _closing = False
            Exit Sub
        End If

        'Allow user to select site
        frm = New frmSelectSite(_sites)

        ' A disposed form cannot own the dialog, so the dialog is then shown without an owner.
        If Not Me.IsDisposed Then
            frm.ShowDialog(Me)
        Else
            frm.ShowDialog()
        End If

        ' Cancelling the site dialog cancels the close and restores the handlers, leaving the
        ' current site loaded.
        If frm.retCancelled = True Then
            e.Cancel = True
            _closing = False
            frm.Dispose()
            AddHandler cboSort.DropDown, AddressOf OnComboDropDown
            AddHandler ComboBox1.DropDown, AddressOf OnComboDropDown
            Exit Sub
        End If

        ' A real index naming a site other than the main one loads that site; an index of -1 or
        ' the main site's name takes the Else path, which runs the no-main-site task and loads an
        ' empty Site with the original username.
        If frm.retIndex <> -1 AndAlso frm.retName <> _comodFiles.Access.MainSiteName Then
            SaveWindowPlacement()

            'Load Roster for new site
            If App.RosterHelpers.LoadSite(Me, True, _comodMain.Clone(_comodFiles.Access.Sites(frm.retIndex)), _comodFiles.Access.Sites(frm.retIndex).Username, False) = False Then
                ' If the chosen site fails to load, the close is cancelled and the current form
                ' stays in use.
                e.Cancel = True
                _closing = False
                frm.Dispose()
                AddHandler cboSort.DropDown, AddressOf OnComboDropDown
                AddHandler ComboBox1.DropDown, AddressOf OnComboDropDown
                Exit Sub
            End If

            strOriginalSite = _comodFiles.Access.Sites(frm.retIndex).Name
        Else
            SaveWindowPlacement()
            StartupHelpers.StartupTasks.ShowNoMainSite(Me, False, True)
            App.RosterHelpers.LoadSite(Me, False, New clAccess.Site(), CStr(GetOriginalUsername()), False)
            strOriginalSite = _comodFiles.Access.MainSiteName
        End If

        frm.Dispose()

        ' This form is only hidden here; the close still completes because e.Cancel stays False,
        ' while the new RosterForm shows the newly loaded site.
        Me.Visible = False

        Dim frmNewSite As New RosterForm
        frmNewSite.Show()

        _closing = False
    End Sub

    ''' <summary>
    ''' Refresh works by closing, so OnFormClosing decides the outcome from the flags set at that
    ''' moment.
    ''' </summary>
    Private Sub OnRefreshClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
#End Region

#Region " Functions and Subs "
    ''' <summary>
    ''' Closes the API debug windows, stores the window bounds only when _accrualsVisible is set and
    ''' the right edge is past zero, then uploads local options.
    ''' </summary>
    Private Sub SaveWindowPlacement()
        CloseDebugWindowOf(_comodMain.BridaToAPIv2_0)

        If _comodMain.gfrmDebugAPI IsNot Nothing Then
            _comodMain.gfrmDebugAPI.Close()
            _comodMain.gfrmDebugAPI = Nothing
        End If

        If _accrualsVisible = True Then
            ' Example: Left -1200 and Width 1000 give a right edge of -200, so a window dragged
            ' fully off screen to the left is not remembered.
            If Me.Left + Me.Width > 0 Then
                _comodFiles.Machine.LastRosterWindowSize = New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)
                SaveMachineSettings()
            End If
        End If

        UploadLocalOptions(Me)
    End Sub

    ' Repeats ReloadRoster of RosterForm.13.vb (line 130), the copy that is built.
#If False Then
    Public Sub ReloadRoster()
        DeleteRosterFile(Not App.RosterHelpers.IsReadOnly)
        _isLoading = True
    End Sub
#End If

    ''' <summary>
    ''' A budget change deletes the roster file, passing the negation of IsReadOnly, and flags the
    ''' form as loading.
    ''' </summary>
    Public Sub OnBudgetChanged() Handles ctlBudget.Changed
        DeleteRosterFile(Not App.RosterHelpers.IsReadOnly)
        _isLoading = True
    End Sub
#End Region

#Region " Reading Data "
    ''' <summary>
    ''' Reads the rotating roster for intWeek, dated to the current time, and shows it as a
    ''' ROTATING_ROSTER view.
    ''' </summary>
    Private Sub LoadRotatingRoster(ByVal intWeek As Integer)
        Dim rosterPopulatedSuccessfully As Boolean
        Dim selectedDate As DateTime

        rosterPopulatedSuccessfully = False
        selectedDate = Now

        ' Refresh calls stay blocked until the view is loaded, or until reading the roster
        ' fails.
        GetRosterControl().BlockCallsToRefreshMe()

        SetRosterDate(enumRosterType.ROTATING_ROSTER, selectedDate)

        ' rosterPopulatedSuccessfully goes into the read and is then passed on to LoadRosterView;
        ' a False result returns early.
        If _comodSerialise.ReadRotatingRoster(Me, _
            App.RosterHelpers.RosterDate, _
            intWeek, _
            App.RosterHelpers.CurrentStaff, _
            _comodFiles.StaffAPI, _
            _legacyBaseRoster, _
            _legacyRoster, _
            StaffRoster, _
            _currentRoster2, _
            _currentRoster, True, True, rosterPopulatedSuccessfully, True, True) = False Then

            'Failed to read roster
            DirectCast(GetFormInstance(Me), ILeaveView).UnblockCallsToRefreshMe(True)
            Exit Sub
        End If

        LoadRosterView(enumRosterType.ROTATING_ROSTER, rosterPopulatedSuccessfully, intWeek, "", True)

        DirectCast(GetFormInstance(Me), ILeaveView).UnblockCallsToRefreshMe(True)
    End Sub

    ''' <summary>
    ''' Loads a named template, or, when the name equals resource string 779682, asks for one
    ''' through CreateRosterForm and builds the roster from the choices made there.
    ''' </summary>
    Private Sub LoadTemplate(ByVal strTemplate As String)
        Dim rosterPopulatedSuccessfully As Boolean
        Dim strTemplateName As String
        Dim selectedDate As DateTime
        Dim frmCreate As RosterDialogs.CreateRosterForm
        Dim blnLoading As Boolean

        rosterPopulatedSuccessfully = False
        strTemplateName = ""
        blnLoading = False
        selectedDate = Now

        GetRosterControl().BlockCallsToRefreshMe()

        SetRosterDate(enumRosterType.TEMPLATE, selectedDate)

        ' A name other than the resource string is read directly, and this path leaves blnLoading
        ' False.
        If strTemplate <> CStr(LoadResourceString(779682)) Then
            strTemplateName = strTemplate

            If _comodSerialise.ReadTemplate(Me, _
                App.RosterHelpers.RosterDate, _
                strTemplateName, _
                App.RosterHelpers.CurrentStaff, _
                _comodFiles.StaffAPI, _
                _legacyBaseRoster, _
                _legacyRoster, _
                StaffRoster, _
                _currentRoster2, _
                _currentRoster, True, True, rosterPopulatedSuccessfully, True, True) = False Then

                'Failed to read roster
                DirectCast(GetFormInstance(Me), ILeaveView).UnblockCallsToRefreshMe(True)
                Exit Sub
            End If
        Else
            frmCreate = New RosterDialogs.CreateRosterForm(_comodMain.GetRosterFileDates(Me, App.RosterHelpers.RosterDate, App.RosterHelpers.IsLocked, False, False, False, Nothing, True, False, Nothing), App.RosterHelpers.GetTemplateNames(Me, False), True)
            frmCreate.ShowDialog(Me)

            ' If the dialog reports _proceedWithSave, no template is loaded; startup tasks are run
            ' again instead.
            If frmCreate._proceedWithSave = True Then
                frmCreate.Dispose()
                DirectCast(GetFormInstance(Me), ILeaveView).UnblockCallsToRefreshMe(True)
                RunStartupTasks()
                Exit Sub
            End If

            strTemplateName = frmCreate.TemplateName

            If _comodSerialise.ReadTemplate(Me, _
                App.RosterHelpers.RosterDate, _
                strTemplateName, _
                App.RosterHelpers.CurrentStaff, _
                _comodFiles.StaffAPI, _
                _legacyBaseRoster, _
                _legacyRoster, _
                StaffRoster, _
                _currentRoster2, _
                _currentRoster, True, True, rosterPopulatedSuccessfully, True, True) = False Then

                'Failed to read roster
                frmCreate.Dispose()
                DirectCast(GetFormInstance(Me), ILeaveView).UnblockCallsToRefreshMe(True)
                Exit Sub
            End If

            ' BuildRoster receives the dialog's reset, previous date, copy source, template choice
            ' and copy-names settings before the dialog is disposed.
            BuildRoster(App.RosterHelpers.RosterDate, frmCreate._resetNames, frmCreate.PreviousRosterDate, frmCreate.CopyFrom, frmCreate._templateRadioSelected, frmCreate.CopyNames)

            ' Resetting names, a non-empty copy source or the template radio marks the form as
            ' loading.
            If frmCreate._resetNames = True OrElse frmCreate.CopyFrom <> "" OrElse frmCreate._templateRadioSelected = True Then
                blnLoading = True
            End If

            frmCreate.Dispose()
            frmCreate = Nothing
        End If

        LoadRosterView(enumRosterType.TEMPLATE, rosterPopulatedSuccessfully, 0, strTemplateName, True)

        ' The split department fix and unblocking refresh come after the view is filled and before
        ' the startup task runs.
        FixSplitDepartment2(GetFormInstance(Me))
        DirectCast(GetFormInstance(Me), ILeaveView).UnblockCallsToRefreshMe(True)

        StartupHelpers.StartupTasks.RunStartupTask()

        ' _isLoading is set only on this successful path, after the startup task has run.
        _isLoading = blnLoading
    End Sub
#End Region

End Class
End Namespace
