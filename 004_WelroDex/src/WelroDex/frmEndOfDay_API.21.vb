' Handles navigation and site switching on the end-of-day form, which never reloads itself in
' place: each successful path sets retReloadForm, retReloadStartDate and Cancelled, then closes
' the form so its caller can reopen it for another date or site. Unsaved edits are tracked through
' mbChanged, which the notes box and grid handlers set. The day-step and site handlers read it to
' offer a save through ConfirmDay before leaving. The site combo handler runs a fixed series of
' date and settings checks before loading submitted data for the new site.
Imports ObsaTo
Imports WelroDex.Cloud.Session
Imports WelroDex.Cloud.Session.modSession

Namespace WelroDex
Partial Public Class frmEndOfDay_API
    Inherits Form

    ''' <summary>
    ''' Moves one day back, but only after the locked-day rule and the unsaved-changes prompt have
    ''' both been passed.
    ''' </summary>
    Private Sub OnPreviousDayClicked(sender As Object, e As EventArgs)
        ' When this permission check passes and the user is not an admin, a locked target day
        ' blocks navigation and the form stays open.
        If IsPermissionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) Then
            If Not IsAdminUser(_comodFiles.Access) Then
                If CType(GetDayFromList(mTimesheetAPIv2_0.Days, _selectedDate.AddDays(miDayIndexBase14 - 1)), Core.Timesheet.Day).IsLocked Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectByIndex(625340)), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            End If
        End If

        ' The save prompt is skipped entirely once the form's data is already processed, so
        ' changes made at that point are left unsaved.
        If Not AlreadyProcessed Then
            'Check that the selected data has changes that need to be saved
            If mbChanged Then
                If ShowMessageBox(Me, GetObjectByIndex(625482), GetObjectByIndex(625590), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    ' Answering No leaves the changes unsaved and still navigates; a failed save
                    ' cancels navigation and keeps the form open.
                    If Not ConfirmDay(False, RosterSerialisation.RosterBridge.IsSupported(modSession.Username), Nothing, Nothing) Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        'Anything else should reload the form
        retReloadForm = True
        ' The caller reopens the form starting at this date, one day before the current selection.
        retReloadStartDate = _selectedDate.AddDays(-1)
        Cancelled = False
        CloseForm(Me)
    End Sub

    ''' <summary>
    ''' Mirrors OnPreviousDayClicked, but steps forward one day and checks the lock on the day at
    ''' the index plus one.
    ''' </summary>
    Private Sub OnNextDayClicked(sender As Object, e As EventArgs)
        If _comodFiles.Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) Then
            If Not _comodFiles.Access.IsAdmin() Then
                If CType(GetDayFromList(mTimesheetAPIv2_0.Days, _selectedDate.AddDays(miDayIndexBase14 + 1)), Core.Timesheet.Day).IsLocked Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectByIndex(625340)), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If
            End If
        End If

        If Not AlreadyProcessed Then
            'Check that the selected data has changes that need to be saved
            If mbChanged Then
                If ShowMessageBox(Me, GetObjectByIndex(625482), GetObjectByIndex(625590), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    If Not ConfirmDay(False, RosterSerialisation.RosterBridge.IsSupported(modSession.Username), Nothing, Nothing) Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        'Anything else should reload the form
        retReloadForm = True
        retReloadStartDate = _selectedDate.AddDays(1)
        Cancelled = False
        CloseForm(Me)
    End Sub

    ''' <summary>
    ''' Any edit to the notes counts as a change that needs saving, even if the text is typed back
    ''' to its old value.
    ''' </summary>
    Private Sub MarkChanged(sender As Object, e As EventArgs) Handles txtNotes.TextChanged
        mbChanged = True
    End Sub

    ''' <summary>
    ''' A grid edit marks the form changed and recalculates the wage-to-sales percentage straight
    ''' away, so that figure stays in step with the cell values.
    ''' </summary>
    Private Sub OnGridCellChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        mbChanged = True

        CalcWageSalesPcnt()
    End Sub

    ''' <summary>
    ''' Switches the form to the site picked in the combo. Each check that refuses the switch puts
    ''' the combo back on the default site and keeps the form open.
    ''' </summary>
    Private Sub OnComboSelectionChanged(sender As Object, e As EventArgs)
        Dim CmbSender As ComboBox = DirectCast(sender, ComboBox)
        Dim sSite As String
        Dim bEndOfDayByDept As Boolean

        sSite = App.RosterHelpers.DefaultSiteName
        If _access Is Nothing Then
            _access = CType(CloneAccess(_comodFiles.Access), clAccess)
        End If
        bEndOfDayByDept = _comodFiles.GarviDex.EndOfDayByDepartment

        'Check that the selected data has changes that need to be saved
        If mbChanged Then
            ' Here ConfirmDay is passed Not DayIsConfirmed, unlike the day-step handlers, which
            ' pass False.
            If MessageBox.modMessageBox.Show(Me, CStr(GetObjectByIndex(625482)), CStr(GetObjectByIndex(625590)), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                If Not ConfirmDay(Not DayIsConfirmed, False, Nothing, Nothing) Then
                    Exit Sub
                End If
            End If
        End If

        ' Access is applied for the newly chosen site before any date check, so a refused switch
        ' must reapply access for the default site.
        CanAccessForm(Me, CStr(CmbSender.SelectedItem), _access)
        RunPendingUpdate()

        ' Each refusal detaches this handler before resetting the combo. Otherwise the
        ' programmatic selection would raise SelectedIndexChanged and re-enter this method.
        If IsDateBeforeLimit(mtTimesheetStartDate.AddDays(miDayIndexBase14)) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(625618), MsgBoxStyle.OkOnly, Nothing)
            RemoveSelectedIndexChangedHandler(ComboBox1, New EventHandler(AddressOf OnComboSelectionChanged))
            ComboBox1.SelectedItem = sSite
            App.RosterHelpers.CheckUserSiteAccess(Me, sSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf OnComboSelectionChanged
            Exit Sub
        End If

        ' This refuses days that lie past the end of the editable window that begins at the first
        ' unsubmitted timesheet date.
        If IsInEditableWindow(mtTimesheetStartDate.AddDays(miDayIndexBase14)) Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectByIndex(625816)), MsgBoxStyle.OkOnly, Nothing)
            RemoveSelectedIndexChangedHandler(ComboBox1, New EventHandler(AddressOf OnComboSelectionChanged))
            SetSelectedComboItem(ComboBox1, sSite)
            CanAccessForm(Me, sSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf OnComboSelectionChanged
            Exit Sub
        End If

        If _comodFiles.GarviDex.EndOfDayByDepartment OrElse bEndOfDayByDept Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectByIndex(626018)), MsgBoxStyle.OkOnly, Nothing)
            RemoveSelectedIndexChangedHandler(ComboBox1, New EventHandler(AddressOf OnComboSelectionChanged))
            ComboBox1.SelectedItem = sSite
            CanAccessForm(Me, sSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, New EventHandler(AddressOf OnComboSelectionChanged)
            Exit Sub
        End If

        ' A submitting method of 0 blocks switching sites from this form.
        If _comodFiles.LocOpts.Time.Submitting.Method = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectByIndex(626178)), MsgBoxStyle.OkOnly, Nothing)
            RemoveSelectedIndexChangedHandler(ComboBox1, New EventHandler(AddressOf OnComboSelectionChanged))
            SetSelectedComboItem(ComboBox1, sSite)
            CanAccessForm(Me, sSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf OnComboSelectionChanged
            Exit Sub
        End If

        ' Only a successful read of the submitted timesheet for the new site reloads the form on
        ' the same selected date. The roster view is refreshed after the form closes.
        If _comodSerialise.ReadSubmitted(Me, modSession.Username, mtTimesheetStartDate, App.RosterHelpers.CurrentStaff, _secondaryTimesheet, mTimesheetAPIv2_0, Nothing, False, True, False) Then
            'Reload the form
            retReloadForm = True
            retReloadStartDate = _selectedDate
            Cancelled = False
            CloseForm(Me)
            RefreshRosterView()
        Else
            ' A failed read restores the default site in the same way as the earlier refusals.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(626324), MsgBoxStyle.OkOnly, Nothing)
            RemoveSelectedIndexChangedHandler(ComboBox1, New EventHandler(AddressOf OnComboSelectionChanged))
            SetSelectedComboItem(ComboBox1, sSite)
            App.RosterHelpers.CheckUserSiteAccess(Me, sSite, _access)
            AddHandler ComboBox1.SelectedIndexChanged, AddressOf OnComboSelectionChanged
        End If
    End Sub

    ''' <summary>
    ''' This returns True only for dates strictly earlier than the first unsubmitted timesheet date;
    ''' that date itself is allowed.
    ''' </summary>
    Private Function IsDateBeforeLimit(tDate As Date) As Boolean
        Dim tFirstUnsubmitted As Date

        tFirstUnsubmitted = CDate(ClockOn.Rules.ClockOnHelpers.GetFirstUnsubmittedTimesheetDate(Me, False))
        If tDate < tFirstUnsubmitted Then
            IsDateBeforeLimit = True
        Else
            IsDateBeforeLimit = False
        End If
    End Function

    ''' <summary>
    ''' This returns True when the date lies beyond the editable span. The span starts at the first
    ''' unsubmitted date and runs 13 more days for fortnightly sheets and 6 for weekly ones. For
    ''' example, if the first unsubmitted day is D, a weekly sheet accepts days up to D+6, and D+7
    ''' returns True.
    ''' </summary>
    Private Function IsInEditableWindow(tDate As Date) As Boolean
        Dim tFirstUnsubmitted As Date

        tFirstUnsubmitted = CDate(ClockOn.Rules.ClockOnHelpers.GetFirstUnsubmittedTimesheetDate(Me, False))
        If CompareDates(tDate, tFirstUnsubmitted.AddDays(If(IsFortnightlyTimesheet(_comodFiles.GarviDex, mtTimesheetStartDate, mtTimesheetEndDate), 13, 6))) > 0 Then
            IsInEditableWindow = True
        Else
            IsInEditableWindow = False
        End If
    End Function

    ''' <summary>
    ''' The form closes only if ConfirmDay succeeds. It leaves retReloadForm untouched, so no reload
    ''' is requested from here.
    ''' </summary>
    Private Sub OnConfirmDayClicked(sender As Object, e As EventArgs)
        If Not ConfirmDay(True, RosterSerialisation.RosterBridge.IsSupported(modSession.Username), Nothing, Nothing) Then
            Exit Sub
        End If

        Cancelled = False
        CloseForm(Me)
    End Sub

    ''' <summary>
    ''' This widens the drop-down list to fit its longest item, and the list never becomes narrower
    ''' than its current DropDownWidth.
    ''' </summary>
    Private Sub AdjustDropDownWidth(sender As Object, e As EventArgs)
        Dim senderComboBox = DirectCast(sender, ComboBox)
        Dim width As Integer = senderComboBox.DropDownWidth
        Using g As Graphics = senderComboBox.CreateGraphics()
            Dim font As Font = senderComboBox.Font
            ' Room for a scroll bar is added only when the items exceed MaxDropDownItems, because
            ' only then does the list scroll.
            Dim vertScrollBarWidth As Integer =
                If(senderComboBox.Items.Count > senderComboBox.MaxDropDownItems, GetVerticalScrollBarWidth(), 0)
            For Each s As Object In DirectCast(sender, ComboBox).Items
                Dim sText As String = senderComboBox.GetItemText(s)
                Dim textSize As SizeF = MeasureTextSize(g, sText, font)
                ' Adds 15 pixels of padding. For example, a 120-pixel text with 20 items, a
                ' MaxDropDownItems of 8 and a 17-pixel scroll bar needs a width of 152.
                Dim newWidth As Integer = CInt(textSize.Width + 15) + vertScrollBarWidth
                If width < newWidth Then
                    width = newWidth
                End If
            Next
        End Using
        senderComboBox.DropDownWidth = width
    End Sub

    ''' <summary>
    ''' This moves vscMain only while a capture is in progress; otherwise its position is left
    ''' unchanged.
    ''' </summary>
    Private Sub LayoutScrollBar()
        Dim iLeft As Integer

        iLeft = 0
        If AppSettings.ControlHelpers.CaptureInProgress Then
            ' This right-aligns the scroll bar inside the shift control parent by subtracting the
            ' scroll bar's width from the parent's width.
            iLeft = GetControlWidth2(GetShiftControlParent()) - GetControlWidth2(GetMainScrollBar(Me))
            ' The width argument of 0 has no effect, because the BoundsSpecified flags cover only
            ' X, Y and Height. The height fills the parent below TopMargin.
            vscMain.SetBounds(iLeft, TopMargin, 0, GetControlHeight2(GetShiftControlParent()) - TopMargin, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Height)
        End If
    End Sub

End Class
End Namespace
