' Sets up the roster editor for a normal roster, a rotating roster or a template, and builds its
' window caption. InitialiseRoster loads public holidays for normal rosters and sets read-only,
' lock and type state on the shared App.RosterHelpers. It then configures buttons and the caption
' per roster type, restores sort, view and cost options from local options, and ends by warning
' about restricted permissions or a start-day mismatch. RefreshRosterDays runs during that setup
' and fetches neighbouring days only in one case before rebinding the roster objects.
' BuildRosterCaption needs RosterDate to be set on App.RosterHelpers first.
Imports WelroDex
Imports WelroDex.RosterUtilsv2_0.modAPIRosterv2_0

Namespace RosterForms2
Partial Friend Class RosterEditor

    Inherits uctRosterAPIv2_0

    ''' <summary>
    ''' Order matters here: holidays are read before RefreshRosterDays runs, roster type and lock
    ''' are stored on App.RosterHelpers before later steps read them, and the permission and
    ''' start-day messages come last. Published makes the editor read-only, which disables Save and
    ''' Close. RECORDCHANGES only decides whether the changed flag is reset near the end.
    ''' </summary>
    Private Sub InitialiseRoster(ByVal roType As modEnums.enumRosterType, ByVal Published As Boolean, ByVal rostWeek As Integer, ByVal rostName As String, ByVal RECORDCHANGES As Boolean)

        Dim rosterText As String
        Dim rotType As modEnums.enumRosterType
        Dim StartingWeekDay As Integer

        ' Only normal rosters read the general and then the local public holidays; rotating
        ' rosters and templates skip both reads.
        If roType = modEnums.enumRosterType.NORMAL_ROSTER Then

10191:       Call _comodSerialise.ReadPubHols(Nothing, "", False, True, True, True, True)

        End If

        If roType = modEnums.enumRosterType.NORMAL_ROSTER Then

10192:       Call _comodSerialise.ReadLocalPubHols(Nothing, False, True, True, True, True)

        End If

        App.RosterHelpers.IsReadOnly = Published

        btnSave.Enabled = Not App.RosterHelpers.IsReadOnly
        nbClose.Enabled = Not App.RosterHelpers.IsReadOnly

        App.RosterHelpers.RosterType = roType
        App.RosterHelpers.IsLocked = True

        ' The Publish caption starts at its default text and is replaced below only when the
        ' current normal roster is already published.
        btnPublish.Text = CStr(GetObjectByIndex(997410))
        btnPublish.Enabled = True

10103:   If roType <> modEnums.enumRosterType.NORMAL_ROSTER Then

10104:       _submittedRecord = New clSubmitted

10114:       _timesheet = New ObsaTo.Core.Timesheet(App.RosterHelpers.RosterDate, App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)))

        End If

10129:   rotType = roType

        Select Case rotType

            Case modEnums.enumRosterType.NORMAL_ROSTER

                Me.Text = BuildRosterCaption()

                ' An unset RosterDate leaves publish visibility and finalise state as they were.
                If App.RosterHelpers.RosterDate <> Nothing Then

10176:               btnPublish.Visible = (_comodFiles.GlobalSettings.Roster.Publish <> modEnums.enmRosterPublishOptions.NO_PUBLISH)

                    If WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.Published(CurrentRoster) Then
                        btnPublish.Text = StringTable.StringTable.GetMessageText(997898)
                    End If

                    ' Admins can always finalise; other users can unless they hold
                    ' DENY_UNFINALISE_ROSTERS.
                    nlbtnFinalise.Enabled = _comodFiles.Access.IsAdmin() OrElse Not _comodFiles.Access.Allowed(enumUserPerm.DENY_UNFINALISE_ROSTERS)

                End If

            Case modEnums.enumRosterType.ROTATING_ROSTER

10133:           App.RosterHelpers.RotationWeek2 = rostWeek

                ' The caption ends with the rotation week passed in as rostWeek, closed by a
                ' bracket.
                Me.Text = GetObjectByIndex(997920) & IIf(_comodFiles.GarviDex.FortnightlyRoster, GetObjectByIndex(246902), StringTable.StringTable.GetMessageText(246926)) & App.RosterHelpers.RotationWeek2 & "]"

                btnPublish.Visible = False
                nlbtnFinalise.Visible = False

            Case modEnums.enumRosterType.TEMPLATE

