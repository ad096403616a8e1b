' Copies one roster day's shifts onto the day currently shown, limited to the departments in the
' active filter, where an empty filter means every department. The destination day is cleared
' first. Each qualifying source shift is then matched to a destination shift by staff code, or to
' an open shift when names are not copied, and its in-filter splits are moved to the new date. A
' leave role in a copied split brings up one yes/no prompt, and a yes strips leave roles from the
' destination day after copying. On normal rosters whose business hours span at least 24 hours,
' the copied splits are trimmed against the staff member's previous and next days, and then the
' leave view and roster display are refreshed.
Imports ObsaTo.Core
Imports App
Imports Rostering.Calculations
Imports MessageDialogs

Namespace WelroDex
Partial Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

    ' Department mutli select for copy paste should keep the selection for the next copy paste 


    Public Sub ExtCopyDay(ByVal CopyFromDayIndex As Integer, ByVal CopyNames As Boolean) Implements RosterForms.RosterForm.ILeaveView.ExtCopyDay, RosterDayPicker.DayPickerForm.IDayCopyTarget.ExtCopyDay

        ' The pay group is taken for the destination date. It resolves role names both for the
        ' leave prompt and for the later leave removal.
        Dim PGp As clGroups.clPayGroup
        PGp = _comodFiles.Groups(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex()))

        Dim dtCopyFrom As Date
        Dim dtCopyTo As Date

        ' Round-tripping through a short date string drops any time part, so the value matches the
        ' day key used by mRoster.Days.
        dtCopyTo = CDate(RosterHelpers.RosterDate.AddDays(Me.GetCurrentDayIndex()).ToShortDateString)

        Dim bolRemoveLeave As Boolean = False
        Dim ShowBox As Boolean = False

        RosterCalculations2.Clear(mRoster.Days(dtCopyTo), msNewDepartmentFilter)

        dtCopyFrom = CDate(RosterHelpers.RosterDate.AddDays(CopyFromDayIndex).ToShortDateString)

        Dim bolNext As Boolean
        Dim NewShift As Integer

        ' A shift qualifies when it has no splits and its staff member is in a filtered
        ' department, or when any split's department passes the filter. For example, with filter
        ' {Kitchen}, a shift with Bar and Kitchen splits qualifies, but only the Kitchen split is
        ' copied.
        For j As Integer = 0 To mRoster.Days(dtCopyFrom).Shifts.Count - 1

            bolNext = False

            With mRoster.Days(dtCopyFrom).Shifts(j)

                If .Splits.Count = 0 Then
                    If _comodMain.InDepartment(.StaffCode, msNewDepartmentFilter) Then
                        bolNext = True
                    End If
                End If

                For x As Integer = 0 To .Splits.Count - 1
                    If msNewDepartmentFilter.Count = 0 OrElse msNewDepartmentFilter.Contains(.Splits(x).Department) Then
                        bolNext = True
                        Exit For
                    End If
                Next

                If bolNext Then

                    ' Without names the splits go to a new open shift, so the staff member's own
                    ' shift keeps its name.
                    Dim tDestinationShift As Roster.Shift = RosterCalculations2.FindOrAddShift(mRoster.Days(dtCopyTo), If(CopyNames, mRoster.Days(dtCopyFrom).Shifts(j).StaffCode, ""))

                    For x As Integer = 0 To .Splits.Count - 1

                        If msNewDepartmentFilter.Count = 0 OrElse msNewDepartmentFilter.Contains(.Splits(x).Department) Then

                            ' The value -1 means no role was found. It stays -1 when the shift has
                            ' no staff code or the code is not in the current staff.
                            NewShift = -1

                            If .Splits(x).Role <> "" Then

                                If .StaffCode <> "" Then
                                    Dim iStaff As Integer = GetStaffIndex(RosterHelpers.CurrentStaff, .StaffCode, True)
                                    If iStaff <> -1 Then NewShift = PGp.IndexOfRole(.Splits(x).Role, RosterHelpers.CurrentStaff(iStaff).PayGroup)
                                End If

                                If NewShift <> -1 Then
                                    If PGp.Roles(NewShift).IsLeave Then
                                        ' ShowBox makes sure the question is asked at most once
                                        ' per copy, so after a No, later leave splits are copied
                                        ' without asking. Exit For leaves only the split loop, and
                                        ' this shift's splits are still copied below.
                                        If Not ShowBox Then
                                            ShowBox = True
                                            If MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(1006992), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                                                bolRemoveLeave = True
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If

                            End If

                        End If

                    Next

                    With mRoster.Days(dtCopyFrom).Shifts(j)
                        For i As Integer = 0 To .Splits.Count - 1
                            If msNewDepartmentFilter.Count = 0 OrElse msNewDepartmentFilter.Contains(.Splits(i).Department) Then
                                tDestinationShift.Splits.Add(MoveSplitToNewDay(.Splits(i), dtCopyFrom, dtCopyTo))
                            End If
                        Next
                    End With

                    ' Open shifts skip this step. When business hours span at least 24 hours,
                    ' copied splits can overlap the same person's shifts on the neighbouring days,
                    ' so those spans are subtracted from the copied splits.
                    If tDestinationShift.StaffCode <> "" Then
                        If RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER AndAlso _comodMain.BusinessHoursSpanAtLeast24Hours(_comodFiles.GarviDex) Then
                            Dim PrevDayShift As Roster.Shift = GetPrevDayInfo(tDestinationShift.StaffCode, Me.GetCurrentDayIndex())
                            RosterHelpers.SubtractListSplits(tDestinationShift.Splits, PrevDayShift.Splits)
                            Dim NextDayShift As Roster.Shift = GetNextDayInfo(tDestinationShift.StaffCode, GetCurrentDayIndex())
                            RosterHelpers.SubtractListSplits(tDestinationShift.Splits, NextDayShift.Splits)
                        End If
                    End If

                End If

            End With

        Next

        ' This runs after all copying, so leave roles are cleared across the whole destination day
        ' and not only on the shift that raised the prompt. It still touches only splits in
        ' filtered departments on named shifts.
        If bolRemoveLeave Then

            Dim LeaveRole As Integer

            For j As Integer = 0 To mRoster.Days(dtCopyTo).Shifts.Count - 1

                With mRoster.Days(dtCopyTo).Shifts(j)

                    For h As Integer = 0 To .Splits.Count - 1

                        If msNewDepartmentFilter.Count = 0 OrElse msNewDepartmentFilter.Contains(.Splits(h).Department) Then

                            LeaveRole = -1

                            If .Splits(h).Role <> "" Then

                                If .StaffCode <> "" Then
                                    LeaveRole = PGp.IndexOfRole(.Splits(h).Role, RosterHelpers.CurrentStaff(GetStaffIndex(RosterHelpers.CurrentStaff, .StaffCode, True)).PayGroup)
                                End If

                                If LeaveRole <> -1 Then
                                    If PGp.Roles(LeaveRole).IsLeave Then
                                        If bolRemoveLeave Then
                                            ' Only the role is blanked, so the split itself stays
                                            ' on the shift.
                                            .Splits(h).Role = ""
                                        End If
                                    End If
                                End If

                            End If

                        End If

                    Next

                End With

            Next

        End If

        populateLeave()

        RefreshCopiedRoster()

    End Sub

End Class
End Namespace
