' Roster editor logic for validating, saving and navigating the roster held in CurrentRoster.
' CheckStaffStartAfter scans every shift of a normal roster for a staff member whose start falls
' after the roster end, and reports the first one it finds through its ByRef string. SaveRoster
' writes the roster through the serialiser call that matches the roster type, then refreshes the
' day strip, sort order and tabs and clears the change flags. A failed write in any of the three
' handled types returns False early instead. The day strip scrDays supplies the selected day index
' that the label and public-holiday routines turn into a date. The undo and redo handlers replace
' CurrentRoster with a saved file before redrawing.
Imports System.Xml.Serialization
Imports System.Linq
Imports WelroDex

Namespace RosterForms2
Partial Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0


    ''' <summary>
    ''' Returns True with sConflictList filled for the first conflicting staff member. It returns
    ''' False and leaves sConflictList untouched when there is no conflict or the roster is not a
    ''' normal roster.
    ''' </summary>
    Public Overrides Function CheckStaffStartAfter(ByRef sConflictList As String) As Boolean
        Dim dtPayrollEnd As Date
        Dim iLastDay As Integer
        Dim iCount As Integer
        Dim dtDay As Date
        Dim dtStart As Date
        Dim iMaxShift As Integer
        Dim iIndex As Integer
        Dim iStaff As Integer
        Dim staffItem As ObsaTo.Core.StaffListItem

        Dim sStaffCode As String

        CheckStaffStartAfter = False

        If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then

            dtPayrollEnd = CurrentRoster.EndDate

            ' Days are offsets from the roster start: 0 to 13 covers a fortnight and 0 to 6 covers
            ' a week. For example, a weekly roster starting on a Monday checks Monday through
            ' Sunday.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                iLastDay = 13
            Else
                iLastDay = 6
            End If

            For iCount = 0 To iLastDay
                dtStart = CurrentRoster.StartDate
                dtDay = dtStart.AddDays(iCount)
                ' Count - 1 makes the inner loop run zero times when a day has no shifts, because
                ' the range becomes 0 To -1.
                iMaxShift = CurrentRoster.Days(dtDay).Shifts.Count - 1

                For iIndex = 0 To iMaxShift
                    sStaffCode = CurrentRoster.Days(dtDay).Shifts(iIndex).StaffCode
                    ' The shift's staff code is resolved to an entry in the staff list. A result
                    ' of -1 means no staff item matched, and that shift is ignored.
                    iStaff = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, sStaffCode, True)
                    If iStaff <> -1 Then
                        staffItem = _comodFiles.StaffAPI.Items(iStaff)
                        ' The start date is compared against the roster's EndDate, not against the
                        ' shift day.
                        If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WillStartAfter(staffItem, dtPayrollEnd) Then
                            ' This is an assignment, not an append, so only one conflict is ever
                            ' reported: the staff name and start date, followed by the shift day.
                            sConflictList = "" & _
                                StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Cloud.Session.modSession.Username,
                                                                                           staffItem,
                                                                                           Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), _comodMain.IsPayroll(),
                                                                                           False, False, False, False) _
                                & "" & Format(staffItem.StartDate.Value, "")
                            sConflictList = sConflictList & "" & Format(dtDay, "") & ""
                            CheckStaffStartAfter = True
                            Exit For
                        End If
                    End If
                Next

                ' Exit For above only leaves the shift loop, so this check ends the day loop and
                ' keeps the first conflict.
                If CheckStaffStartAfter Then Exit For
            Next

        End If

    End Function

    ''' <summary>
    ''' Returns False only when a write in one of the three handled branches fails. Each of those
    ''' exits resets the cursor first, because leaving early skips the reset at the end.
    ''' </summary>
    Public Overrides Function SaveRoster() As Boolean

        SaveRoster = False

        Me.Cursor = Cursors.WaitCursor

        Select Case App.RosterHelpers.RosterType
            Case modEnums.enumRosterType.TEMPLATE
                If _comodSerialise.WriteTemplate(Me.ParentForm, App.RosterHelpers.RosterDate, App.RosterHelpers.DepartmentFilter, Nothing, Nothing, True, _comodFiles.StaffAPI,
                                 GeneratedRoster, CurrentRoster, Nothing, True, False, True) Then

                    OnRosterWritten()

                Else
                    Me.Cursor = Cursors.Default
                    Exit Function
                End If

            Case modEnums.enumRosterType.ROTATING_ROSTER
                If Not _comodSerialise.WriteRotatingRoster(Me.ParentForm, App.RosterHelpers.RosterDate, App.RosterHelpers.RotationWeek2, Nothing, Nothing, True, _comodFiles.StaffAPI, GeneratedRoster, CurrentRoster, Nothing, True, False, True) Then
                    Me.Cursor = Cursors.Default
                    Exit Function
                End If

            Case modEnums.enumRosterType.NORMAL_ROSTER

                ' OptAllow is copied from user settings only when the custom option is on and the
                ' settings hold at least one entry; otherwise an empty dictionary is set. Any
                ' exception here is swallowed, so the save continues.
                Try

                    If _comodFiles.GarviDex.Custom.UsesOptAllow AndAlso
                        _comodFiles.UserSettings.OptAllow IsNot Nothing AndAlso
                        _comodFiles.UserSettings.OptAllow.Count > 0 Then

                        CurrentRoster.OptAllow = _
                            AllowanceHelpers.AllowanceUtils.CloneToDictionary(_comodFiles.UserSettings.OptAllow)

                    Else

                        CurrentRoster.OptAllow = New ObsaTo.Core.APIDictionaryList(Of Long, ObsaTo.Core.OptAllowance)

                    End If

                Catch ex As Exception
                End Try

                FillCostSubmitted(True)

                ExtPopulateRosterCostsFromtshCost(CurrentRoster)

                ' The change notification compares GeneratedRoster with CurrentRoster. It is sent
                ' before the write, so it goes out even if the write then fails.
                If _comodFiles.GlobalSettings.Roster.EmailOnRosterChanges Then
                    NotifyRosterChange(GeneratedRoster, CurrentRoster, _comodFiles.StaffAPI, False)
                End If

                If Not _comodSerialise.WriteRoster(Me.ParentForm, App.RosterHelpers.RosterDate, Nothing, Nothing, True, _comodFiles.StaffAPI,
                               GeneratedRoster, CurrentRoster, Nothing, True, False, True) Then Me.Cursor = Cursors.Default : Exit Function

                OnRosterWritten()

                ' Runs only after a successful write, passing the roster's Finalised state.
                modSportal.SendFinalisedRoster(Cloud.Session.modSession.Username, CurrentRoster.StartDate, CurrentRoster.Finalised)

        End Select

        ' Reached after a successful write, and also for any roster type that no Case matches,
        ' which writes nothing but still returns True.
        RefreshRosterDays(False)

        ExtSort(_sortOrder)

        ExtSetupTabAndRosterStrips()

        Me.Cursor = Cursors.Default

        ' Clearing both change flags last marks the editor as matching what was just saved.
        SetChangesMade(False)

        mbChangedForNewLook = False

        Return True

    End Function

    Public Overrides Function GetCurrentDayIndex() As Integer
        Return scrDays.SelectedIndex

    End Function

    Public Overrides Function NewLookDayStrip() As ClientControls.ButtonListPanel
        Return scrDays

    End Function

    ''' <summary>
    ''' Shows the public-holiday label only for normal rosters whose selected day is a holiday. It
    ''' first forces the tab selection handler with a throwaway page and index -1, and refreshes the
    ''' labels and the form.
    ''' </summary>
    Private Sub UpdatePublicHolidayDisplay()

        Dim bPubHol As Boolean

        'initialises the hours/costs label values
        tbcRoster_Selecting(Me, New System.Windows.Forms.TabControlCancelEventArgs(New System.Windows.Forms.TabPage(), -1, False, System.Windows.Forms.TabControlAction.Selected))

        UpdateHoursAndCostLabels()

        Me.Refresh()

        If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then

            ' The selected strip index is an offset from RosterDate. For example, index 2 tests
            ' the third day of the roster.
            bPubHol = _comodMain.IsPubHol(App.RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex()), _comodFiles.PubHols, _comodFiles.LocHols, True)

        Else
            bPubHol = False

        End If

        lbPublicHoliday.Visible = bPubHol

    End Sub

    ''' <summary>
    ''' Does nothing while _isLoading is set. Otherwise it resets the strip text for the current
    ''' view and selects the first entry. It then re-reads local options before storing the by-staff
    ''' choice and saving them.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs)

        If _isLoading Then Exit Sub

        If chkRosterByStaffMember.Checked Then
            scrDays.SetSearchText("")
        Else
            scrDays.Text = ""
        End If

        scrDays.SelectedIndex = 0

        _comodSerialise.ReadLocOpts(Me.ParentForm, "", "")
        _comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee = chkRosterByStaffMember.Checked
        SaveLocalOptions(Me.ParentForm)

        ' Copy-to is shown only in the by-staff view, and Add (below) only in the by-day view.
        nbtCopyTo.Visible = chkRosterByStaffMember.Checked

        ExtSetRosterByEmployee(chkRosterByStaffMember.Checked)

        UpdateHoursAndCostLabels()

        nbtAdd.Visible = Not chkRosterByStaffMember.Checked

    End Sub

    ''' <summary>
    ''' In the by-day view the hours label shows the date at the selected offset. In the by-staff
    ''' view it takes text from the strip, or stays empty when the strip has no items.
    ''' </summary>
    Private Sub UpdateHoursAndCostLabels()
        Dim sHours As String = ""
        Dim sCost As String = ""

        If Not chkRosterByStaffMember.Checked Then
            sHours = Format(App.RosterHelpers.RosterDate.AddDays(scrDays.SelectedIndex), "")
            sCost = ""
        Else
            If scrDays.Items.Count <> 0 Then
                sHours = scrDays(False)
            Else
                sHours = ""
            End If

            If _comodFiles.GarviDex.FortnightlyRoster Then
                sCost = ""
            Else
                sCost = ""
            End If
        End If

        ' Text shorter than 19 characters uses 12 point bold and longer text uses 10 point. For
        ' example, an 18-character text keeps 12 point and a 19-character text drops to 10.
        If Len(sHours) < 19 Then
            nlbHoursFor.Font = New Font(nlbHoursFor.Font.FontFamily, 12.0F, FontStyle.Bold)
        Else
            nlbHoursFor.Font = New Font(nlbHoursFor.Font.FontFamily, 10.0F, FontStyle.Bold)
        End If

        nlbHoursFor.Text = "" & sHours
        nlbCostFor.Text = "" & sCost

    End Sub


    Private Sub OnSendRoster(ByVal sender As Object, ByVal e As EventArgs) Handles nbtPrint.Click
        mRoster = CurrentRoster
        ExtSend(False, False, Me.ParentForm, Nothing, False)
    End Sub


    ''' <summary>
    ''' Asks the undo/redo history for the previous save file and reloads CurrentRoster from it if
    ''' the file exists under the user's roster path. If the file is missing nothing is reloaded,
    ''' although the undo/redo state has already been updated.
    ''' </summary>
    Private Sub OnReloadRoster(ByVal sender As Object, ByVal e As EventArgs)
        Dim sLastSaveFilePath As String = _comodMain.rstUndoRedo.PrevSaveFile()

        UpdateUndoRedoState()

        If My.Computer.FileSystem.FileExists(_comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "" & sLastSaveFilePath) Then

            CurrentRoster = _comodMain.ReadAPIObject(Of ObsaTo.Core.Roster)(False, Me.ParentForm,
                                                 _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "",
                                                 sLastSaveFilePath,
                                                 New ObsaTo.Core.Roster, True, False, False, True, True)

            RefreshRosterDays(False)
            CallRefresh() 'refresh the control with the new, undone undo.

        End If

    End Sub

    ''' <summary>
    ''' Mirrors the previous handler but takes the next save file from the same history. The
    ''' undo/redo state is updated before the file-exists check.
    ''' </summary>
    Private Sub OnOpenRoster(ByVal sender As Object, ByVal e As EventArgs)

        Dim sNextSaveFilePath As String = _comodMain.rstUndoRedo.NextSaveFile()

        UpdateUndoRedoState()

        If My.Computer.FileSystem.FileExists(_comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "" & sNextSaveFilePath) Then

            CurrentRoster = _comodMain.ReadAPIObject(Of ObsaTo.Core.Roster)(False, Me.ParentForm,
                _comodFiles.Paths.Roster(Cloud.Session.modSession.Host, Cloud.Session.modSession.Username) & "",
                sNextSaveFilePath, New ObsaTo.Core.Roster, True, False, False, True, True)

            RefreshRosterDays(False)
            'refresh the control with the new, redone redo.
            CallRefresh()

        End If
    End Sub

End Class
End Namespace
