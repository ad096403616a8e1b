' Edits one availability entry for each day of the week, held in _availabilityDays and indexed by
' the selected day tab's Tag (0 for Monday to 6 for Sunday, as CopyToDays maps them). LoadDay
' copies the stored day into the radio buttons, time pickers and type combo. StartTimeChanged and
' EndTimeChanged write picker changes back into that day's Span. CopyToDays clones the selected
' day onto the chosen weekdays. GetAvailabilityLabel supplies both a label text and a colour,
' which the day labels and the checked radio button share.
Imports WelroDex

Namespace AvailabilityEditor
Partial Class AvailabilityForm
    Inherits System.Windows.Forms.Form


#Region "Declarations"

#End Region

#Region "Private Procedures"

    Private Sub LoadDay()
        Dim lnDay As Integer

        ' Every tab's Tag must hold an integer from 0 to 6 that is a valid index into
        ' _availabilityDays.
        lnDay = CType(tbcDays.SelectedTab.Tag, Integer)

        ' Set up the available times
        With _availabilityDays(lnDay)
            ' BEFORE, AFTER, BETWEEN and OUTSIDE all check the "only" radio and show the span, and
            ' they differ only in combo index 0, 1, 2 and 3. ANY_TIME and NOT_AT_ALL leave the
            ' pickers and combo alone, so those keep the values of the previously loaded day.
            Select Case .AvailabilityType
                Case enmAvailTypes.AFTER
                    _radOnly.Checked = True
                    ' The change handlers read back only Hour and Minute, so the date taken from
                    ' Now never reaches the stored data.
                    tmeStartTime.Value = .Span.StartTime.ToDate(Now, False)
                    tmeEndTime.Value = .Span.EndTime.ToDate(Now, False)
                    cboType.SelectedIndex = 1
                Case enmAvailTypes.BEFORE
                    _radOnly.Checked = True
                    tmeStartTime.Value = .Span.StartTime.ToDate(Now, False)
                    tmeEndTime.Value = .Span.EndTime.ToDate(Now, False)
                    cboType.SelectedIndex = 0
                Case enmAvailTypes.ANY_TIME
                    _radAnyTime.Checked = True
                Case enmAvailTypes.NOT_AT_ALL
                    _radNotAtAll.Checked = True
                Case enmAvailTypes.BETWEEN
                    _radOnly.Checked = True
                    tmeStartTime.Value = .Span.StartTime.ToDate(Now, False)
                    tmeEndTime.Value = .Span.EndTime.ToDate(Now, False)
                    cboType.SelectedIndex = 2
                Case enmAvailTypes.OUTSIDE
                    _radOnly.Checked = True
                    tmeStartTime.Value = .Span.StartTime.ToDate(Now, False)
                    tmeEndTime.Value = .Span.EndTime.ToDate(Now, False)
                    cboType.SelectedIndex = 3

            End Select

        End With

        RefreshDayLabels()
    End Sub

    Private Sub RefreshDayLabels2()
        Dim lnDay As Integer
        Dim lcColour As Color

        ' Each label is looked up by key in the form's own Controls collection, so _lblAvail_0 to
        ' _lblAvail_6 must be direct children of the form.
        For lnDay = 0 To 6

            With CType(Me.Controls("_lblAvail_" & lnDay.ToString), Label)

                ' The colour comes back through lcColour, and the return value becomes the label
                ' text.
                .Text = GetAvailabilityLabel(_availabilityDays(lnDay).AvailabilityType, lcColour)
                .BackColor = lcColour
            End With

        Next
    End Sub

    ''' <summary>
    ''' A checked radio shows white text on its type's colour, and an unchecked one copies btnCopy's
    ''' colours. _radOnly always takes the BETWEEN colour, whatever the combo says.
    ''' </summary>
    Private Sub UpdateButtonColours()
        Dim lcColour As Color

        If _radNotAtAll.Checked Then
            GetAvailabilityLabel(enmAvailTypes.NOT_AT_ALL, lcColour)
            _radNotAtAll.ForeColor = Color.White
            _radNotAtAll.BackColor = lcColour
        Else
            _radNotAtAll.ForeColor = btnCopy.ForeColor
            _radNotAtAll.BackColor = btnCopy.BackColor
        End If

        If _radOnly.Checked Then
            GetAvailabilityLabel(enmAvailTypes.BETWEEN, lcColour)
            _radOnly.ForeColor = Color.White
            _radOnly.BackColor = lcColour
        Else
            _radOnly.ForeColor = btnCopy.ForeColor
            _radOnly.BackColor = btnCopy.BackColor
        End If

        If _radAnyTime.Checked Then
            GetAvailabilityLabel(enmAvailTypes.ANY_TIME, lcColour)
            _radAnyTime.ForeColor = Color.White
            _radAnyTime.BackColor = lcColour
        Else
            _radAnyTime.ForeColor = btnCopy.ForeColor
            _radAnyTime.BackColor = btnCopy.BackColor
        End If

    End Sub

