' Switches the roster control between its day tabs and its hours tab, stores typed daily notes
' into the roster day, copies one strip's shift onto days chosen in a dialog, and supplies a shift
' for a strip that has none. On a day tab, tab selection moves the shared day group into that tab,
' rebuilds the strips and raises DateSelected. On the hours tab, it shows the hours/times choice
' and reloads the hours instead. Edits to notes and copied shifts raise Changed. Day indexes come
' from GetCurrentDayIndex and are offsets added to App.RosterHelpers.RosterDate.
Imports System.ServiceModel
Imports CrossClasses

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

#Region "Events"
    ' Repeats Changed, SetSortAndDateVisibility, DateSelected and TabSelected of uctRosterAPIv2_0.vb (lines 36-39), the copies that are built.
#If False Then
    Public Event Changed As RosterForms.RosterForm.ILeaveView.ChangedHandler Implements RosterForms.RosterForm.ILeaveView.Changed
    Public Event SetSortAndDateVisibility As RosterForms.RosterForm.ILeaveView.SetSortAndDateVisibilityHandler Implements RosterForms.RosterForm.ILeaveView.SetSortAndDateVisibility
    Public Event DateSelected As RosterForms.RosterForm.ILeaveView.DateSelectedHandler Implements RosterForms.RosterForm.ILeaveView.DateSelected
    Public Event TabSelected As RosterForms.RosterForm.ILeaveView.RefreshHandler Implements RosterForms.RosterForm.ILeaveView.TabSelected
#End If
#End Region

#Region "Constants"
#End Region

    Public Sub RaiseSetPrintAndSortAndDateVisibilityEvent() Implements RosterForms.RosterForm.ILeaveView.RaiseSetPrintAndSortAndDateVisibilityEvent
        ' Sort and date controls are shown only when some tab is selected and it is not the hours
        ' tab; no selection counts the same as the hours tab.
        If tbcRoster.SelectedTab IsNot Nothing Then
            If tbcRoster.SelectedTab.Name <> tabHours.Name Then
                RaiseEvent SetSortAndDateVisibility(True)
            Else
                RaiseEvent SetSortAndDateVisibility(False)
            End If
        Else
            RaiseEvent SetSortAndDateVisibility(False)
        End If
    End Sub

    Public Sub tbcRoster_Selecting(sender As Object, e As System.Windows.Forms.TabControlCancelEventArgs)

        ' A missing selected tab stops the handler only outside a capture; during a capture it
        ' carries on.
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            If tbcRoster.SelectedTab Is Nothing Then Exit Sub
        End If

        ' The handler needs mroShift to exist and to have a first element; otherwise it does
        ' nothing.
        If mroShift Is Nothing Then Exit Sub
        If mroShift(0) Is Nothing Then Exit Sub

        ' The tab being entered is recorded here, before any event is raised or any controls
        ' change.
        miLastSelectedTabIndex = GetCurrentDayIndex()

        RaiseEvent TabSelected(GetCurrentDayIndex())

        ' Reload the daily notes for the selected department / day
        RefreshDailyNotes()

        If tbcRoster.SelectedTab.Name <> tabHours.Name Then
            RaiseEvent SetSortAndDateVisibility(True)

            If _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                chkCostPerShift.Visible = True
            Else
                chkCostPerShift.Visible = False
            End If

            radHours.Visible = False
            radTimes.Visible = False

            ' mbIgnoreScroll is True only while the scroll bar is reset to 0 and is cleared
            ' straight after.
            mbIgnoreScroll = True
            vscRoster.Value = 0
            mbIgnoreScroll = False

            btnClearDay.Visible = True
            btnCopyFrom.Visible = True

            ' Rostering by employee overrides the visibility set just above, hiding Copy From and
            ' giving Clear Day another message text.
            If mbRosterByEmployee Then
                btnCopyFrom.Visible = False
                btnClearDay.Text = StringTable.StringTable.GetMessageText(1005990)
            Else
                btnCopyFrom.Visible = True
                btnClearDay.Text = StringTable.StringTable.GetMessageText(1006018)
            End If

            txtDailyNotes.Focus()  ' Set the focus to the daily notes for this day

            If Not AppSettings.ControlHelpers.CaptureInProgress Then
                ' One grpDay is reparented into whichever day tab is selected, except during a
                ' capture.
                grpDay.Parent = tbcRoster.SelectedTab
            End If

            miTopVisibleLine = 0

            InitialiseRosterAndTimeStrips(True)

            ' A normal roster sends the date in two formats; any other roster type sends one
            ' format and an empty second string.
            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                RaiseEvent DateSelected(Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), StringTable.StringTable.GetMessageText(246184)), Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), LookupByIndex(219148)))
            Else
                RaiseEvent DateSelected(Format(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), LookupByIndex(246184)), "")
            End If
        Else
            RaiseEvent SetSortAndDateVisibility(False)

            radHours.Visible = True
            radTimes.Visible = True
            chkCostPerShift.Visible = False
            btnClearDay.Visible = False
            btnCopyFrom.Visible = False

            _lblDailyHoursHeading.ForeColor = System.Drawing.SystemColors.Highlight
            _lblDailyHoursHeading.BackColor = System.Drawing.SystemColors.ButtonFace

            ' Reload the daily hours for the selected department / day
            RefreshHours()
        End If
    End Sub

