' Code for a roster user control's staff and qualification buttons. Each department strip has a
' staff button and a qualifications button, and the handlers write the choice into the shift of
' the current day in mRoster. They then refresh that strip, the split departments, the daily hours
' and the alert button. Clearing or reassigning staff goes through addStaffButton, which can merge
' a shift that already holds the staff code into the clicked strip's shift. SetButtonToStaffName
' and SetButtonToSelect set the button's text, tooltip and colours from the outcome.
Imports C1.Win.C1Schedule
Imports System.ServiceModel
Imports System.Security.Authentication
Imports ObsaTo.Core
Imports System.Web.Script.Serialization
Imports Renci.SshNet.Sftp
Imports Renci.SshNet
Imports WelroDex.Cloud

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

#Region " Interface Members "
    ' Repeats Changed of uctRosterAPIv2_0.vb (line 36), the copy that is built.
#If False Then
    Public Event Changed As RosterForms.RosterForm.ILeaveView.ChangedHandler Implements RosterForms.RosterForm.ILeaveView.Changed
#End If

#End Region

#Region " Staff Split Support Variables "
#End Region
#Region " Dynamic Filtering Support Code "

    ''' <summary>
    ''' The tooltip text is the button's Tag, so each staff button must carry its text there. The
    ''' sender must be a Button.
    ''' </summary>
    Private Sub btnStaff_MouseHover(sender As Object, e As System.EventArgs)
        Dim Button As Button = sender
        StaffButtonToolTip.SetToolTip(sender, Button.Tag)
    End Sub

    ''' <summary>
    ''' Appends a blank shift to the current day and counts it as a filtered row. The scroll range
    ''' is recalculated before the redraw, so the redraw already covers the new row.
    ''' </summary>
    Public Sub AddEmptyRow()
        miFilteredRowCount += 1

        Dim oNewShift As New Roster.Shift

        mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex)).Shifts.Add(oNewShift)

        RecalcScrollMax()

        RefreshMe(False, 0, mJustSelectedStaffCodes)
    End Sub
    ''' <summary>
    ''' The department index is the text after the first underscore in the button name, so
    ''' "btnQual_3" gives 3. It selects both the stored qualification filter and the strip in
    ''' mroShift.
    ''' </summary>
    Private Sub btnQualifications_Click(sender As Object, e As EventArgs)

        Dim oClickedButton As Button = sender
        Dim iDeptToUse As Integer = CInt(Split(oClickedButton.Name, "_")(1))
        Dim sClickedButtonStaff As String = ""
        Dim iShiftTimeDept As Integer = CInt(oClickedButton.Name.Split("_"c)(1))

        Dim oRosterStrip As RosterStripAPIv2_0 = mroShift(iShiftTimeDept)

        If oRosterStrip.ShiftRef IsNot Nothing Then
            sClickedButtonStaff = CStr(oRosterStrip.ShiftRef.StaffCode)
        End If

        Dim oQualificationSelect As New frmQualificationsSelect(SelectedQualifications(iDeptToUse), sClickedButtonStaff)

        ' When the strip has staff, the dialog opens only if that staff member has at least one
        ' qualification. Otherwise the click does nothing.
        If sClickedButtonStaff <> "" Then

            If RosterRules2.StaffRosterHelpers.GetQualifications(Cloud.Session.modSession.Username, sClickedButtonStaff).Count > 0 Then

                If oQualificationSelect.ShowDialog(Me) = DialogResult.OK Then

                    SelectedQualifications(iDeptToUse) = oQualificationSelect.SelectedQualifications

                    Dim iShiftIndex As Integer = mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex)).Shifts.IndexOf(CType(oRosterStrip.ShiftRef, Roster.Shift))

                    ' The shift's qualifications are cleared and then replaced by a new list built
                    ' from the dialog's selection, so the shift keeps no earlier entries.
                    mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex)).Shifts(iShiftIndex).Qualifications.Clear()

                    Dim oQualifications As New APIUnorderedUniqueList(Of String)

                    For i As Integer = 0 To oQualificationSelect.SelectedQualifications.Count - 1
                        oQualifications.Add(oQualificationSelect.SelectedQualifications(i))
                    Next i

                    mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex)).Shifts(iShiftIndex).Qualifications = oQualifications

                    If oQualificationSelect.SelectedQualifications.Count > 0 Then
                        ' Yellow marks a button with at least one qualification selected.
                        ' Selecting none restores the default control colour.
                        oClickedButton.BackColor = Drawing.Color.Yellow
                    Else
                        oClickedButton.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
                    End If

                    RefreshShiftControlFromRoster(iDeptToUse, False, New List(Of String))

                    UpdateAlertButton()

                    RaiseEvent Changed()
                End If
            End If
        Else

            ' With no staff on the strip, only the department's qualification filter changes and
            ' the roster's shifts stay as they are.
            If oQualificationSelect.ShowDialog(Me) = DialogResult.OK Then

                If oQualificationSelect.SelectedQualifications.Count > 0 Then
                    oClickedButton.BackColor = Drawing.Color.Yellow
                Else
                    oClickedButton.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
                End If

                SelectedQualifications(iDeptToUse) = oQualificationSelect.SelectedQualifications

                UpdateAlertButton()

                RaiseEvent Changed()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Assigns StaffCode to the strip's shift, or clears it when StaffCode is empty, then refreshes
    ''' the strip and the day totals. oExistingShift is the same object as rs.ShiftRef, late-bound
    ''' through Object.
    ''' </summary>
    Private Sub addStaffButton(ByRef rs As RosterStripAPIv2_0, ByVal ControlIndex As Integer, ByRef StaffButton As Button, ByVal StaffCode As String, ByVal DayDate As Date, ByVal Department As String)

        If StaffCode <> "" Then
            rs.SetDefaultDepartment(Department)

            Dim oExistingShift As Object = rs.ShiftRef
            Dim iIndex As Integer = CInt(rs.Tag)
            ' Look up the staff member's existing shift before the code is assigned to this strip.
            ' The search can still return this strip's own shift if it already carries the code.
            Dim iYi As Integer = mRoster.Days(DayDate).IndexOfStaff(StaffCode)

            oExistingShift.StaffCode = StaffCode

            ' If another shift that day already holds this staff code, its splits are cloned into
            ' this strip's shift and that shift is removed, leaving one shift per staff member.
            ' For example, picking the staff member of shift 5 on strip 3 moves shift 5's splits
            ' to strip 3 and drops shift 5. ResetRSTags then renumbers the strips after the
            ' removal.
            If iYi <> -1 AndAlso mRoster.Days(DayDate).Shifts(iYi) IsNot rs.ShiftRef Then
                Dim oMove As Roster.Shift = mRoster.Days(DayDate).Shifts(iYi)

                rs.ShiftRef.StaffCode = oMove.StaffCode
                rs.ShiftRef.Splits = _comodMain.Clone(Of APIIDList(Of Roster.Split))(oMove.Splits)

                oMove = Nothing

                mRoster.Days(DayDate).Shifts.RemoveAt(iYi)

                ResetRSTags(iIndex)
            End If

            RefreshShiftColours(ControlIndex, StaffCode)

            ' The split count is read after any merge, so moved splits count toward the assigned
            ' state.
            SetButtonToStaffName(StaffButton, StaffCode, oExistingShift.Splits.Count > 0)

            oExistingShift = Nothing

            'maintain indexes with next and prev days...
            rs.ValidateSplitsFromNextAndPrevDays(GetPrevDayInfo(StaffCode, GetCurrentDayIndex), GetNextDayInfo(StaffCode, GetCurrentDayIndex))

        Else

            ' Clearing staff also clears the strip's default department, but the shift's splits
            ' stay.
            rs.SetDefaultDepartment("")
            rs.ShiftRef.StaffCode = ""
            SetButtonToSelect(StaffButton, rs.ShiftRef.Splits.Count > 0)

        End If

        'reset the advanced toolbar
        RefreshShiftControlFromRoster(ControlIndex, True, New List(Of String))

        RefreshSplitDepartment()

        UpdateDailyHours()

        ' Department colour coding runs after the button text is set and overrides its colours. It
        ' runs for both branches above, and the department comes from the first department name
        ' returned for StaffCode.
        If _comodFiles.GarviDex.colourCodeButtons = True Then

            Dim sDeptColour As String
            Dim oDeptBackColour As Color
            Dim oDeptForeColour As Color

            sDeptColour = RosterRules2.StaffRosterHelpers.GetFirstDepartmentName(Cloud.Session.modSession.Username, StaffCode)
            _comodFiles.Colours.GetDeptColours(sDeptColour, oDeptForeColour, oDeptBackColour)

            StaffButton.BackColor = oDeptBackColour
            StaffButton.ForeColor = oDeptForeColour

        End If

    End Sub

    ''' <summary>
    ''' Returns each non-empty department once, in order of first appearance. Splits with
    ''' departments "A", "", "B", "A" give "A", "B", and no splits give an empty list.
    ''' </summary>
    Private Function GetSplitDepartments(ByVal FromSplits As APIIDList(Of Roster.Split)) As List(Of String)
        Dim eRet As New List(Of String)

        For i As Integer = 0 To FromSplits.Count - 1
            If FromSplits.Item(i).Department <> "" Then
                If eRet.Contains(FromSplits.Item(i).Department) = False Then
                    eRet.Add(FromSplits.Item(i).Department)
                End If
            End If
        Next i

        Return eRet
    End Function
    ''' <summary>
    ''' Same as GetSplitDepartments but for roles: each non-empty role appears once, in order of
    ''' first appearance.
    ''' </summary>
    Private Function GetSplitRoles(ByVal FromSplits As APIIDList(Of Roster.Split)) As List(Of String)
        Dim eRet As New List(Of String)

        For i As Integer = 0 To FromSplits.Count - 1
            If FromSplits.Item(i).Role <> "" Then
                If eRet.Contains(FromSplits.Item(i).Role) = False Then
                    eRet.Add(FromSplits.Item(i).Role)
                End If
            End If
        Next i

        Return eRet
    End Function
    ''' <summary>
    ''' ShiftIsAssigned is true when the shift still has splits but no staff. In that case the
    ''' button shows error colours, unless a capture is in progress.
    ''' </summary>
    Private Sub SetButtonToSelect(ByRef StaffButton As Button, ByVal ShiftIsAssigned As Boolean)

        StaffButton.Text = SELECT_TEXT
        StaffButton.TextAlign = ContentAlignment.MiddleCenter
        tipMain.SetToolTip(StaffButton, "")

        If ShiftIsAssigned = True AndAlso Not AppSettings.ControlHelpers.CaptureInProgress Then
            StaffButton.BackColor = Drawing.Color.FromArgb(CInt(_comodFiles.Colours.Standard.ErrorShiftFillColour))
            StaffButton.ForeColor = Drawing.Color.FromArgb(CInt(_comodFiles.Colours.Standard.ErrorShiftTextColour))
        Else
            ' Otherwise the text takes the error fill colour and the background returns to the
            ' visual-style default.
            StaffButton.ForeColor = Drawing.Color.FromArgb(CInt(_comodFiles.Colours.Standard.ErrorShiftFillColour))
            StaffButton.UseVisualStyleBackColor = True
        End If

    End Sub
    ''' <summary>
    ''' A null or empty code falls back to the select state.
    ''' </summary>
    Private Sub SetButtonToStaffName(ByRef StaffButton As Button, ByVal StaffCode As String, ByVal ShiftIsAssigned As Boolean)
        If StaffCode IsNot Nothing _
                AndAlso StaffCode <> "" Then

            Dim sButtonText As String
            Dim iCurIndex As Integer

            sButtonText = ""

            ' During a capture with the large shift selector, the name comes from the current
            ' staff list. A code that is not in that list shows as "NO STAFF:" followed by the
            ' code.
            If AppSettings.ControlHelpers.CaptureInProgress AndAlso SHIFT_SELECTOR_HEIGHT = NEW_LOOK_LARGE_SHIFT_SELECTOR_HEIGHT Then
                iCurIndex = App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, True)
                If iCurIndex <> -1 Then
                    sButtonText = GetNewLookLargeStaffName(App.RosterHelpers.CurrentStaff(iCurIndex))
                Else
                    sButtonText = "NO STAFF:" & StaffCode
                End If
            Else
                sButtonText = _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, StaffCode, False, False, "", False)
            End If

            StaffButton.Text = sButtonText
            tipMain.SetToolTip(StaffButton, sButtonText)
            StaffButton.TextAlign = ContentAlignment.MiddleLeft
            StaffButton.ForeColor = Me.GetStaffButtonForeColor()
            StaffButton.UseVisualStyleBackColor = True

        Else
            SetButtonToSelect(StaffButton, ShiftIsAssigned)
        End If

        Return
    End Sub

#End Region

#Region " Shift API Integration Code "

#End Region

End Class
End Namespace
