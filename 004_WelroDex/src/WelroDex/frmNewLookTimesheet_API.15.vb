' Drives a timesheet editing form: it saves pending edits before the view is reloaded, printed,
' regrouped or left, colours a day selector by editability, and enables the finalise and save
' buttons by confirmation state and user permissions. Clicking a row header in the submit grid
' opens a calendar for that staff member. The handlers share _isReadOnly, IsModified, _timesheet
' and _timesheetSource. Several handlers call SaveSubmittedTimesheet(False, True) inside a
' WaitingOverlay before rebuilding anything, so the rebuilt views are built from the saved
' timesheet rather than from stale data.
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, INewLookTimesheet


    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dayIndex As Integer

        ' Saving happens before the day list and form are reopened, so the reloaded view includes
        ' any unsaved edits. IsModified is cleared only on this editable path.
        If Not _isReadOnly Then
            Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
                If Not _isReadOnly Then
                    SaveSubmittedTimesheet(False, True)
                End If
                IsModified = False
            End Using
        End If

        ' The selected day is read before reopening so that the same day stays selected after the
        ' reload.
        dayIndex = GetSelectedIndex(Me.scrDays)
        OpenTimesheetForm(dayIndex, _includeAdjustments, False, False)
        PopulateDayList()

        ' Leaves only the main panel visible; the pre-submit panel and the submit grid are hidden.
        SetControlVisible(GetMainPanel(Me), True)
        SetControlVisible(GetPreSubmitPanel(Me), False)
        SetControlVisible(GetSubmitGrid(Me), False)

        NotifyParentForm(True, False)
        RefreshDepartments(False, False)

    End Sub

    ''' <summary>
    ''' Saves first when editable, then converts the in-memory timesheet into print data twice
    ''' before opening a modal print options dialog.
    ''' </summary>
    Private Sub PrintSubmittedTimesheet(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dataForm As clPrintData
        Dim pdata As clPrintData
        Dim sData As clPrintData
        Dim summaryData As clPrintData
        Dim submittedTS As clSubmitted
        Dim sHeading As String
        Dim rows As clSubmitted.clRows = Nothing

        If Not _isReadOnly Then
            SaveSubmittedTimesheet(False, True)
        End If

        ' rows starts as Nothing and is passed to the converter, which receives the timesheet
        ' starting at StartDate.
        submittedTS = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(Me.StartDate, Me._timesheet, False, rows)

        If Not _isReadOnly Then
            ' Future rates are applied only on an editable timesheet, after conversion and before
            ' the printable data is built from the converted timesheet.
            Call PayrollExport.PayrollExporter.ApplyFutureRates(Me, Me.StartDate, Me.PrimaryPayDetails, Me.SecondaryPayDetails)
        End If

        ' This conversion passes False as the fifth argument and the pay-group summary setting as
        ' the last one. The boolean built from PayrollFormat is True only for the five listed
        ' formats.
        pdata = modConvertToPrintableData.ConvertSubmittedTimesheetData(Me, App.RosterHelpers.CurrentStaff, Me.StartDate,
                                                                        submittedTS,
                                                                        False,
                                                                       True,
                                                                       False,
                                                                       _comodFiles.LocOpts.Time.Submitting.ShowDollarsIntimesheet,
                                                                       (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK _
                                                                       OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV _
                                                                       OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS _
                                                                       OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML _
                                                                       OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML_DEPARTMENTS),
                                                                       _comodFiles.LocOpts.ShowSurnameLast,
                                                                       _comodFiles.GarviDex.Sites(0).FullSiteName,
                                                                       _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), True, True, True, True, False, _comodFiles.GlobalSettings.HrsAndCodesOnTSSummary, False, _comodFiles.GlobalSettings.PayGroupOnTSSummary)

        ' This second conversion differs only in passing True as the fifth argument and False as
        ' the last one. The result becomes the dialog's form data.
        dataForm = modConvertToPrintableData.ConvertSubmittedTimesheetData(Me, App.RosterHelpers.CurrentStaff, Me.StartDate,
                                                                        submittedTS,
                                                                        True,
                                                                       True,
                                                                       False,
                                                                       _comodFiles.LocOpts.Time.Submitting.ShowDollarsIntimesheet,
                                                                       (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK _
                                                                       OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV _
                                                                       OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS _
                                                                       OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML _
                                                                       OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XML_DEPARTMENTS),
                                                                       _comodFiles.LocOpts.ShowSurnameLast,
                                                                       _comodFiles.GarviDex.Sites(0).FullSiteName,
                                                                       _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS), True, True, True, True, False, _comodFiles.GlobalSettings.HrsAndCodesOnTSSummary, False, False)

        sData = New clPrintData
        summaryData = New clPrintData

        ' The heading is a string-table text joined to StartDate, which is formatted with a
        ' pattern that also comes from the string table.
        sHeading = CStr(ConcatTwoStrings(LookupByIndex(170306), FormatValue(Me.StartDate, LookupByIndex(226916))))

        _comodMain.RosterPrintData(submittedTS, Me.StartDate, App.RosterHelpers.CurrentStaff, Me._payGroup, dataForm, pdata)

        Dim PrintForm As New DataLibrary.PrintOptionsForm(StringTable.StringTable.GetMessageText(987228), CStr(LookupByIndex(225988)), sHeading, pdata, New ObsaTo.Core.CustomisedAward(), True, False, StringTable.StringTable.GetMessageText(224146), dataForm, sData, False, "", True, False, False, summaryData, "", False)
        ' The department print handler is attached only while the modal dialog is open. It is
        ' removed afterwards so that the dialog keeps no reference back to it before disposal.
        ShowToolbarAction(PrintForm, New DepartmentPrinting.PrintOptionsForm.PrintRequestedHandler(AddressOf _comodMain.RosterPrintDepartments))
        Call ShowDialogWithOwner(PrintForm, Me)
        HideToolbarAction(PrintForm, New DepartmentPrinting.PrintOptionsForm.PrintRequestedHandler(AddressOf _comodMain.RosterPrintDepartments))
        PrintForm.Dispose()

    End Sub

    ''' <summary>
    ''' Shows the date of the selected day as StartDate plus the day index. For example, index 2
    ''' gives the start date plus two days.
    ''' </summary>
    Private Sub UpdateDateLabel()
        DirectCast(GetNewLabel1(Me), Label).Text = CStr(ConcatTwoStrings(StringTable.StringTable.GetMessageText(987250), FormatValue(Me.StartDate.AddDays(Me.scrDays.SelectedIndex), StringTable.StringTable.GetMessageText(219136))))
    End Sub

    Private Sub RefreshDateLabel()
        UpdateDateLabel()
    End Sub

    ''' <summary>
    ''' Colours each day button. A fortnightly period covers indexes 0 to 13, and any other period
    ''' covers 0 to 6. An editable day is highlighted. Otherwise, a valid column is normal and
    ''' anything else is inactive, so editability takes priority.
    ''' </summary>
    Private Sub PopulateDayList()

        Dim lastDay As Integer
        Dim dayNo As Integer

        If _comodMain.FortnightlyTimesheetFromDates(_comodFiles.GarviDex, Me.StartDate, Me.EndDate) Then
            lastDay = 13
        Else
            lastDay = 6
        End If

        For dayNo = 0 To lastDay
            If CanEditDay(_timesheetSource, dayNo) Then
                Me.scrDays.SetItemRole(dayNo, ClientControls.ButtonListPanel.ButtonRole.Highlighted)
            ElseIf IsColumnValid(_timesheetSource, dayNo) Then
                Me.scrDays.SetItemRole(dayNo, ClientControls.ButtonListPanel.ButtonRole.Normal)
            Else
                Me.scrDays.SetItemRole(dayNo, ClientControls.ButtonListPanel.ButtonRole.Inactive)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets editing and button state for the current day in three cases: read-only form, confirmed
    ''' day, or unconfirmed day.
    ''' </summary>
    Private Sub UpdateFinaliseState()

        ' On a read-only form the source is locked and save is disabled. The finalise button is
        ' left unchanged on this path.
        If _isReadOnly Then
            _timesheetSource.SetReadOnly(True, CStr(LookupByIndex(865946)))
            SetEnabled(GetNbtSave(Me), False)
            Exit Sub
        End If

        ' On a confirmed day the grid is locked and the finalise button is relabelled. Finalise
        ' stays enabled unless review is denied, but admins may always review. Save is disabled.
        If _timesheetSource.IsDayConfirmed(_timesheetSource.GetDayIndexBase()) Then
            ApplyReadOnlyState(_timesheetSource, True, LookupByIndex(983172))
            SetButtonText(GetNlbFinalise(Me), LookupByIndex(982756))
            Me.nlbFinalise.Enabled = Not _comodFiles.Access.Allowed(enumUserPerm.DENY_REVIEW_CONFIRMED_END_OF_DAY) OrElse CheckIsAdmin(_comodFiles.Access)
            SetEnabled(GetNbtSave(Me), False)
        Else
            ' On an unconfirmed day, finalise needs the complete permission. Save is allowed for
            ' system engineers, for admins, or for anyone not denied modification.
            ApplyReadOnlyState(_timesheetSource, False, "")
            DirectCast(GetNlbFinalise(Me), ButtonBase).Text = StringTable.StringTable.GetMessageText(980948)
            Me.nlbFinalise.Enabled = _comodFiles.Access.Allowed(enumUserPerm.COMPLETE_END_OF_DAY)
            SetEnabled(GetNbtSave(Me), CheckSystemEngineer(_comodFiles.Access) OrElse CheckIsAdmin(_comodFiles.Access) OrElse Not _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_END_OF_DAY))
        End If

    End Sub

    ''' <summary>
    ''' Opens a staff calendar for a clicked row header. The staff key is read from the header
    ''' cell's tag.
    ''' </summary>
    Private Sub OnRowCellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim colHeading As String

        Dim staff As clStaff
        Dim index As Integer

        Dim submittedTSData As clSubmitted
        Dim rows As clSubmitted.clRows = Nothing

        ' Only row header cells react: column -1 with a non-negative row index.
        If e.ColumnIndex <> -1 OrElse GetCellEventRowIndex(e) < 0 Then Exit Sub

        colHeading = CStr(ToStringValue(GetCellTag(GetRowHeaderCell(DirectCast(GetSubmitGrid(Me), DataGridView).Rows(GetCellEventRowIndex(e))))))

        submittedTSData = TimesheetUtilsv2_0.modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(GetTimesheetStartDate(Me._timesheet), Me._timesheet, False, rows)

        ' The submitted timesheet's staff list is used when it has entries; otherwise the current
        ' roster staff are used. Either list is cloned, so the Add below does not alter the source
        ' list.
        If submittedTSData.Staff IsNot Nothing AndAlso CountStaffEntries(submittedTSData.Staff) <> 0 Then
            staff = _comodMain.Clone(Of clStaff)(submittedTSData.Staff)
        Else
            staff = _comodMain.Clone(Of clStaff)(App.RosterHelpers.CurrentStaff)
        End If

        index = staff.IndexOf(colHeading, True)

        ' If the heading is not in the cloned list, it is looked up in the current staff and
        ' appended. If it is in neither, a message is shown and no calendar opens.
        If index = -1 Then

            index = App.RosterHelpers.CurrentStaff.IndexOf(colHeading, True)

            If index = -1 Then
                Call MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(987286), MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            staff.Add(App.RosterHelpers.CurrentStaff(index))

        End If

        Call Me.ShowDialogWithOwner(New frmNewLookViewTimesheetCal(staff, submittedTSData, False, _comodFiles.AppCredentials.Username, _comodFiles.LocOpts.ShowSurnameLast, colHeading, True), Me)

    End Sub

    ''' <summary>
    ''' Shows a hand cursor over row headers with a valid row, matching the clickable cells handled
    ''' in OnRowCellClick. Every other cell gets the default cursor.
    ''' </summary>
    Private Sub OnCellContextMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        If GetCellMouseColumnIndex(e) = -1 And e.RowIndex >= 0 Then
            Me.SetControlCursor(Me.ngrSubmit, Me.GetHandCursor())
        Else
            Me.SetControlCursor(Me.ngrSubmit, Me.GetDefaultCursor())
        End If

    End Sub

    ''' <summary>
    ''' The direct cast requires the form to be hosted by an frmNewLookMain; any other parent type
    ''' throws.
    ''' </summary>
    Private Sub NotifyParentForm(ByVal showBar As Boolean, ByVal forceRefresh As Boolean)
        ShowOptionsBar(DirectCast(Me.ParentForm, frmNewLookMain), showBar, forceRefresh)
    End Sub

    ''' <summary>
    ''' Does nothing unless departments are in use and at least one exists.
    ''' </summary>
    Private Sub RefreshDepartments(ByVal applyMultiDepts As Boolean, ByVal reload As Boolean)

        Dim mainForm As frmNewLookMain

        If _comodFiles.Depts.Use AndAlso _comodFiles.Depts.Items.Count > 0 Then

            mainForm = CType(GetParentForm(Me), frmNewLookMain)

            ' With applyMultiDepts, the main form option is set to the inverse of the roster
            ' MultiDepts setting and its text is selected. Without it, the option is set to False.
            If applyMultiDepts Then
                SetMainFormOption(mainForm, reload, Not _comodFiles.GlobalSettings.Roster.MultiDepts)
                SelectAllText(mainForm)
            Else
                SetMainFormOption(mainForm, reload, False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' On exit, pending edits are saved only when the form is editable, and IsModified is then
    ''' cleared.
    ''' </summary>
    Private Sub OnFormExit(ByVal sender As Object, ByVal e As System.EventArgs)

        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)
            If Not _isReadOnly Then
                SaveSubmittedTimesheet(False, True)
                IsModified = False
            End If
        End Using

    End Sub

    Private Sub OnCellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim rowIndex As Integer
        Dim colIndex As Integer

        rowIndex = GetCellEventRowIndex(e)
        colIndex = GetCellEventColumnIndex(e)

        ' Any press on a data cell marks the form modified, even when no value is then changed.
        ' Header presses, which have index -1, do not.
        If rowIndex >= 0 AndAlso colIndex >= 0 Then
            IsModified = True
        End If

    End Sub

    ''' <summary>
    ''' Saves first so that the grid rebuilt from _timesheet includes current edits. The checkbox
    ''' state is then stored in the local options and written out before the grid is rebuilt from
    ''' the collated rows.
    ''' </summary>
    Private Sub OnHideEmptyRowsToggled(ByVal sender As Object, ByVal e As System.EventArgs)

        Using New AppSettings.ControlHelpers.WaitingOverlay(Me)

            If Not _isReadOnly Then
                SaveSubmittedTimesheet(False, True)
                IsModified = False
            End If

            _comodFiles.LocOpts.Time.HideEmptyRows = IsCheckBoxChecked(Me.nckHideEmptyRows)
            WriteLocalOptions(Me)
            BuildSubmitGrid(AwardUtilsv2_0.modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRows(Me._timesheet), False)

        End Using

    End Sub

    ''' <summary>
    ''' Both arguments are cast directly, so a control that is not a Control, or a cursor that is
    ''' not a Cursor, throws InvalidCastException.
    ''' </summary>
    Friend Shared Sub SetControlCursor(ByVal control As Object, ByVal cursor As Object)
        DirectCast(control, Control).Cursor = DirectCast(cursor, Cursor)
    End Sub

    Friend Shared Function GetHandCursor() As Cursor
        Return Global.AppSettings.ControlHelpers.GetHandCursor()
    End Function

    Friend Shared Function GetDefaultCursor() As Cursor
        Return Cursors.Default
    End Function

End Class


End Namespace
