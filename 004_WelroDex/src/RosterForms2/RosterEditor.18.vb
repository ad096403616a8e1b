' Copies one staff member's shifts for the current roster period onto another eligible employee,
' keeps the finalised-roster list in step with the current roster, and orders departments by their
' position in the department combo. CopyShiftsToEmployee first gathers the departments, roles and
' qualifications used by the displayed staff member's shifts over 7 or 14 days from the roster
' date. It then keeps the other non-terminated staff who hold all of them and offers those in a
' selection dialog. Finally it overwrites or clears the chosen employee's splits day by day.
' UpdateFinalisedRosters adds or removes a finalised entry, keyed by template name for non-normal
' rosters and by start date for normal ones.
Imports ObsaTo
Imports WelroDex

Namespace RosterForms2
Partial Friend Class RosterEditor
    Inherits WelroDex.uctRosterAPIv2_0

    ''' <summary>
    ''' Handler for copying shifts; it changes CurrentRoster in place and only marks the roster
    ''' changed if the user confirms the dialog.
    ''' </summary>
    Private Sub CopyShiftsToEmployee(sender As Object, e As EventArgs)
        Dim lstEmployees As SortedList(Of String, String)
        Dim lstDeps As List(Of String), lstRoles As List(Of String), lstQuals As List(Of String)
        Dim dtStart As Date
        Dim iStaffIndex As Integer, iLastDay As Integer, iDayIndex As Integer, iShiftIndex As Integer, iSplitIndex As Integer, iQualIndex As Integer
        Dim iEmpIndex As Integer, lstStaffDeps As List(Of String), bDepartmentsOk As Boolean, iDepIndex As Integer
        Dim oPayGroup As clGroups.clPayGroup, bRolesOk As Boolean, bQualsOk As Boolean, iRoleIndex As Integer
        Dim bFound As Boolean, iAllowance As Integer, iStaffQualIndex As Integer
        Dim selectEmp As frmNewLookSelectEmployee
        Dim iCopyDayIndex As Integer, iLastCopyDay As Integer, iSourceShiftIndex As Integer, sStaffCode As String
        Dim iTargetShiftIndex As Integer, iOldShiftIndex As Integer, iItemIndex As Integer
        Dim oShift As ObsaTo.Core.Roster.Shift

        lstEmployees = New SortedList(Of String, String)
        lstDeps = New List(Of String)
        lstRoles = New List(Of String)
        lstQuals = New List(Of String)
        dtStart = App.RosterHelpers.RosterDate

        ' The source staff member is found from the title of the record shown in the days scroll
        ' bar; if no staff code matches, the handler returns without showing anything.
        iStaffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, CStr(ConvertToString(GetRecordTitle(GetDaysScrollBar(Me)))), True)
        If iStaffIndex = -1 Then Exit Sub
        ' Day offsets run 0 to iLastDay inclusive, so a fortnightly roster covers 14 days from
        ' dtStart and a weekly one covers 7.
        If _comodFiles.GarviDex.FortnightlyRoster = True Then
            iLastDay = 13
        Else
            iLastDay = 6
        End If

        'first, make a list of departments, roles and qualifications of the selected staff
        For iDayIndex = 0 To iLastDay Step 1
            ' GetDayValue yields the index of this staff member's shift on that day, or -1 when
            ' they have none, in which case the day adds no requirements.
            iShiftIndex = GetDayValue(CurrentRoster.Days(dtStart.AddDays(iDayIndex)), GetStaffCode(_comodFiles.StaffAPI.Items(iStaffIndex)))
            If iShiftIndex <> -1 Then
                With CurrentRoster.Days(dtStart.AddDays(iDayIndex)).Shifts(iShiftIndex)
                    For iSplitIndex = 0 To .Splits.Count - 1 Step 1
                        ' Empty department or role names are skipped and duplicates are kept once,
                        ' so a split with no department imposes no department requirement.
                        If lstDeps.Contains(.Splits(iSplitIndex).Department) = False AndAlso .Splits(iSplitIndex).Department <> "" Then
                            lstDeps.Add(.Splits(iSplitIndex).Department)
                        End If
                        If lstRoles.Contains(.Splits(iSplitIndex).Role) = False AndAlso .Splits(iSplitIndex).Role <> "" Then
                            lstRoles.Add(.Splits(iSplitIndex).Role)
                        End If
                    Next        'Splits
                    ' A shift may have no qualification list at all; unlike departments and roles,
                    ' empty qualification strings are not filtered out.
                    If .Qualifications IsNot Nothing Then
                        For iQualIndex = 0 To .Qualifications.Count - 1 Step 1
                            If lstQuals.Contains(CStr(ConvertToString(.Qualifications(iQualIndex)))) = False Then
                                lstQuals.Add(CStr(ConvertToString(.Qualifications(iQualIndex))))
                            End If
                        Next
                    End If
                End With
            End If
        Next

        'build a list of staff who can take these shifts
        For iEmpIndex = 0 To GetStaffCount(_comodFiles.StaffAPI.Items) - 1 Step 1
            ' Candidates exclude the source staff member and anyone with a termination date set.
            If GetStaffCode(_comodFiles.StaffAPI.Items(iEmpIndex)) <> _comodFiles.StaffAPI.Items(iStaffIndex).Code AndAlso _comodFiles.StaffAPI.Items(iEmpIndex).TerminationDate.Set = False Then
                lstStaffDeps = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetDepartments(_comodFiles.StaffAPI.Items(iEmpIndex), Cloud.Session.modSession.Username)
                bDepartmentsOk = True
                ' Every collected department must appear in the candidate's departments for the
                ' current user; an empty lstDeps lets every candidate pass this check.
                For iDepIndex = 0 To lstDeps.Count - 1 Step 1
                    If lstStaffDeps.Contains(lstDeps(iDepIndex)) = False Then
                        bDepartmentsOk = False
                        Exit For
                    End If
                Next
                If bDepartmentsOk = True Then
                    ' The pay group set is taken as at Now, not at the roster date, and is fetched
                    ' again for each candidate that passes the department check.
                    oPayGroup = CType(GetGroupAt(_comodFiles.Groups, Now), clGroups.clPayGroup)
                    bRolesOk = True
                    For iRoleIndex = 0 To GetStringListCount(lstRoles) - 1 Step 1
                        ' A role passes if the candidate's pay group has it, or if an allowance's
                        ' name matches it exactly; one unmatched role rejects the candidate.
                        If oPayGroup.IndexOfRole(lstRoles(iRoleIndex), _comodFiles.StaffAPI.Items(iEmpIndex).PayGroup) = -1 Then
                            'not a role of the pay group, it may be an allowance
                            bFound = False
                            For iAllowance = 0 To GetAllowanceCount(_comodFiles.SiteSettings.Allowances) - 1 Step 1
                                If _comodFiles.SiteSettings.Allowances(iAllowance).Name = lstRoles(iRoleIndex) Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                            If bFound = False Then
                                bRolesOk = False
                                Exit For
                            End If
                        End If
                    Next
                    bQualsOk = True
                    ' Each collected qualification must be a key in the candidate's site
                    ' qualifications for the current user.
                    If GetStringListCount(lstQuals) > 0 Then
                        For iStaffQualIndex = 0 To GetStringListCount(lstQuals) - 1 Step 1
                            If _comodFiles.StaffAPI.Items(iEmpIndex).SiteInfo(Cloud.Session.modSession.Username).Qualifications.ContainsKey(lstQuals(iStaffQualIndex)) = False Then
                                bQualsOk = False
                                Exit For
                            End If
                        Next
                    End If
                    If bDepartmentsOk = True AndAlso bRolesOk = True AndAlso bQualsOk = True Then
                        ' Keys are staff codes, so the dialog list is ordered by code, and
                        ' SortedList.Add throws if the same code is added twice.
                        lstEmployees.Add(GetStaffCode(_comodFiles.StaffAPI.Items(iEmpIndex)), StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Cloud.Session.modSession.Username, _comodFiles.StaffAPI.Items(iEmpIndex), Not _comodFiles.LocOpts.ShowSurnameLast, True, _comodMain.UsingXero(False), IsPayrollMode(), False, False, False, False))
                    End If
                End If
            End If
        Next

        ' Only the filtered candidates are offered; the dialog result must be Yes for any copying
        ' to happen.
        selectEmp = New frmNewLookSelectEmployee(scrDays(False), lstEmployees)
        If ShowFormDialogOwned(selectEmp, Me) = DialogResult.Yes Then
            If _comodFiles.GarviDex.FortnightlyRoster = True Then
                iLastCopyDay = 13
            Else
                iLastCopyDay = 6
            End If
            'loop through days, copying the splits to the chosen staff
            For iCopyDayIndex = 0 To iLastCopyDay Step 1
                iSourceShiftIndex = GetDayValue(CurrentRoster.Days(dtStart.AddDays(iCopyDayIndex)), _comodFiles.StaffAPI.Items(iStaffIndex).Code)
                ' The chosen staff code is read back from the dialog's employee combo on every day
                ' of the loop.
                sStaffCode = CStr(GetComboChoice(GetEmployeeList(selectEmp)))
                ' On a day where the source has no shift, the target keeps its shift object but
                ' loses all its splits, so the target's week ends up matching the source's empty
                ' days.
                If iSourceShiftIndex = -1 Then
                    iOldShiftIndex = GetDayValue(CurrentRoster.Days(dtStart.AddDays(iCopyDayIndex)), sStaffCode)
                    If iOldShiftIndex <> -1 Then
                        CurrentRoster.Days(dtStart.AddDays(iCopyDayIndex)).Shifts(iOldShiftIndex).Splits.Clear()
                    End If
                Else
                    iTargetShiftIndex = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(CurrentRoster.Days(dtStart.AddDays(iCopyDayIndex)), sStaffCode)
                    ' If the target has no shift that day, a new shift is created for their code
                    ' holding a clone of the source's splits and appended to the day.
                    If iTargetShiftIndex = -1 Then
                        oShift = New ObsaTo.Core.Roster.Shift()
                        oShift.StaffCode = sStaffCode
                        oShift.Splits = _comodMain.Clone(Of ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split))(CurrentRoster.Days(dtStart.AddDays(iCopyDayIndex)).Shifts(iSourceShiftIndex).Splits)
                        CurrentRoster.Days(dtStart.AddDays(iCopyDayIndex)).Shifts.Add(oShift)
                    Else
                        ' An existing target shift has its whole split list replaced, so any
                        ' splits it had before are discarded rather than merged.
                        CurrentRoster.Days(dtStart.AddDays(iCopyDayIndex)).Shifts(iTargetShiftIndex).Splits = _comodMain.Clone(Of ObsaTo.Core.APIIDList(Of ObsaTo.Core.Roster.Split))(CurrentRoster.Days(dtStart.AddDays(iCopyDayIndex)).Shifts(iSourceShiftIndex).Splits)
                    End If
                End If
            Next
            ' The confirmation text comes from the indexed object store rather than a literal
            ' string.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(GetObjectByIndex(214666)), MsgBoxStyle.OkOnly, Nothing)
            ' The changed flag is raised here so the edit is recorded even when the page search
            ' below finds no match.
            mbChangedForNewLook = True
            ' This moves to the chosen employee's page. The changed flag is set whether or not
            ' that page is found.
            For iItemIndex = 0 To GetRecordIndex(scrDays) Step 1
                If scrDays.Items(iItemIndex) = selectEmp.nlcbEmployees.Text Then
                    ' The panel jumps to the matching page and the handler exits at the first
                    ' match.
                    CType(GetDaysScrollBar(Me), ClientControls.ButtonListPanel).ShowPage(True, iItemIndex)
                    mbChangedForNewLook = True
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' records the current roster as finalised, or removes its finalised entry
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateFinalisedRosters()
        Dim selectedStaffDates As clFinalisedRosters.Dates
        Dim iRosterIndex As Integer

        If CurrentRoster.Finalised = True Then
            selectedStaffDates = New clFinalisedRosters.Dates()
            ' A non-normal roster is identified only by its template name, taken from the
            ' department filter, with no start date.
            If App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then
                selectedStaffDates.RosterStartDate = Nothing
                selectedStaffDates.TemplateName = App.RosterHelpers.DepartmentFilter
                ' The entry is added only if that template is not already finalised, so repeated
                ' calls do not create duplicates.
                If IsTemplateFinalised(_comodFiles.FinalisedRosters, selectedStaffDates.TemplateName) = False Then
                    _comodFiles.FinalisedRosters.Add(selectedStaffDates)
                End If
            Else
                ' A normal roster is identified by its start date and is likewise added only once.
                selectedStaffDates.RosterStartDate = App.RosterHelpers.RosterDate
                If IsDateFinalised(_comodFiles.FinalisedRosters, selectedStaffDates.RosterStartDate) = False Then
                    _comodFiles.FinalisedRosters.Add(selectedStaffDates)
                End If
            End If
        Else
            ' The list is scanned from the end so removing an entry does not shift indexes still
            ' to be visited; only the first match found is removed before the loop stops.
            For iRosterIndex = GetFinalisedDateCount(_comodFiles.FinalisedRosters) - 1 To 0 Step -1
                If App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then
                    If _comodFiles.FinalisedRosters(iRosterIndex).TemplateName = App.RosterHelpers.DepartmentFilter Then
                        RemoveFinalisedDate(_comodFiles.FinalisedRosters, iRosterIndex)
                        Exit For
                    End If
                ElseIf _comodFiles.FinalisedRosters(iRosterIndex).RosterStartDate = App.RosterHelpers.RosterDate Then
                    _comodFiles.FinalisedRosters.RemoveAt(iRosterIndex)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns a negative, zero or positive value like a Comparison, by comparing the two
    ''' departments' combo indexes. For example, A at index 2 and B at index 5 gives 2.CompareTo(5)
    ''' = -1, so A sorts first. If B is not in the list, IndexOf returns -1 and any found A compares
    ''' greater.
    ''' </summary>
    Private Function CompareDepartmentOrder(sDepartmentA As String, sDepartmentB As String) As Integer
        Dim iIndexA As Integer
        iIndexA = FindComboItemIndex(cboDepartments.Items, sDepartmentA)
        Return iIndexA.CompareTo(cboDepartments.Items.IndexOf(sDepartmentB))
    End Function
End Class
End Namespace
