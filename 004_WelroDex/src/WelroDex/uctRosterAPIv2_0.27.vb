' Copies rostered days into the roster this control edits, and redraws the grid when the vertical
' scrollbar moves. CopyRosterDayToDay rebuilds one target day from a day already in memory.
' ExtCopyFromDifferent first loads a separate source roster (rotating roster, template, online
' roster or a saved roster), then copies department figures and shifts into mRoster day by day,
' moving each split to its target date with modAPISplit.MoveToNewDay. Both copy paths clear a
' target day before refilling it, resolve roles against the pay group in force on the last day of
' the roster period, and ask at most once per shared flag pair whether leave roles should be
' blanked. mRoster, msNewDepartmentFilter and the scroll fields are state shared with the rest of
' the class.
Imports WelroDex.RosterUtilsv2_0._Split
Imports WelroDex.RosterUtilsv2_0._Group
Imports WelroDex.RosterUtilsv2_0._Roster
Imports WelroDex.RosterUtilsv2_0._StaffCollection
Imports ObsaTo.Core

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl
    Implements frmStaffSelect_API.iParent, RosterForms.RosterForm.ILeaveView, RosterDayPicker.DayPickerForm.IDayCopyTarget, ReportLibrary.DayRosterForm.IRosterCopier

    ' used by the scrollbar house keeping code

    ' BridaToAPI.Core.Roster - where all info about the rosters will eventually reside.

    ' The current order of staff codes in the roster