10137:           App.RosterHelpers.DepartmentFilter = rostName

10141:           Me.Text = App.RosterHelpers.DepartmentFilter & " Shifts"

                btnPublish.Visible = CanPublish

                nlbtnFinalise.Enabled = _comodFiles.Access.IsAdmin() OrElse Not _comodFiles.Access.Allowed(enumUserPerm.DENY_UNFINALISE_ROSTERS)

        End Select

        ' True is passed regardless of the RECORDCHANGES argument; RefreshRosterDays itself
        ' decides whether adjacent days are fetched.
        Call RefreshRosterDays(True)

        Call _comodSerialise.ReadLocOpts(Me.ParentForm, "", "")

10102:   _sortOrder = _comodFiles.LocOpts.Roster.RosterSortingOption

        ExtSort(_sortOrder)

        ' _isLoading brackets the programmatic assignment of the by-employee box, and the view
        ' mode is applied explicitly through ExtSetRosterByEmployee once the flag is cleared. Add
        ' and Copy To are exclusive, with one visible per mode.
        _isLoading = True

        chkRosterByStaffMember.Checked = _comodFiles.LocOpts.Roster.LastSelectedRosterByEmployee
        nbtAdd.Visible = Not chkRosterByStaffMember.Checked
        nbtCopyTo.Visible = chkRosterByStaffMember.Checked

        _isLoading = False

        ExtSetRosterByEmployee(chkRosterByStaffMember.Checked)

        chkCostPerShift.Checked = Not _comodFiles.LocOpts.Roster.HideCosts

        ' Users without SEE_FINANCIALS never see costs, whatever HideCosts says; otherwise the box
        ' follows HideCosts, so the second branch restates the earlier assignment.
        If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then

            chkCostPerShift.Checked = False

        ElseIf Not _comodFiles.LocOpts.Roster.HideCosts Then

10144:       chkCostPerShift.Checked = True

        End If

10177:   Call UpdateHoursAndCostLabels()

        ' Templates and normal rosters get a visible close button labelled Home or Back; rotating
        ' rosters leave the close button alone and hide Delete instead.
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.TEMPLATE Then

10205:       nbClose.Text = "&Home"
10202:       nbClose.Visible = True

        ElseIf App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then

10206:       nbClose.Text = "&Back"
            nbClose.Visible = True

        Else

10203:       btnDelete.Visible = False

        End If

        Call LoadDepartments(True)

        If RECORDCHANGES Then

            Call SetRosterChanged(False)

        End If

