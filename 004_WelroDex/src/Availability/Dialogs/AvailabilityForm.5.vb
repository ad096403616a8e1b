' Edits one staff availability entry, with a tab per day and one shared panel of edit controls
' that moves to whichever tab is selected. On OK, the code clears hidden days and validates time
' spans. It then copies the form values into _currentEntry, expands a weekly cycle to 14 days, and
' passes the entry to _availabilityUpdater. The date handlers keep the end date tied to the start
' date and reload the cycle. The radio and combo handlers show or hide the time controls for the
' chosen availability kind.
Imports WelroDex
Imports WelroDex.clAvailability
Imports WelroDex.modEnums

Namespace Availability.Dialogs
Partial Friend Class AvailabilityForm
    Inherits System.Windows.Forms.Form

    Private Sub PopulateFromEntry(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' A hidden tab whose Tag holds a rawDays index gets a new empty clDay, so a day not on
        ' show is not saved with its old settings.
        For i = 0 To _tbDays.TabCount - 1
            If Not _tbDays.TabPages(i).TabVisible Then
                If (_tbDays.TabPages(i).Tag IsNot Nothing) Then
                    _currentEntry.rawDays(CInt(_tbDays.TabPages(i).Tag)) = New clAvailability.clDay
                End If
            End If
        Next

        ' This runs before the checks below, which read the entry's days rather than the on-screen
        ' controls.
        LoadAvailability(_tbDays.SelectedTab)

        ' A weekly cycle checks only indices 0 to 6, while a fortnightly one checks every tab, for
        ' example 0 to 13 when there are 14 tabs.
        For dayIndex = 0 To If(rdFortnight.Checked, _tbDays.TabCount - 1, 6)
            With CType(GetEntryDay(_currentEntry, dayIndex), clAvailability.clDay)
                If (.AvailabilityType = enmAvailTypes.BETWEEN OrElse .AvailabilityType = enmAvailTypes.OUTSIDE) Then
                    ' If a BETWEEN or OUTSIDE span starts after it ends, the save stops with a
                    ' message naming the weekday and the form stays open.
                    If .Span.StartTime > .Span.EndTime Then
                        ShowMessage(Me, StringTable.StringTable.GetMessageText(678216) & GetWeekdayNameFromGarviDexDayIndex(dayIndex, False) & DecodeString(678296), DecodeString(676450))
                        Exit Sub
                    End If
                End If
            End With
        Next

        'okay so now we're dealing with the availability entry
        With _currentEntry
            .StaffCode = CStr(GetStaffCombo(Me).SelectedKey)
            .StartDate = dteStart.Value.Date
            .EndDate = dteEnd.Value.Date
            .FortnightlyCycle = (rdFortnight.Checked)
            ' A value of -1 means no starting weekday is set, so it falls back to the one from
            ' _comodFiles.GarviDex.
            If (.StartingWeekDayIndex = -1) Then .StartingWeekDayIndex = _comodFiles.GarviDex.StartingWeekDayIndex

            ' A weekly entry is always stored as 14 days: days 7 to 13 are filled by passing days
            ' 0 to 6 through _comodMain.Clone.
            If (Not .FortnightlyCycle) Then
                Dim tmpRawDays(13) As clAvailability.clDay

                For i = 0 To 6
                    tmpRawDays(i) = .rawDays(i)
                Next
                For i = 0 To 6
                    tmpRawDays(i + 7) = _comodMain.Clone(Of clAvailability.clDay)(tmpRawDays(i))
                Next

                .rawDays = tmpRawDays
            End If
        End With

        ' The inputs are disabled and DoEvents runs before the update call, so the wait state is
        ' painted while the update works.
        TopPanel2.Enabled = False
        _tbDays.Enabled = False
        GetButtonsPanel(Me).Enabled = False
        Cursor = Cursors.WaitCursor
        Application.DoEvents()

        If _pendingSelection Is Nothing Then
            _availabilityUpdater.ExtUpdateAvailability(_currentEntry, Nothing)
        Else
            _availabilityUpdater.ExtUpdateAvailability(_currentEntry, _pendingSelection)
        End If

        Cursor = Cursors.Default
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only BETWEEN and NOT_AT_ALL have their own icons, and every other type, including OUTSIDE,
    ''' gets the error icon.
    ''' </summary>
    Public Function GetAvailabilityIcon(ByVal i As enmAvailTypes) As Image
        Select Case i
            Case enmAvailTypes.BETWEEN
                Return AppResources.ImageResources.check_16_icon
            Case enmAvailTypes.NOT_AT_ALL
                Return GetDeleteIcon()
            Case Else
                Return AppResources.ImageResources.erroricon16
        End Select
    End Function

    ''' <summary>
    ''' Returns the label text and sets the colour through the ByRef argument, and any type other
    ''' than BETWEEN or NOT_AT_ALL is labelled "Available Until" in orange.
    ''' </summary>
    Private Function GetAvailabilityLabel(ByVal f As enmAvailTypes, ByRef iColor As Color) As String
        Select Case f
            Case enmAvailTypes.BETWEEN
                iColor = Color.Green
                Return "Available Between"
            Case enmAvailTypes.NOT_AT_ALL
                iColor = Color.Red
                Return "Not Available"
            Case Else
                iColor = Color.Orange
                Return "Available Until"
        End Select
    End Function

    Private Sub HandleInitialShown(ByVal sender As Object, ByVal e As System.EventArgs)
        IsCopyMode = True
        Me.Close()
    End Sub

    Private Sub UpdateWeekRange(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsBusy() Then
            ' The busy flag is switched off while dteEnd is set and then restored, so handlers
            ' that check IsBusy skip the change made here.
            SetBusy(False)
            ' A fortnight start of day 1 gives an end of day 14 (+13 days), and a week gives day 7
            ' (+6).
            dteEnd.Value = dteStart.Value.AddDays(If(rdFortnight.Checked, 13, 6))
            SetBusy(True)
            If IsBusy() Then LoadCycle()
            ' After LoadCycle, the shared panel is put back onto the selected tab.
            pnlSharedEditCtls.Parent = _tbDays.SelectedTab
            pnlSharedEditCtls.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub OnStartDateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsBusy() Then
            ' Dates are compared through their short-date strings, so the time of day plays no
            ' part.
            If CDate(dteEnd.Value.ToShortDateString()) < CDate(dteStart.Value.ToShortDateString()) Then
                dteEnd.Value = dteStart.Value
            End If
            If IsBusy() Then LoadCycle()
            pnlSharedEditCtls.Parent = _tbDays.SelectedTab
            pnlSharedEditCtls.Dock = DockStyle.Fill
        End If
    End Sub

    Private Sub InitializeLayout()
        RefreshDayTabs()
    End Sub

    Private Sub HandleRefreshClick2(ByVal sender As Object, ByVal e As System.EventArgs)
        UpdateControlVisibility()
    End Sub

    Private Sub ApplyDayTypeState(ByVal sender As Object, ByVal e As System.EventArgs)
        If GetNotAtAllRadio(Me).Checked Then
            UpdateRadioColors()
            _radOnly.Text = DecodeString(678386)
            cboType.Visible = False
            tmeStartTime.Visible = False
            lblAnd.Visible = False
            GetEndTimePicker(Me).Visible = False
        End If
    End Sub

    Private Sub OnTypeComboChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _radOnly.Checked Then
            UpdateRadioColors()
            _radOnly.Text = StringTable.StringTable.GetMessageText(676852)
            cboType.Visible = True
            ' When no type is chosen, the first one is selected so that UpdateControlVisibility
            ' matches a case.
            If cboType.SelectedIndex = -1 Then cboType.SelectedIndex = 0
            UpdateControlVisibility()
        End If
    End Sub

    Private Sub UpdateControlVisibility()
        ' Indices 0 and 1 show only the start time, 2 and 3 also show the end time and its label,
        ' and any other index leaves visibility unchanged.
        Select Case cboType.SelectedIndex
            Case 0
                tmeStartTime.Visible = True
                lblAnd.Visible = False
                GetEndTimePicker(Me).Visible = False
            Case 1
                tmeStartTime.Visible = True
                lblAnd.Visible = False
                GetEndTimePicker(Me).Visible = False
            Case 2
                tmeStartTime.Visible = True
                lblAnd.Visible = True
                GetEndTimePicker(Me).Visible = True
            Case 3
                tmeStartTime.Visible = True
                lblAnd.Visible = True
                GetEndTimePicker(Me).Visible = True
        End Select
    End Sub

    Private Sub ApplyReadOnlyState(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The any-time choice hides the same controls as the not-at-all choice.
        If GetRadioAnyTime(Me).Checked Then
            UpdateRadioColors()
            _radOnly.Text = DecodeString(678386)
            cboType.Visible = False
            tmeStartTime.Visible = False
            lblAnd.Visible = False
            GetEndTimePicker(Me).Visible = False
        End If
    End Sub

    Private Sub AttachEditorToSelectedTab(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only one editing panel exists, so it is moved onto the newly selected tab before
        ' ShowAvailability loads that tab's values into it.
        pnlSharedEditCtls.Parent = _tbDays.SelectedTab
        pnlSharedEditCtls.Dock = DockStyle.Fill
        _tbDays.ScrollToSelectedTab()
        ShowAvailability(_tbDays.SelectedTab)
    End Sub

End Class
End Namespace