#End Region

#Region "Public Procedures"


    Public Sub CopyToDays(ByVal lbMonday As Boolean,
                          ByVal lbTuesday As Boolean,
                          ByVal lbWednesday As Boolean,
                          ByVal lbThursday As Boolean,
                          ByVal lbFriday As Boolean,
                          ByVal lbSaturday As Boolean,
                          ByVal lbSunday As Boolean)

        Dim lnDay As Integer

        ' The source is the selected tab's day. If that day's own flag is set, its entry is
        ' replaced by a clone of itself.
        lnDay = CType(tbcDays.SelectedTab.Tag, Integer)

        If lbMonday Then
            _availabilityDays(0) = _comodMain.Clone(_availabilityDays(lnDay))
        End If

        If lbTuesday Then
            _availabilityDays(1) = _comodMain.Clone(_availabilityDays(lnDay))
        End If

        If lbWednesday Then
            _availabilityDays(2) = _comodMain.Clone(_availabilityDays(lnDay))
        End If

        If lbThursday Then
            _availabilityDays(3) = _comodMain.Clone(_availabilityDays(lnDay))
        End If

        If lbFriday Then
            _availabilityDays(4) = _comodMain.Clone(_availabilityDays(lnDay))
        End If

        If lbSaturday Then
            _availabilityDays(5) = _comodMain.Clone(_availabilityDays(lnDay))
        End If

        If lbSunday Then
            _availabilityDays(6) = _comodMain.Clone(_availabilityDays(lnDay))
        End If

        ' Both refreshes run after every copy, so copied days show their new state right away.
        RefreshDayLabels2()
        RefreshDayLabels()

    End Sub

#End Region


#Region "Event Handlers"

    Private Sub EditPeriod(ByVal sender As System.Object,
                           ByVal e As System.EventArgs)

        Dim lnDay As Integer

        ' The on-screen edits are saved before the dialog is built from this form, the day index
        ' and the dteStart and dteEnd range.
        SaveDayAvailability()
        lnDay = CType(tbcDays.SelectedTab.Tag, Integer)

        ' Only one DaySelectionForm is kept. The previous one stays in _dataSource after closing
        ' and is disposed here, before a new one replaces it.
        If _dataSource IsNot Nothing Then
            _dataSource.Dispose()
        End If

        _dataSource = New DaySelection.DaySelectionForm(Me,
                                                        lnDay,
                                                        dteStart.Value,
                                                        dteEnd.Value)

        ' ShowDialog blocks until the dialog closes.
        _dataSource.ShowDialog(Me)

    End Sub

    Private Sub StartTimeChanged(ByVal sender As System.Object,
                                 ByVal e As System.EventArgs)

        Dim lnDay As Integer

        ' The event can fire before _availabilityDays exists or for a day with no Span, and in
        ' both cases nothing is stored. Only hour and minute are kept, so a picker value of
        ' 09:30:45 becomes clTime(9, 30).
        If Not _availabilityDays Is Nothing Then
            lnDay = CType(tbcDays.SelectedTab.Tag, Integer)
            If Not _availabilityDays(lnDay).Span Is Nothing Then
                _availabilityDays(lnDay).Span.StartTime = New clTime(tmeStartTime.Value.Hour,
                                                                     tmeStartTime.Value.Minute)
            End If
        End If
    End Sub

    Private Sub EndTimeChanged(ByVal sender As System.Object,
                               ByVal e As System.EventArgs)

        Dim lnDay As Integer

        ' The same guards and hour-and-minute truncation apply as for the start time.
        If Not _availabilityDays Is Nothing Then
            lnDay = CType(tbcDays.SelectedTab.Tag, Integer)
            If Not _availabilityDays(lnDay).Span Is Nothing Then
                _availabilityDays(lnDay).Span.EndTime = New clTime(tmeEndTime.Value.Hour,
                                                                   tmeEndTime.Value.Minute)
            End If
        End If
    End Sub

    Private Sub HandleHelpKey(ByVal sender As Object,
                              ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F1 Then
            ' The key is marked handled before the help topic opens, so F1 is not processed
            ' further.
            e.Handled = True
            Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "", HelpNavigator.Topic, "")
        End If
    End Sub

    Private Sub OnFormClose(ByVal sender As System.Object,
                            ByVal e As System.EventArgs)

        Dim loForm As Form
        loForm = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(loForm, True)

        ' The day tabs are rebuilt only when _hasChanges is set, after the form has been reskinned
        ' and fitted to the screen.
        If _hasChanges Then
            RebuildDayTabs2()
        End If
    End Sub

    Private Sub OnIgnoredEvent(ByVal sender As System.Object,
                               ByVal e As System.EventArgs)

    End Sub

#End Region

End Class
End Namespace