9977:    mbChangedForNewLook = False

        ' DayOfWeek counts from Sunday = 0, so subtracting one and wrapping gives a Monday-based
        ' index from Monday 0 to Sunday 6. Example: a roster dated on a Sunday gives -1, which
        ' becomes 6.
        StartingWeekDay = CInt(App.RosterHelpers.RosterDate.DayOfWeek) - 1

        If StartingWeekDay < 0 Then

            StartingWeekDay = 6

        End If

        rosterText = CStr(GetObjectByIndex(37594))

        If roType = modEnums.enumRosterType.ROTATING_ROSTER Then

            rosterText = StringTable.StringTable.GetMessageText(881104)

        ElseIf roType = modEnums.enumRosterType.TEMPLATE Then

            rosterText = CStr(GetObjectByIndex(782056))

        End If

        ' The message only informs the user; the form still opens for users denied roster changes.
        If Not _comodFiles.Access.IsAdmin() AndAlso _comodFiles.Access.Allowed(enumUserPerm.DENY_MODIFY_ROSTERS) Then

            MessageBox.Show(Me, CStr(GetObjectByIndex(997958)) & rosterText & CStr(GetObjectByIndex(998044)) & rosterText & CStr(GetObjectByIndex(17374)), CStr(GetObjectByIndex(143256)), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        End If

        ' The comparison uses the same Monday-based scale as the configured start-day index.
        ' WeekdayName adds one because it numbers days from 1 with Monday first, so index 6 prints
        ' Sunday.
        If StartingWeekDay Mod 7 <> _comodFiles.GarviDex.StartingWeekDayIndex Then

            MessageBox.Show(Me.ParentForm, StringTable.StringTable.GetMessageText(918132) & rosterText & CStr(GetObjectByIndex(998188)) & WeekdayName(StartingWeekDay + 1, False, FirstDayOfWeek.Monday) & CStr(GetObjectByIndex(778172)) & WeekdayName(_comodFiles.GarviDex.StartingWeekDayIndex + 1, False, FirstDayOfWeek.Monday), StringTable.StringTable.GetMessageText(547018), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        End If

        _forceRefresh = True

    End Sub

    Public Function BuildRosterCaption() As String

        Dim rt As String
        Dim r As clSiteSettings.clRotating
        Dim d As TimeSpan
        Dim rw As Integer

        rt = ""
        r = _comodFiles.SiteSettings.RotatingRosters

        If r.Use Then

            ' Days elapsed since the rotation start, counted from RosterDate.
            d = App.RosterHelpers.RosterDate - r.StartDate

            ' \ binds tighter than Mod, and Mod tighter than +, so whole periods are wrapped by
            ' WeekCount and made 1-based. Example: a weekly roster 23 days after StartDate with
            ' WeekCount 3 gives 23 \ 7 = 3, 3 Mod 3 = 0, plus 1 = week 1.
            rw = d.Days \ IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7) Mod r.WeekCount + 1

            rt = " [" & IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(247068), GetObjectByIndex(247056)) & StringTable.StringTable.GetMessageText(4832) & rw.ToString & "]"

        End If

        r = Nothing

        ' While a capture is in progress, the version and site prefix is dropped, leaving the
        ' roster description and any rotation suffix.
        Return If(AppSettings.ControlHelpers.CaptureInProgress, "", BuildAppVersionInfo() & CStr(GetObjectByIndex(5448))) & " roster for " & IIf(_comodFiles.GarviDex.FortnightlyRoster, "fortnight", "week") & " commencing " & Format(App.RosterHelpers.RosterDate, StringTable.StringTable.GetMessageText(247118)) & rt

    End Function

    Private Function BuildAppVersionInfo() As String

        Dim rtn As String

        If AppSettings.ControlHelpers.CaptureInProgress = False Then

            ' The version is joined from the running assembly's Major, Minor, Build and Revision,
            ' followed by the default site name in brackets.
            rtn = My.Application.Info.AssemblyName & " " & My.Application.Info.Version.Major & StringTable.StringTable.GetMessageText(17374) & My.Application.Info.Version.Minor & StringTable.StringTable.GetMessageText(17374) & My.Application.Info.Version.Build & CStr(GetObjectByIndex(51208)) & My.Application.Info.Version.Revision & " [" & App.RosterHelpers.DefaultSiteName & "]"

        Else

            rtn = ""

        End If

        Return rtn

    End Function

    Private Sub RefreshRosterDays(ByVal RECORDCHANGES As Boolean)

        Dim LASTWEEKROS As ObsaTo.Core.Roster.Day
        Dim firstweekros As ObsaTo.Core.Roster.Day

        ' Adjacent days are fetched only for normal rosters whose business hours span at least 24
        ' hours; otherwise the flag is cleared and both day objects stay empty.
        If App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER OrElse Not _comodMain.BusinessHoursSpanAtLeast24Hours(_comodFiles.GarviDex) Then

            RECORDCHANGES = False

        End If

        ' Both day objects are created fresh on each call, so days from an earlier call never
        ' carry over into RefreshLastAndFirstDays.
        firstweekros = New ObsaTo.Core.Roster.Day
        LASTWEEKROS = New ObsaTo.Core.Roster.Day

        If RECORDCHANGES Then

            ' This span follows FortnightlyRoster: 14 days inclusive, or 7.
            RosterSerialisation.RosterBridge.GetAdjacentRosterDays(Me.ParentForm, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, App.RosterHelpers.RosterDate, App.RosterHelpers.RosterDate.AddDays(If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)), Nothing, Nothing, Nothing, Nothing, firstweekros, LASTWEEKROS, True)

            Call RefreshLastAndFirstDays(firstweekros, LASTWEEKROS)

        End If

        ' This runs whether or not adjacent days were fetched. The submitted record and timesheet
        ' are created in InitialiseRoster only for non-normal rosters, so for normal rosters these
        ' fields keep whatever they already held.
        UpdateRosterObjectRef(CurrentRoster, _submittedRecord, _timesheet)

    End Sub

End Class
End Namespace
