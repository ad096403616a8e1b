' Applies a configured default role to roster splits that overlap public holiday periods, and
' loads a roster week into the editor. ApplyDefaultPublicHolidayRole finds each split that
' overlaps a holiday part and passes it to SplitShiftAt. SplitShiftAt cuts the split so that only
' the overlapping minutes carry the new role. InitialiseRoster fills the day headers and loads the
' roster, either from the server or from a supplied roster, then sets read-only state, leave, undo
' history and button states. Refreshes are blocked during loading and unblocked on both
' early-failure returns and at the end of loading.
Imports WelroDex
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports WelroDex.TimesheetUtilsv2_0.modAPITimesheetv2_0
Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0
Imports ObsaTo
Imports ObsaTo.Core

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits uctRosterAPIv2_0

    Private Sub ApplyDefaultPublicHolidayRole(ByRef arrSplits As APIIDList(Of Roster.Split), ByVal arrPHParts As List(Of Timesheet.PHPart), ByVal Group As String, ByVal dt As Date)

        ' Does nothing unless the setting is set, its role is non-empty, there is at least one
        ' holiday part, and the pay group in force on dt gives an index other than -1 for the role
        ' within Group.
        If _comodFiles.UserSettings.Roster.EnableDefaultPHRole.Set Then
            Dim Role As String = _comodFiles.UserSettings.Roster.EnableDefaultPHRole.Value
            If Not (Role = "") Then
                If arrPHParts.Count > 0 Then
                    Dim arrGrouprolecodes = _comodFiles.Groups.GetPayGroupAt(dt).IndexOfRole(Role, Group)
                    If Not (arrGrouprolecodes = -1) Then 'if the role is valid to the group
                        'Lets look for overlapping rosters to this PH
                        For Y = 0 To arrPHParts.Count - 1
                            ' SplitShiftAt inserts pieces only after index R, so walking downwards
                            ' leaves the indexes still to visit unchanged. Inserted pieces are
                            ' checked again for later holiday parts.
                            For R = arrSplits.Count - 1 To 0 Step -1
                                Dim oSplit = arrSplits(R)
                                Dim lMins As Integer = OverlapMinutes(oSplit.StartTime, oSplit.EndTime, arrPHParts(Y).StartDate, arrPHParts(Y).EndDate)
                                If (lMins > 0) Then 'Overlaps
                                    ' Example: split 20:00–02:00 and a part starting at midnight
                                    ' give 120 minutes, so the cut is at 00:00 for 120 minutes. If
                                    ' the split starts inside the part, the cut begins at the
                                    ' split's own start.
                                    If oSplit.StartTime <= arrPHParts(Y).StartDate Then
                                        Call SplitShiftAt(arrSplits, R, Role, arrPHParts(Y).StartDate, lMins)
                                    Else
                                        Call SplitShiftAt(arrSplits, R, Role, oSplit.StartTime, lMins)
                                    End If
                                End If
                                oSplit = Nothing
                            Next R
                        Next Y
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the window from dt lasting intLengthInMinutes the role Role. The rest keeps the
    ''' original role, department, end shift type and Opt. A zero length or a Nothing list is
    ''' ignored.
    ''' </summary>
    Public Sub SplitShiftAt(ByRef arrSplits As APIIDList(Of Roster.Split), ByVal index As Integer, ByVal Role As String, ByVal dt As Date, ByVal intLengthInMinutes As Integer)
        If intLengthInMinutes = 0 Then Return
        If arrSplits Is Nothing Then Return

        Dim oOriginal As Roster.Split = arrSplits(index)

        ' The window covers the whole split (e.g. 08:00–12:00 with 240 minutes), so the split is
        ' only relabelled and nothing is inserted.
        If intLengthInMinutes = (oOriginal.EndTime - oOriginal.StartTime).TotalMinutes Then
            oOriginal.Role = Role

        ElseIf dt = oOriginal.StartTime Then
            ' The window starts at the split start. Example: 08:00–12:00, dt 08:00, 60 minutes
            ' gives the original as 08:00–09:00 with Role and a new 09:00–12:00 piece with the old
            ' role.
            Dim oNewSplit1 As New Roster.Split
            oNewSplit1.StartTime = dt.AddMinutes(intLengthInMinutes)
            oNewSplit1.EndTime = oOriginal.EndTime
            oNewSplit1.Role = oOriginal.Role
            oNewSplit1.Department = oOriginal.Department
            oNewSplit1.EndShiftType = oOriginal.EndShiftType
            oNewSplit1.Opt = oOriginal.Opt

            oOriginal.EndTime = dt.AddMinutes(intLengthInMinutes)
            oOriginal.Role = Role

            arrSplits.Insert(index + 1, oNewSplit1)

        ElseIf dt.AddMinutes(intLengthInMinutes) = oOriginal.EndTime Then
            Dim oNewSplit2 As New Roster.Split
            oNewSplit2.StartTime = dt
            oNewSplit2.EndTime = oOriginal.EndTime
            oNewSplit2.Role = oOriginal.Role
            oNewSplit2.Department = oOriginal.Department
            oNewSplit2.Role = Role
            oNewSplit2.EndShiftType = oOriginal.EndShiftType
            oNewSplit2.Opt = oOriginal.Opt

            oOriginal.EndTime = dt

            arrSplits.Insert(index + 1, oNewSplit2)

        Else
            ' The window sits inside the split, giving three pieces. Example: 08:00–17:00, dt
            ' 12:00, 60 minutes gives 08:00–12:00 old, 12:00–13:00 Role and 13:00–17:00 old.
            Dim oNewSplit3 As New Roster.Split
            oNewSplit3.StartTime = oOriginal.StartTime
            oNewSplit3.EndTime = oOriginal.EndTime
            oNewSplit3.Role = oOriginal.Role
            oNewSplit3.Department = oOriginal.Department
            oNewSplit3.Role = Role
            oNewSplit3.EndShiftType = oOriginal.EndShiftType
            oNewSplit3.Opt = oOriginal.Opt

            Dim oNewSplit4 As New Roster.Split
            oNewSplit4.StartTime = oOriginal.StartTime
            oNewSplit4.EndTime = oOriginal.EndTime
            oNewSplit4.Role = oOriginal.Role
            oNewSplit4.Department = oOriginal.Department
            oNewSplit4.EndShiftType = oOriginal.EndShiftType
            oNewSplit4.Opt = oOriginal.Opt

            oNewSplit3.StartTime = dt
            oNewSplit3.EndTime = dt.AddMinutes(intLengthInMinutes)
            oNewSplit4.StartTime = dt.AddMinutes(intLengthInMinutes)

            ' The original end is trimmed only after both copies are made, so the last piece keeps
            ' the original end time.
            oOriginal.EndTime = dt

            ' Inserting at index+1 and then index+2 keeps the pieces in time order straight after
            ' the original.
            arrSplits.Insert(index + 1, oNewSplit3)
            arrSplits.Insert(index + 2, oNewSplit4)
        End If

        oOriginal = Nothing

    End Sub

    ''' <summary>
    ''' Returns False only when ReadWithStaff fails; otherwise returns True once the editor is
    ''' loaded.
    ''' </summary>
    Public Function InitialiseRoster(ByVal dt As Date, Optional rosterin As ObsaTo.Core.Roster = Nothing) As Boolean

        Dim bResult As Boolean = False
        Dim lstTopGrid As New List(Of String)

        Dim intDayIndex As Integer
        ' Builds 14 headers for a fortnightly roster, otherwise 7. Each header is the date plus
        ' the first three letters of the weekday name, e.g. "Mon".
        For intDayIndex = 0 To If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)
            lstTopGrid.Add(dt.AddDays(intDayIndex).ToString("dd/MM/yyyy") & " (" & dt.AddDays(intDayIndex).DayOfWeek.ToString.Substring(0, 3) & ")")
        Next intDayIndex

        scrDays.SetItems(lstTopGrid)

        Using oDelay As New DelayCursor(Me)
            App.RosterHelpers.IsReadOnly = False

            _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me.ParentForm, (dt.Year).ToString, False, False)

            BlockCallsToRefreshMe()

            SetRosterWeek(modEnums.enumRosterType.NORMAL_ROSTER, dt)

            Dim bReadOnly As Boolean = False

            If rosterin Is Nothing Then
                If _comodFiles.GarviDex.AllowRosterUpdateAfterConfirmed Then
                    If Not ReadWithStaff(Me.ParentForm, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), GeneratedRoster, CurrentRoster, _comodFiles.StaffAPI, False) Then
                        ' On failure, unblocks refreshes and restores the cursor before returning
                        ' False.
                        UnblockCallsToRefreshMe(False)
                        Me.Cursor = Cursors.Default
                        Return False
                    End If
                    App.RosterHelpers.CurrentStaff = ConvertToclStaffForPrinting(_comodFiles.StaffAPI)
                Else
                    If Not ReadWithStaff(Me.ParentForm, WelroDex.Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), GeneratedRoster, CurrentRoster, _comodFiles.StaffAPI, False) Then
                        UnblockCallsToRefreshMe(False)
                        Me.Cursor = Cursors.Default
                        Return False
                    End If
                    App.RosterHelpers.CurrentStaff = ConvertToclStaffForPrinting(_comodFiles.StaffAPI)

                    TimesheetUtilsv2_0.modAPITimesheetv2_0.Read(Me.ParentForm, WelroDex.Cloud.Session.modSession.Username, TimesheetType.ORIGINAL, App.RosterHelpers.RosterDate, App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), Nothing, _timesheet, False)
                    _submittedRecord = ConvertToclSubmittedForPrinting(App.RosterHelpers.RosterDate, _timesheet, False, Nothing)
                End If
            Else
                ' A supplied roster is editable. CurrentRoster is built from it with APIClone when
                ' FASTER is set, otherwise by a JSON round trip. GeneratedRoster becomes a new
                ' Roster over the same dates.
                _isEditable = True
                If FASTER Then
                    CurrentRoster = APIClone(Of ObsaTo.Core.Roster)(rosterin)
                Else
                    CurrentRoster = JSONDeserialise(Of ObsaTo.Core.Roster)(JSONSerialise(rosterin))
                End If
                GeneratedRoster = New ObsaTo.Core.Roster(CurrentRoster.StartDate, CurrentRoster.EndDate)
            End If

            ' bReadOnly is False here, so this permission test alone decides it: read-only for a
            ' non-admin with DENY_MODIFY_ROSTERS allowed.
            bReadOnly = bReadOnly OrElse (Not _comodFiles.Access.IsAdmin() AndAlso _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_ROSTERS))

            If _comodFiles.Access.LoadAllSites Then
                ' The entry list is replaced before LoadSitesAndSettings fills it for the roster
                ' date.
                App.RosterHelpers.RosterEntries = New List(Of App.RosterHelpers.RosterEntry)
                LoadSitesAndSettings(App.RosterHelpers.RosterDate)
            End If

            Call InitialiseRoster(modEnums.enumRosterType.NORMAL_ROSTER, bReadOnly, 0, "", True)

            ' A roster passed in is marked as changed.
            If rosterin IsNot Nothing Then
                mbChangedForNewLook = True
            End If

            FixSplitDepartment()

            populateLeave()

            LoadEightOrFourWeekBaseTS()

            _comodLockForm.ForceReEnableControls(Nothing)

            ' Undo history is reset and the snapshot is taken only after all loading above, so
            ' both start from the loaded roster.
            _comodMain.rstUndoRedo.Reset()

            SaveSnapshotRoster()

            lblPublished.Visible = (App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER)
            lblPublished.Text = "" & If(AreAllDaysPublished(), "", "")

            ' The first confirmed day found limits an enabled finalise button to system engineers;
            ' a disabled button stays disabled.
            For intDay As Integer = 0 To 13
                If _submittedRecord.DayIsConfirmed(intDay) Then
                    If nlbtnFinalise.Enabled Then
                        nlbtnFinalise.Enabled = _comodFiles.Access.LoggedInAsSystemEngineer()
                    End If
                    Exit For
                End If
            Next intDay

            ' A finalised roster shows the lock style and disables add, copy, undo and redo.
            ' Finalise stays enabled only if it was already enabled and CanUnfinalise allows it.
            If CurrentRoster.Finalised Then
                If nlbtnFinalise.Enabled Then
                    nlbtnFinalise.Enabled = _comodFiles.Access.CanUnfinalise
                End If
                nlbtnFinalise.Text = ""
                nlbtnFinalise.Style = NewButton.NewButtonStyle.LOCK
                nbtAdd.Enabled = False
                btnCopyFrom.Enabled = False
                nbtRedo.Enabled = False
                nbtUndo.Enabled = False
            End If

            UnblockCallsToRefreshMe(False)
        End Using

        ' Restores the last by-employee view choice once the cursor scope has ended.
        ExtSetRosterByEmployee(_comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee)

        Dim bIsPH As Boolean = False
        ' The holiday label is shown only for a normal roster whose currently selected day is a
        ' public or local holiday.
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
            bIsPH = IsPublicHoliday(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex()), _comodFiles.PubHols, _comodFiles.LocHols, True)
        End If
        lbPublicHoliday.Visible = bIsPH

        bResult = True
        Return bResult

    End Function
End Class
End Namespace
