' Sets the form up to show one roster period: it decides read-only mode from the user's
' permissions, builds the period's timesheet, builds the roster grid, restores the
' roster-by-employee view, reveals the roster panels, loads leave and sets the status label. The
' read-only flag is set before the buttons are enabled, and the timesheet and submitted data are
' prepared before BuildRoster runs.
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports WelroDex.TimesheetUtilsv2_0

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits System.Windows.Forms.Form



    Public Sub ShowRoster(ByVal pdWkStart As Date, ByVal pbCancelled As Boolean, ByVal pdFortnightStart As Date, ByVal pbPublished As Boolean, ByVal pbIsConfirmed As Boolean, ByVal psRosterName As String)

        Dim bRosterIsRO As Boolean

        With Me

            ' Admins always get an editable roster; other users are read-only when the
            ' DENY_MODIFY_ROSTERS check returns true.
            If IsAdminUser(_comodFiles.Access) Then
                bRosterIsRO = False
            Else
                bRosterIsRO = IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_MODIFY_ROSTERS)
            End If
            App.RosterHelpers.IsReadOnly = bRosterIsRO

            SetButtonEnabled(GetEditButton(Me), Not App.RosterHelpers.IsReadOnly)
            SetButtonEnabled(GetSaveButton(Me), Not App.RosterHelpers.IsReadOnly)

            SetRosterDate(modEnums.enumRosterType.NORMAL_ROSTER, pdWkStart)

            _submittedRoster = New clSubmitted()

            ' The end date is inclusive: a start on the 1st ends on the 14th for fortnightly
            ' rosters and on the 7th otherwise.
            _timesheet = New ObsaTo.Core.Timesheet(pdWkStart, pdWkStart.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))

            ' Only when edits after confirmation are disallowed and the roster is normal does the
            ' empty submitted roster get replaced by one converted from the timesheet just read.
            If Not _comodFiles.GarviDex.AllowRosterUpdateAfterConfirmed AndAlso App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then

                Dim bSuccess24 As Boolean

                ReadSubmittedOrTimesheet(CType(GetControlParent(Me), Form), modSession.Username, pdWkStart, _timesheet, _submittedRoster, True, True, bSuccess24, False)

                _submittedRoster = modAPITimesheetv2_0.ConvertToclSubmittedForPrinting(pdWkStart, _timesheet, False, Nothing)

            End If

            BuildRoster(pdWkStart, pbCancelled, pdFortnightStart, psRosterName, pbIsConfirmed, pbPublished)

            FixSplitDepartment2(GetFormInstance(Me))
            App.RosterHelpers.IsLocked = True

            .Text = GetRotatingWeekLabel()

            ' The flag is set only while the checkbox is changed in code; the saved view is then
            ' applied to the roster and pays controls directly.
            _isLoaded2 = True
            SetCheckBoxChecked(GetRosterByEmployeeCheckBox(Me), _comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee)
            _isLoaded2 = False

            ApplyRosterByEmployee(GetRosterControl(), _comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee)
            CType(GetPaysControl(Me), uctPays).ExtSetRosterByEmployee(_comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee)

            SetControlVisible(GetRosterDatePanel(Me), Not IsCheckBoxChecked(chkRosterByEmployee))

            LoadDepartments()

            CType(GetWelcomeControl(Me), Control).Visible = False
            SetControlEnabled(GetRosterToolbar(Me), True)
            SetControlVisible(GetRosterGridPanel(Me), True)
            SetControlVisible(GetDepartmentPanel(Me), True)
            CType(GetFormInstance(Me), ILeaveView).Visible = True

            DeleteRosterFile(True)

            _isLoading = True

            ' Leave is loaded for the calendar year of the start date only.
            _comodMain.LoadLeaveDates(App.RosterHelpers.CurrentStaff, Me, CStr(ConvertIntToString(pdWkStart.Year)), False, True)

            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                ' The start date is copied onto the current roster before PopulateLeave runs.
                _currentRoster.RosterStartDate = App.RosterHelpers.RosterDate
                PopulateLeave(GetFormInstance(Me))
            End If

            RefreshRosterReferences(True)

            SetControlVisible(lblPublished, App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER)

            ' The label text is a fixed prefix plus one of two strings, chosen by whether any day
            ' is published.
            SetControlText(GetStatusLabel(Me), ConcatTwoStrings(LoadResourceString(777554), If(HasPublishedDay(), LoadResourceString(777620), LoadResourceString(777580))))

            ' With a form height of 600 and a label height of 20, the top is 579 when the skin is
            ' ready and 540 otherwise.
            SetControlTop(GetStatusLabel(Me), GetControlHeight(Me) - GetHeightOfControl(lblPublished) - If(Helpers2.SkinModule.IsSkinReady, 1, 40))
            SetControlLeft(GetStatusLabel(Me), lblLastModified.Right + 15)

            ' This repeats the read-only test from above, so the notice appears only when the
            ' roster opened read-only.
            If Not IsAdminUser(_comodFiles.Access) AndAlso IsActionAllowed(_comodFiles.Access, enumUserPerm.DENY_MODIFY_ROSTERS) Then
                ShowMessage(Me, LoadResourceString(777652), LoadResourceString(143256), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

        End With

    End Sub

End Class
End Namespace
