' Handles the timesheet form's button and list events: finalising every day at once, toggling
' manual columns, reloading rows, confirming a day when the selection moves, showing and enabling
' undo/redo, and opening the travel log book. Several handlers run under a waiting overlay and,
' when the form is editable, save the submitted timesheet before rebuilding the submit grid from
' collated rows. Day confirmation goes through _timesheetSource.TryConfirmDay with the original
' and current timesheets, and a False result ends the handler. CompareRows orders collated rows by
' staff display name.
Imports DataAccess
Imports C1.Win.C1Command
Imports System.ServiceModel
Imports ObsaTo.BridaToAPI
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem
Imports WelroDex.AwardUtilsv2_0.modAPIAwardCollatedRowv2_0
Imports WelroDex.AwardUtilsv2_0.modAPITimesheet_Allowancev2_0

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form

    Implements _comodMain.iSubmitTimesheetForm


#Region "New Form Events"

    Private Sub OnFinaliseAllClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles nlbFinaliseAll.Click
        ' Any answer but Yes leaves without change; the prompt text depends on whether the default
        ' pay method is by clock times.
        If ShowMessageWithButtons(Me, LookupByIndex(987404) & If(_comodFiles.SiteSettings.TCP.DefaultPays.DefaultMethod = modEnums.enmDefaultMethod.PAY_BY_CLOCK_TIMES, LookupByIndex(37760), Global.StringTable.StringTable.GetMessageText(987656)), LookupByIndex(143256), System.Windows.Forms.MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        ' The Using block keeps the overlay up for the whole loop and removes it even when a day
        ' fails and the Sub exits early.
        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)

            Dim salesShown As Boolean = False
            Dim lastDay As Integer

            ' A fortnightly timesheet covers day indexes 0 to 13 (14 days); otherwise 0 to 6 (7
            ' days).
            If LoadFortnightlyTimesheet(_comodFiles.GarviDex, StartDate, EndDate) Then
                lastDay = 13
            Else
                lastDay = 6
            End If

            For dayIndex As Integer = 0 To lastDay
                ' Days already confirmed are skipped, so running this again only touches the
                ' remaining ones.
                If Not _timesheetSource.IsDayConfirmed(dayIndex) Then
                    OpenTimesheetForm(dayIndex, _includeAdjustments, True, salesShown)

                    ' If one day fails to confirm, the loop stops there: earlier days stay
                    ' finalised, the selected day is not reopened and nlbFinaliseAll stays
                    ' visible.
                    If Not _timesheetSource.TryConfirmDay(False, RosterSerialisation.RosterBridge.IsSupported(Cloud.Session.modSession.Username), _originalTimesheet, _timesheet) Then
                        Exit Sub
                    End If

                    If Not IsValidTextInput(Cloud.Session.modSession.Username) Then
                        _timesheetSource.Changed = False
                    End If

                    ApplyReadOnlyState(_timesheetSource, True, LookupByIndex(983172))
                    ApplyRowAction(scrDays, dayIndex, ClientControls.ButtonListPanel.ButtonRole.Finalised)
                    SetButtonText(nlbFinalise, LookupByIndex(982756))
                    ' Enabled when IsActionAllowed returns False for the deny-review permission,
                    ' or when the user is an admin.
                    SetEnabled(nlbFinalise, Not IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) OrElse _comodFiles.Access.IsAdmin())

                    ' Once any day reports that sales were shown, later days are opened with
                    ' salesShown True.
                    If _timesheetSource.mbSalesAlreadyShown Then
                        salesShown = True
                    End If
                End If
            Next

            ' After the loop the form returns to the day selected in scrDays, and Changed is
            ' cleared so this reload is not treated as an edit.
            OpenTimesheetForm(scrDays.SelectedIndex, _includeAdjustments, False, False)
            _timesheetSource.Changed = False

        End Using

        SetControlVisible(nlbFinaliseAll, False)
    End Sub

    Private Sub OnHideManualColsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
            ' Saving first keeps unsaved edits from being lost when the grid is rebuilt below;
            ' read-only forms skip the save.
            If Not _isReadOnly Then
                SaveSubmittedTimesheet(False, True)
                IsModified = False
            End If

            ' The option is written to local options so it persists beyond this form.
            _comodFiles.LocOpts.Time.HideManualCols = nckHideManualCols.Checked
            WriteLocalOptions(Me)

            BuildSubmitGrid(GetCollatedTimesheetRows(_timesheet), False)
        End Using
    End Sub

    Private Sub OnReloadRowsPrompted(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbtLoadTravel.Click
        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
            If Not _isReadOnly Then
                SaveSubmittedTimesheet(False, True)
                IsModified = False
            End If

            ' The save above has already run, so answering No still leaves the timesheet saved but
            ' keeps the current rows.
            If _timesheet.AllowancesSavedAtLeastOnce Then
                If ShowMessageWithButtons(Me, LookupByIndex(987814), LookupByIndex(988080), System.Windows.Forms.MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then
                    Exit Sub
                End If
            End If

            ' The second argument is True only on an editable form, unlike the option toggle,
            ' which always passes False.
            BuildSubmitGrid(GetCollatedTimesheetRows(_timesheet), Not _isReadOnly)
        End Using
    End Sub

    Private Sub OnDaysSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
            ' Read before TryConfirmDay, so the row is marked Confirmed only the first time a day
            ' becomes confirmed.
            Dim wasNotConfirmed As Boolean = Not _timesheetSource.IsDayConfirmed(scrDays.SelectedIndex)

            If Not _timesheetSource.TryConfirmDay(True, IsValidTextInput(Cloud.Session.modSession.Username), _originalTimesheet, _timesheet) Then
                Exit Sub
            End If

            _timesheetSource.Changed = False

            If wasNotConfirmed Then
                ApplyRowAction(scrDays, scrDays.SelectedIndex, ClientControls.ButtonListPanel.ButtonRole.Confirmed)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Read-only forms hide both buttons outright; otherwise they are hidden when there is no
    ''' source or CanEditDay is True, and shown by the modify permission or admin rights.
    ''' </summary>
    Private Sub UpdateButtonStates()
        If _isReadOnly Then
            nbtUndo.Visible = False
            nbtRedo.Visible = False
            Exit Sub
        End If

        If _timesheetSource Is Nothing Then
            SetControlVisible(nbtUndo, False)
            SetControlVisible(nbtRedo, False)
        ElseIf CanEditDay(_timesheetSource, GetEditorCount(_timesheetSource)) Then
            SetControlVisible(nbtUndo, False)
            SetControlVisible(nbtRedo, False)
        Else
            SetControlVisible(nbtUndo, Not IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_MODIFY_END_OF_DAY) OrElse CheckIsAdmin(_comodFiles.Access))
            SetControlVisible(nbtRedo, Not IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_MODIFY_END_OF_DAY) OrElse CheckIsAdmin(_comodFiles.Access))
        End If
    End Sub

    Private Sub SetUndoRedoState() Implements _comodMain.iSubmitTimesheetForm.SetUndoRedoState
        ' Undo needs a cache position above 1, so position 1 has nothing to step back to; Redo
        ' needs position below length, for example position 3 of 5.
        SetEnabled(nbtUndo, _comodMain.rstUndoRedo.CachePosition > 1 AndAlso _timesheetSource IsNot Nothing AndAlso Not CanEditDay(_timesheetSource, _timesheetSource.GetDayIndexBase()))

        nbtRedo.Enabled = _comodMain.rstUndoRedo.CachePosition < _comodMain.rstUndoRedo.CacheLength AndAlso _timesheetSource IsNot Nothing AndAlso Not _timesheetSource.IsDayConfirmed(GetEditorCount(_timesheetSource))
    End Sub

    ''' <summary>
    ''' Delegates to RedoEndOfDay; with no timesheet source nothing happens.
    ''' </summary>
    Private Sub OnSavePressed(ByVal sender As Object, ByVal e As System.EventArgs)
        If _timesheetSource IsNot Nothing Then
            RedoEndOfDay(_timesheetSource)
        End If
    End Sub

    ''' <summary>
    ''' Delegates to UndoEndOfDay, again only when a timesheet source exists.
    ''' </summary>
    Private Sub OnClearPendingClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If _timesheetSource IsNot Nothing Then
            UndoEndOfDay(_timesheetSource)
        End If
    End Sub

    Private Sub OnOpenTravelLogBook(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The dialog is modal and disposed when closed; it covers the timesheet's own start and
        ' end dates.
        Using travelForm As New frmNewLookEditTravelLogBook()
            LoadTravelLogBook(travelForm, _timesheet.StartDate, _timesheet.EndDate, _comodFiles.StaffAPI)
            travelForm.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region "DailySummary"

    ''' <summary>
    ''' Looks up each row's staff in StaffItems first, then in _timesheet.Staff; staff found in
    ''' neither get a new empty StaffListItem. Name order follows ShowSurnameLast.
    ''' </summary>
    Private Function CompareRows(ByVal x As CollatedTimesheetRow, ByVal y As CollatedTimesheetRow) As Integer

        Dim FirstStaff As String = LookupByIndex(16318) & x.StaffCode

        Dim objStaffA As ObsaTo.Core.StaffListItem
        Dim intStaffIndexForFirstName As Integer
        objStaffA = New ObsaTo.Core.StaffListItem

        If StaffItems.ContainsKey(x.StaffCode) Then
            objStaffA = StaffItems(x.StaffCode)
        Else
            intStaffIndexForFirstName = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_timesheet.Staff, x.StaffCode, True)
            If intStaffIndexForFirstName <> -1 Then
                objStaffA = _timesheet.Staff(intStaffIndexForFirstName)
            End If
        End If

        FirstStaff = FullName(Cloud.Session.modSession.Username, objStaffA, Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False)

        Dim SecondStaff As String
        'we identify the staff based on the SECOND (y) Collatedrow and fetch its name 
        SecondStaff = LookupByIndex(16318) & y.StaffCode

        Dim objStaffB As ObsaTo.Core.StaffListItem
        Dim intStaffIndexForFirstNameB As Integer
        objStaffB = New ObsaTo.Core.StaffListItem

        If StaffItems.ContainsKey(y.StaffCode) Then
            objStaffB = StaffItems(y.StaffCode)
        Else
            intStaffIndexForFirstNameB = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_timesheet.Staff, y.StaffCode, True)
            If intStaffIndexForFirstNameB <> -1 Then
                objStaffB = _timesheet.Staff(intStaffIndexForFirstNameB)
            End If
        End If

        SecondStaff = FullName(Cloud.Session.modSession.Username, objStaffB, Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False)

        ' Negative when x's name sorts first, for example "Adams" against "Brown", so x goes
        ' before y.
        Return String.Compare(FirstStaff, SecondStaff)

    End Function
#End Region


End Class
End Namespace
