' Edits a seven-slot availability entry, one slot per day, through a tab strip whose page Tags
' hold the slot index. The time pickers write into the selected slot's Span, and the copy routine
' replicates the selected slot into chosen days. The tab icons and radio colours show each slot's
' availability type. LoadCycle and the cycle handler run only while IsBusy() returns True, and
' RefreshDayTabs clears that flag for the length of its loop.
Imports WelroDex

Namespace Availability.Dialogs
Partial Friend Class AvailabilityForm
    Inherits System.Windows.Forms.Form

    'object model available for maintaining allocations

    Public Overloads Sub ApplyDayAvailability(ByVal blnWed As Boolean, ByVal blnThu As Boolean, ByVal blnFri As Boolean, ByVal blnSat As Boolean, ByVal blnSun As Boolean, ByVal blnMon As Boolean, ByVal blnTue As Boolean)
        Dim intDay As Integer
        intDay = CInt(_tbDays.SelectedTab.Tag)
        ' Slots run Wednesday (0) to Tuesday (6). Each checked day receives _comodMain.Clone of
        ' the selected slot, including the selected day itself if its flag is set. For example,
        ' with the selected Tag 2 (Friday) and blnMon True, slot 5 gets a clone of slot 2.
        If blnWed Then _currentEntry(0) = _comodMain.Clone(_currentEntry(intDay))
        If blnThu Then _currentEntry(1) = _comodMain.Clone(_currentEntry(intDay))
        If blnFri Then _currentEntry(2) = _comodMain.Clone(_currentEntry(intDay))
        If blnSat Then _currentEntry(3) = _comodMain.Clone(_currentEntry(intDay))
        If blnSun Then _currentEntry(4) = _comodMain.Clone(_currentEntry(intDay))
        If blnMon Then _currentEntry(5) = _comodMain.Clone(_currentEntry(intDay))
        If blnTue Then _currentEntry(6) = _comodMain.Clone(_currentEntry(intDay))
        ' Tab icons are redrawn first so they match the copied types before the layout is rebuilt.
        RefreshDayTabs()
        InitializeLayout()
    End Sub

    Private Sub OnStartTimeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intDay As Integer
        If _currentEntry Is Nothing Then Exit Sub
        intDay = CInt(_tbDays.SelectedTab.Tag)
        If _currentEntry(intDay).Span Is Nothing Then Exit Sub
        ' Only the hour and minute reach clTime, so seconds on the picker are dropped. A slot with
        ' no Span ignores picker changes.
        _currentEntry(intDay).Span.StartTime = New clTime(tmeStartTime.Value.Hour, tmeStartTime.Value.Minute)
    End Sub

    Private Sub OnEndTimeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intDay As Integer
        If _currentEntry Is Nothing Then Exit Sub
        intDay = CInt(_tbDays.SelectedTab.Tag)
        If _currentEntry(intDay).Span Is Nothing Then Exit Sub
        _currentEntry(intDay).Span.EndTime = New clTime(tmeEndTime.Value.Hour, tmeEndTime.Value.Minute)
    End Sub

    Private Sub RefreshDayTabs()
        Dim intMax As Integer
        Dim intMin As Integer
        Dim imgIcon As System.Drawing.Image
        SetBusy(False)
        With _tbDays
            intMax = .TabPages.Count - 1
            intMin = 0
            While intMin <= intMax
                ' The icon comes from the slot named by the page's Tag, not the page position, so
                ' the page order may differ from the slot order.
                imgIcon = GetAvailabilityIcon(_currentEntry(CInt(.TabPages.Item(intMin).Tag)).AvailabilityType)
                .TabPages(intMin).Image = imgIcon
                intMin += 1
            End While
        End With
        SetBusy(True)
    End Sub

    Private Sub UpdateRadioColors()
        Dim sRadDef As System.Drawing.Color
        Dim imgIcon As System.Drawing.Image
        ' All three radios are reset to Empty first, so a radio that was checked before loses its
        ' highlight.
        _radNotAtAll.ForeColor = System.Drawing.Color.Empty
        _radNotAtAll.BackColor = System.Drawing.Color.Empty
        _radOnly.ForeColor = System.Drawing.Color.Empty
        _radOnly.BackColor = System.Drawing.Color.Empty
        _radAnyTime.ForeColor = System.Drawing.Color.Empty
        _radAnyTime.BackColor = System.Drawing.Color.Empty

        ' The ANY_TIME icon is the fallback when no radio is checked. If several are checked, the
        ' last block wins.
        imgIcon = GetAvailabilityIcon(enmAvailTypes.ANY_TIME)

        ' set the radio
        If _radNotAtAll.Checked Then
            ' GetAvailabilityLabel fills sRadDef, which then becomes the checked radio's
            ' background behind white text.
            GetAvailabilityLabel(enmAvailTypes.NOT_AT_ALL, sRadDef)
            imgIcon = GetAvailabilityIcon(enmAvailTypes.NOT_AT_ALL)
            _radNotAtAll.ForeColor = System.Drawing.Color.White
            _radNotAtAll.BackColor = sRadDef
        End If
        If _radOnly.Checked Then
            GetAvailabilityLabel(enmAvailTypes.BETWEEN, sRadDef)
            imgIcon = GetAvailabilityIcon(enmAvailTypes.BETWEEN)
            _radOnly.ForeColor = System.Drawing.Color.White
            _radOnly.BackColor = sRadDef
        End If
        If _radAnyTime.Checked Then
            GetAvailabilityLabel(enmAvailTypes.ANY_TIME, sRadDef)
            imgIcon = GetAvailabilityIcon(enmAvailTypes.ANY_TIME)
            _radAnyTime.ForeColor = System.Drawing.Color.White
            _radAnyTime.BackColor = sRadDef
        End If
        ' check the tab
        _tbDays.SelectedTab.Image = imgIcon

    End Sub

    Private Sub OnHelpKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode <> System.Windows.Forms.Keys.F1 Then Exit Sub
        ' Only F1 is consumed. It is marked handled before the help file is opened from the
        ' application directory.
        e.Handled = True
        Help.ShowHelp(Me, My.Application.Info.DirectoryPath & "", System.Windows.Forms.HelpNavigator.Topic, "")
    End Sub

    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.DesignMode Then
            ' Skinning and screen fitting are skipped in the designer, but the cycle still loads.
            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        End If
        LoadCycle()
    End Sub

    Private Sub OnFortnightlyChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsBusy() Then Exit Sub
        If rdWeekly.Checked Then
            _currentEntry.FortnightlyCycle = False
            IsStartDateLocked = True
        Else
            ' A fortnight spans start plus 13 days inclusive. For example, a start on the 1st
            ' gives an end on the 14th. Weekly mode locks the start date instead.
            dteEnd.Value = dteStart.Value.AddDays(13)
            IsStartDateLocked = False
            _currentEntry.FortnightlyCycle = True
        End If
        LoadCycle()
    End Sub

    Public Sub LoadCycle()
        If Not IsBusy() Then Exit Sub
        ' Tab events stay off through the rebuild and the reset to the first tab, so that
        ' selection change happens with the events off.
        SetTabEventsEnabled(False)
        RefreshRosterTabs()
        RefreshDayTabs()
        _tbDays.SelectedIndex = 0
        SetTabEventsEnabled(True)
    End Sub

    Private Sub OnLayoutChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        pnlSharedEditCtls.Panel2Collapsed = True
        ' The secondary edit panel is hidden and the editing controls are disabled.
        SetEnabledState(False)

    End Sub

    Private Sub InitializeLayout(ByVal sender As Object, ByVal e As System.EventArgs)
        With Me
            .pnlSharedEditCtls.Dock = DockStyle.Fill
            .pnlSharedEditCtls.Panel2Collapsed = True
            ' Both cycle radios share one handler, so switching between them calls
            ' HandleRefreshClick twice: once for the unchecked radio and once for the checked one.
            AddHandler .rdFortnight.CheckedChanged, AddressOf HandleRefreshClick
            AddHandler .rdWeekly.CheckedChanged, AddressOf HandleRefreshClick

        End With

    End Sub
End Class
End Namespace