#Region "Copy / Paste Roster"

    ''' <summary>
    ''' Rebuilds the shifts of ToDate from RosterDayCopyFrom, keeping only departments in
    ''' msNewDepartmentFilter; an empty filter admits every department. AlreadyPrompt and
    ''' RemoveLeave are ByRef, so a caller copying several days in a row can share one answer to the
    ''' leave question instead of asking for each day.
    ''' </summary>
    Private Sub CopyRosterDayToDay(ByVal RosterDayCopyFrom As Roster.Day, ByVal FromDate As Date, ByVal ToDate As Date, ByRef AlreadyPrompt As Boolean, ByRef RemoveLeave As Boolean)

        ' Looks up the pay group effective on the last day of the period: RosterDate plus 13 days
        ' for a fortnightly roster, plus 6 for a weekly one. Every split's role is resolved
        ' against this single group.
        Dim GroupPayRate As clGroups.clPayGroup = Groups.At(App.RosterHelpers.RosterDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6)))

        Dim ShiftCopyFrom As ObsaTo.Core.Roster.Shift
        Dim ShiftCopyTo As ObsaTo.Core.Roster.Shift
        Dim SplitCopy As ObsaTo.Core.Roster.Split

        ' The target day is cleared for the filtered departments first; FindOrAddShift below
        ' reuses existing shifts, so without this the copied splits would be appended to whatever
        ' was already there.
        Rostering.Calculations.RosterCalculations2.Clear(mRoster.Days(ToDate), msNewDepartmentFilter)

        For i As Integer = 0 To RosterDayCopyFrom.Shifts.Count - 1
            Dim IsValid As Boolean = False
            ShiftCopyFrom = RosterDayCopyFrom.Shifts(i)

            ' A shift with no splits has no department of its own, so the staff member's
            ' department membership decides. Such a shift is only found or added on the target
            ' day, because the split loop below has nothing to copy.
            If ShiftCopyFrom.Splits.Count = 0 Then
                If _comodMain.InDepartment(ShiftCopyFrom.StaffCode, msNewDepartmentFilter) Then IsValid = True
            End If

            For j As Integer = 0 To ShiftCopyFrom.Splits.Count - 1
                ' One split inside the filter is enough to bring the shift over; splits outside
                ' the filter are skipped one by one in the next loop.
                If msNewDepartmentFilter.Count = 0 OrElse msNewDepartmentFilter.Contains(ShiftCopyFrom.Splits(j).Department) Then
                    IsValid = True
                    Exit For
                End If
            Next

            If IsValid Then
                'The new shift will be added
                ShiftCopyTo = Rostering.Calculations.RosterCalculations2.FindOrAddShift(mRoster.Days(ToDate), ShiftCopyFrom.StaffCode)

                For j As Integer = 0 To ShiftCopyFrom.Splits.Count - 1
                    If msNewDepartmentFilter.Count = 0 OrElse msNewDepartmentFilter.Contains(ShiftCopyFrom.Splits(j).Department) Then

                        SplitCopy = ShiftCopyFrom.Splits(j)

                        Dim RoleIndex As Integer = -1

                        ' Role lookup needs the staff member's pay group, so open shifts (empty
                        ' StaffCode) and staff missing from CurrentStaff leave RoleIndex at -1 and
                        ' their roles are copied as they stand, leave or not.
                        If SplitCopy.Role <> "" Then
                            If ShiftCopyFrom.StaffCode <> "" Then
                                Dim iStaff As Integer = App.RosterHelpers.CurrentStaff.IndexOf(ShiftCopyFrom.StaffCode, True)
                                If iStaff <> -1 Then RoleIndex = GroupPayRate.IndexOfRole(ShiftCopyFrom.Splits(j).Role, App.RosterHelpers.CurrentStaff(iStaff).PayGroup)
                            End If

                            If RoleIndex <> -1 Then
                                If GroupPayRate.Roles(RoleIndex).IsLeave Then
                                    ' The yes/no question is shown only for the first leave split
                                    ' met; later leave splits reuse RemoveLeave.
                                    If Not AlreadyPrompt Then
                                        AlreadyPrompt = True
                                        If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(1006992), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                                            RemoveLeave = True
                                        End If
                                    End If
                                    If RemoveLeave Then
                                        ' A blank role drops the leave role while the split's
                                        ' times are still moved to ToDate below.
                                        SplitCopy.Role = ""
                                    End If
                                End If
                            End If
                        End If

                        ' MoveToNewDay shifts the split from FromDate to ToDate before it is added
                        ' to the target shift.
                        ShiftCopyTo.Splits.Add(modAPISplit.MoveToNewDay(SplitCopy, FromDate, ToDate))
                    End If
                Next
            End If

            ShiftCopyFrom = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Loads the source into CopyFrom, checking IsRotating, then IsTemplate, then FromSimpleSalon,
    ''' otherwise reading a saved roster at StartDate. Source day StartDate+i is copied to
    ''' RosterDate+i for i from 0 to 13, so ChosenDays must hold at least 14 entries. Departments
    ''' limits which splits are copied; an empty list admits all.
    ''' </summary>
    Public Sub ExtCopyFromDifferent(ByVal Form As Form, ByVal IsRotating As Boolean, ByVal RotatingWeekNo As Integer, ByVal IsTemplate As Boolean, ByVal TemplateName As String, ByVal FromSimpleSalon As Boolean, ByVal StartDate As Date, ByVal ChosenDays() As Boolean, ByVal Departments As List(Of String), ByVal CopyNames As Boolean) Implements ReportLibrary.DayRosterForm.IRosterCopier.ExtCopyFromDifferent

        Dim CopyFrom As New Roster
        If IsRotating Then
            ReadRotatingRoster(Form, StartDate, RotatingWeekNo, App.RosterHelpers.CurrentStaff, StaffAPI, Nothing, Nothing, CopyFrom, Nothing, Nothing, False, False, False, True, True)

        ElseIf IsTemplate Then
            ReadTemplate(Form, StartDate, TemplateName, App.RosterHelpers.CurrentStaff, StaffAPI, Nothing, Nothing, CopyFrom, Nothing, Nothing, False, False, False, True, True)

        ElseIf FromSimpleSalon Then

            ' When no capture is in progress, CopyFrom stays the empty Roster created above.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                Dim ParentF As Form
                Dim Forms() As Form = Me.ParentForm.OwnedForms
                ParentF = Me.ParentForm
                ' The overlay goes on the most recently owned form when there is one, so it covers
                ' the topmost dialog rather than the parent behind it.
                If Forms IsNot Nothing AndAlso Forms.Length > 0 Then ParentF = Forms(Forms.Count - 1)
                Using New AppSettings.ControlHelpers.WaitingOverlay(ParentF)
                    Dim dEndDate As Date = StartDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6))
                    ' The online roster is read over the period beginning at StartDate.
                    Dim CopyFromCloud As New Roster(StartDate, dEndDate)
                    Dim bCouldNotRead As Boolean
                    ' When reading fails the message is shown and the method returns; nothing in
                    ' mRoster has been changed by this point.
                    RosterSync2.RosterSyncHelpers.ImportRosterFromSimpleSalon(Cloud.Session.Username, CopyFromCloud, bCouldNotRead, -1, -1)
                    If bCouldNotRead Then
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(997818), MsgBoxStyle.OkOnly, Nothing)
                        Exit Sub
                    End If
                    CopyFrom = CopyFromCloud
                End Using
            End If

        Else
            Dim DummyRoster As Roster = Nothing
            ' DummyRoster fills the roster slot ReadRoster takes ahead of CopyFrom.
            ReadRoster(Form, StartDate, App.RosterHelpers.CurrentStaff, StaffAPI, Nothing, Nothing, DummyRoster, CopyFrom, Nothing, False, False, False, True, True, False)

        End If
        Dim GroupPayRate As clGroups.clPayGroup = Groups.At(App.RosterHelpers.RosterDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6)))
        Dim PromptedToRemove As Boolean
        Dim RemoveLeaveCopiedIn As Boolean

        ' All 14 days are walked even for a weekly roster, so department figures for days 7 to 13
        ' are still copied; ChosenDays only gates the shift copy further down.
        For i As Integer = 0 To 13
            Dim ToDate As Date = App.RosterHelpers.RosterDate.AddDays(i)
            Dim ThisRoster As Roster.Day = mRoster.Days(ToDate)
            Dim FromDate As Date = StartDate.AddDays(i)

            ' The "" key holds the figures kept outside any named department. Budget, child count
            ' and projected sales are overwritten, but notes are taken from the source only when
            ' the target has none, so typed notes survive.
            If CopyFrom.Days(FromDate).DepartmentInfo.ContainsKey("") Then
                Dim CurDepCode As String = ""
                With ThisRoster.DepartmentInfo(CurDepCode)
                    .Budget = CopyFrom.Days(FromDate).DepartmentInfo(CurDepCode).Budget
                    .ChildCount = CopyFrom.Days(FromDate).DepartmentInfo(CurDepCode).ChildCount
                    .ProjectedSales = CopyFrom.Days(FromDate).DepartmentInfo(CurDepCode).ProjectedSales
                    If .Notes Is Nothing OrElse .Notes = "" Then
                        .Notes = CopyFrom.Days(FromDate).DepartmentInfo(CurDepCode).Notes
                    End If
                End With
            End If
            For k = 0 To Departments.Count - 1
                Dim CurDepCode As String = Departments(k)
                If CopyFrom.Days(FromDate).DepartmentInfo.ContainsKey(CurDepCode) Then
                    With ThisRoster.DepartmentInfo(CurDepCode)
                        .Budget = CopyFrom.Days(FromDate).DepartmentInfo(CurDepCode).Budget
                        .ChildCount = CopyFrom.Days(FromDate).DepartmentInfo(CurDepCode).ChildCount
                        .ProjectedSales = CopyFrom.Days(FromDate).DepartmentInfo(CurDepCode).ProjectedSales
                        If .Notes Is Nothing OrElse .Notes = "" Then
                            .Notes = CopyFrom.Days(FromDate).DepartmentInfo(CurDepCode).Notes
                        End If
                    End With
                End If
            Next

            ' Unchosen days skip the shift copy, yet their department figures were already copied
            ' above.
            If Not ChosenDays(i) Then GoTo NextDay

            ' With departments in use, the target day is cleared for the chosen departments only
            ' when the source day has at least one split in them; a source day with no matching
            ' split leaves the target shifts untouched. Without departments the whole day is
            ' cleared.
            If Depts.Use Then

                'Check if staff needs to be removed from existing rosters
                Dim RemoveStaffFromRoster As Boolean = False
                Dim AddedList As New List(Of String)

                For j As Integer = 0 To CopyFrom.Days(FromDate).Shifts.Count - 1
                    For k = 0 To CopyFrom.Days(FromDate).Shifts(j).Splits.Count - 1
                        Dim CurDepCode As String = CopyFrom.Days(FromDate).Shifts(j).Splits(k).Department
                        If Departments.Contains(CurDepCode) Then
                            RemoveStaffFromRoster = True
                            If Not AddedList.Contains(CurDepCode) Then AddedList.Add(CurDepCode)
                        End If
                    Next
                Next
                If RemoveStaffFromRoster AndAlso Departments.Count > 0 Then Rostering.Calculations.RosterCalculations2.Clear(mRoster.Days(ToDate), Departments)
            Else
                Rostering.Calculations.RosterCalculations2.Clear(mRoster.Days(ToDate), New List(Of String))
            End If

            For j As Integer = 0 To CopyFrom.Days(FromDate).Shifts.Count - 1

                Dim AddSplit As Boolean = False
                Dim AddShift As Roster.Shift = CopyFrom.Days(FromDate).Shifts(j)

                ' A shift with no splits qualifies through its staff member's departments; for a
                ' known staff member this yields an empty shift on the target day.
                If AddShift.Splits.Count = 0 AndAlso _comodMain.InDepartment(AddShift.StaffCode, Departments) Then
                    AddSplit = True
                End If

                Dim STaffIDX As Integer = App.RosterHelpers.CurrentStaff.IndexOf(AddShift.StaffCode, True)

                For k As Integer = 0 To AddShift.Splits.Count - 1

                    Dim ShiftGroupPayRateIndex As Integer = -1
                    ' The leave question works like CopyRosterDayToDay's, but its answer lives in
                    ' locals, so it is asked at most once across all 14 days.
                    If AddShift.Splits(k).Role <> "" Then
                        If AddShift.StaffCode <> "" AndAlso STaffIDX <> -1 Then
                            ShiftGroupPayRateIndex = GroupPayRate.IndexOfRole(AddShift.Splits(k).Role, App.RosterHelpers.CurrentStaff(STaffIDX).PayGroup)
                        End If

                        If ShiftGroupPayRateIndex <> -1 AndAlso GroupPayRate.Roles(ShiftGroupPayRateIndex).IsLeave Then
                            If Not PromptedToRemove Then
                                PromptedToRemove = True
                                If MessageDialogs.MessageBoxCompat.ShowMessage(Me.ParentForm, StringTable.StringTable.GetMessageText(1006992), MsgBoxStyle.YesNo, Nothing) = DialogResult.Yes Then
                                    RemoveLeaveCopiedIn = True
                                End If
                            End If
                            If RemoveLeaveCopiedIn Then
                                AddShift.Splits(k).Role = ""
                            End If
                        End If
                    End If
                Next

                For k As Integer = 0 To AddShift.Splits.Count - 1
                    If Departments.Count = 0 OrElse Departments.Contains(AddShift.Splits(k).Department) Then
                        AddSplit = True
                        Exit For
                    End If
                Next

                ' Terminated staff are dropped. The cutoff is StartDate when copying a saved or
                ' online roster, and today's date for a rotating roster or template.
                If STaffIDX <> -1 Then
                    Dim st As clStaff.Entry = App.RosterHelpers.CurrentStaff(STaffIDX)
                    Dim dtTerminationDate As Date
                    If Not IsRotating AndAlso Not IsTemplate Then
                        dtTerminationDate = StartDate
                    Else
                        dtTerminationDate = Now.Date
                    End If
                    If st.WasTerminatedBefore(dtTerminationDate) Then AddSplit = False
                End If

                If AddSplit Then
                    ' STaffIDX is -1 for open shifts and for codes not in CurrentStaff; their
                    ' matching splits all land on the day's single open shift found or added for
                    ' "".
                    If STaffIDX = -1 Then

                        'This is an open shift and the department needs validating

                        If AddShift.Splits.Count > 0 Then
                            Dim NewShift As Roster.Shift = Rostering.Calculations.RosterCalculations2.FindOrAddShift(mRoster.Days(ToDate), "")

                            For k As Integer = 0 To AddShift.Splits.Count - 1
                                If Departments.Count = 0 OrElse Departments.Contains(AddShift.Splits(k).Department) Then
                                    NewShift.Splits.Add(modAPISplit.MoveToNewDay(AddShift.Splits(k), FromDate, ToDate))
                                End If
                            Next
                        End If

                    Else
                        ' Without names the splits go to a new open shift, so the copied splits
                        ' carry no name and the staff member's own shift is left as it was.
                        Dim NewShift As Roster.Shift = Rostering.Calculations.RosterCalculations2.FindOrAddShift(mRoster.Days(ToDate), If(CopyNames, AddShift.StaffCode, ""))

                        For k As Integer = 0 To AddShift.Splits.Count - 1
                            If Departments.Count = 0 OrElse Departments.Contains(AddShift.Splits(k).Department) Then
                                NewShift.Splits.Add(modAPISplit.MoveToNewDay(AddShift.Splits(k), FromDate, ToDate))
                            End If
                        Next

                        ' For a named shift on roster type 0 whose business hours span at least a
                        ' day, SubtractListSplits is applied with the same staff member's splits
                        ' from the previous and next days, found by day index i, so the copied
                        ' splits are reduced by them.
                        If NewShift.StaffCode <> "" AndAlso App.RosterHelpers.RosterType = 0 AndAlso BusinessHoursSpanAtLeast24Hours(GarviDex) Then
                            Dim PrevDayShift As Roster.Shift = GetPrevDayInfo(NewShift.StaffCode, i)
                            App.RosterHelpers.SubtractListSplits(NewShift.Splits, PrevDayShift.Splits)
                            Dim NextDayShift As Roster.Shift = GetNextDayInfo(NewShift.StaffCode, i)
                            App.RosterHelpers.SubtractListSplits(NewShift.Splits, NextDayShift.Splits)
                        End If
                    End If
                End If

                AddShift = Nothing
            Next