#Region "ROSTER NOTES, ROW HEIGHT, COLUMN WIDTH, COPY FROM"
    Private Sub txtDailyNotes_TextChanged(sender As System.Object, e As System.EventArgs)
        ' The note is stored only for a valid day index, below 14 on a fortnightly roster or 7
        ' otherwise. Changed is still raised when nothing is stored.
        If GetCurrentDayIndex() < (If(_comodFiles.GarviDex.FortnightlyRoster, 14, 7)) Then
            If txtDailyNotes.Visible Then
                ' Notes are kept per department only when that setting is on, departments exist
                ' and exactly one department is filtered; otherwise they go under the "" key.
                If _comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0 AndAlso msNewDepartmentFilter.Count = 1 Then
                    mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).DepartmentInfo(msNewDepartmentFilter(0)).Notes = txtDailyNotes.Text
                Else
                    mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())).DepartmentInfo("").Notes = txtDailyNotes.Text
                End If
            End If
        End If

        If Not mbIgnoreTextChange Then
            RaiseEvent Changed()
        End If
    End Sub

#Region "Shift Copy: Numerous Methods"

    Private Sub RosterStrip_CopyAcrossRosterClicked(ByVal Sender As Object)
        Dim roStrip As RosterStripAPIv2_0 = Sender
        Dim dtShift As DateTime = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())

        ' A strip with no staff code cannot be copied, so a message is shown instead.
        If roStrip.ShiftRef.StaffCode = "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, LookupByIndex(1007712), MsgBoxStyle.OkOnly, Nothing) : Exit Sub
        End If

        Dim frmToAskForQuantity As New DaySelection2.DaySelectionForm(GetCurrentDayIndex(), roStrip.ShiftRef.StaffCode, mSubmitted)

        frmToAskForQuantity.ShowDialog(Me)

        ' If IsDirty is True, the dialog is disposed and nothing is copied.
        If frmToAskForQuantity.IsDirty Then frmToAskForQuantity.Dispose() : Exit Sub

        Dim iStaff As Integer
        Dim dtTargetDay As DateTime
        Dim iNewShiftIndex As Integer
        Dim roShift As ObsaTo.Core.Roster.Shift

        ' The loop counter is a day offset, not a staff index. For example, SelectedDays(3) True
        ' targets RosterDate plus 3 days. All 14 offsets are checked even on a weekly roster.
        For iStaff = 0 To 13
            If frmToAskForQuantity.SelectedDays(iStaff) Then
                dtTargetDay = App.RosterHelpers.RosterDate.AddDays(iStaff)

                iNewShiftIndex = FindShiftIndex(mRoster.Days(dtTargetDay), roStrip.ShiftRef.StaffCode)

                ' If the staff member has no shift on the target day, an empty shift is appended
                ' and its index is Count - 1.
                If iNewShiftIndex = -1 Then
                    mRoster.Days(dtTargetDay).Shifts.Add(New ObsaTo.Core.Roster.Shift)
                    iNewShiftIndex = mRoster.Days(dtTargetDay).Shifts.Count - 1
                End If

                ' Copy shift to roster day
                WelroDex.RosterUtilsv2_0._Shift.modAPIShift.CopyShift(msNewDepartmentFilter, roStrip.ShiftRef, mRoster.Days(dtTargetDay).Shifts(iNewShiftIndex), dtShift, dtTargetDay)

                roShift = mRoster.Days(dtTargetDay).Shifts(iNewShiftIndex)

                If roShift.StaffCode <> "" Then
                    ' When business hours span at least 24 hours, the copied splits are passed to
                    ' SubtractListSplits against the same staff member's shifts on the previous
                    ' and next days.
                    If _comodMain.BusinessHoursSpanAtLeast24Hours(_comodFiles.GarviDex) Then
                        Dim riPrevDayInfo As ObsaTo.Core.Roster.Shift = GetPrevDayInfo(roShift.StaffCode, iStaff)
                        App.RosterHelpers.SubtractListSplits(roShift.Splits, riPrevDayInfo.Splits)

                        Dim riNextDayInfo As ObsaTo.Core.Roster.Shift = GetNextDayInfo(roShift.StaffCode, iStaff)
                        App.RosterHelpers.SubtractListSplits(roShift.Splits, riNextDayInfo.Splits)
                    End If
                End If

                roShift = Nothing
            End If
        Next

        frmToAskForQuantity.Dispose()

        UpdateAlertButton()

        RaiseEvent Changed()
    End Sub
#End Region

    Private Sub RosterStrip_GetNewShiftRef(Sender As Object, ByRef ShiftRef As ObsaTo.Core.Roster.Shift)
        Dim iEmployeeIndex As Integer

        ' The strip name must contain an underscore followed by an integer. For example, "x_4"
        ' gives row 4; CInt throws otherwise.
        Dim sLine As String = CType(Sender, RosterStripAPIv2_0).Name
        iEmployeeIndex = CInt(sLine.Split("_"c)(1))

        ' When rostering by department, a row is added and its ShiftRef is returned. When
        ' rostering by employee, a new Shift is returned without being added to any day.
        If Not mbRosterByEmployee Then
            AddNewRowToRoster(iEmployeeIndex)

            ShiftRef = mroShift(iEmployeeIndex).ShiftRef
        Else
            ShiftRef = New ObsaTo.Core.Roster.Shift
        End If
    End Sub

#End Region


End Class
End Namespace