NextDay:
            ThisRoster = Nothing
        Next
        ' The copy counts as full only when days 0 to 6 (weekly) or 0 to 13 (fortnightly) are all
        ' chosen; a weekly copy with days 7 to 13 unchosen still counts as full.
        Dim FullyCopied As Boolean = True
        For i As Integer = 0 To 13
            If Not GarviDex.FortnightlyRoster AndAlso i > 6 Then Exit For
            If Not ChosenDays(i) Then
                FullyCopied = False
                Exit For
            End If
        Next

        If FullyCopied Then
            ' Staff order is replaced by the source order without asking when the current order is
            ' empty, otherwise only after the user answers Yes.
            If mRoster.StaffCodeOrder.Count = 0 OrElse MessageBox.Show(Form, StringTable.StringTable.GetMessageText(1007504), StringTable.StringTable.GetMessageText(143256), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then mRoster.StaffCodeOrder = CopyFrom.StaffCodeOrder
        End If

        ' fill in the dashboard with leave taken
        populateLeave()
        ' The grid is redrawn after the leave figures have been recomputed from the copied shifts.
        Me.RefreshCopiedRoster()

    End Sub

#End Region

#Region "Roster Control Specific Functions"

    ''' <summary>
    ''' While mbIgnoreScroll is True, value changes are ignored and the top line and grid are left
    ''' as they are. Otherwise the new value becomes the first visible row and the grid is redrawn
    ''' from it, keeping the current staff selection.
    ''' </summary>
    Private Sub vscRoster_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If mbIgnoreScroll = True Then Exit Sub
        miTopVisibleLine = Me.vscRoster.Value

        ' refresh the grid with the new row selection
        RefreshMe(False, 0, mJustSelectedStaffCodes)

    End Sub

#End Region

End Class
End Namespace
