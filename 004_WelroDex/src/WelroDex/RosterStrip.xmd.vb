' Handles mouse release and context-menu choices on a strip of shift splits, and measures how far
' a mobile clock mark was from a reference point. The handlers read mAction, whose State tells
' whether an action is under way and whose BreakMinutes serves as the index of the split being
' acted on. They then edit entries of Splits and repaint. When SplitCount is 1, menu choices apply
' to every split that has a span; otherwise only the split at that index changes. Edits are
' followed by SelectionChanged and BackupRosterStrip events.
Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Forwards the release as Refer_MouseUp, then checks the acted-on split against
    ''' RoleMeetsPHRule, merges split end markers, and clears the action state.
    ''' </summary>
    Friend Sub RosterStrip_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent Refer_MouseUp(sender, e)
        If mAction.State <> ActionState.ButtonState.NULL Then
            ' An index of -1 means no split is being acted on, and a RoleIndex of -1 means the
            ' split has no role.
            If mAction.BreakMinutes > -1 Then
                If Splits(mAction.BreakMinutes).RoleIndex > -1 Then
                    If Me.RoleMeetsPHRule(Splits(mAction.BreakMinutes).RoleIndex, Splits(mAction.BreakMinutes).Span) = False Then
                        ' A role that fails RoleMeetsPHRule for this split's span is removed
                        ' rather than kept.
                        Splits(mAction.BreakMinutes).RoleIndex = -1
                        Me.Invalidate()
                    End If
                End If
            End If
        End If
        ' At least two splits are needed so that a split i above 0 has a predecessor to compare
        ' with.
        If Splits.Count - 1 > 0 Then
            If mAction.BreakMinutes > 0 Then
                Dim i As Integer = SplitContaining(e.X)
                If i > 0 Then
                    If Splits(i).Span Is Nothing = False Then
                        ' When the first split's end type is one of these open or first-patient
                        ' kinds, end markers stay where they are.
                        Select Case Splits(0).EndShiftType
                            Case modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, modEnums.enmSplitEnds.FROM_OPEN, modEnums.enmSplitEnds.FIRST_PATIENT
                            Case Else
                                ' A gap no larger than SplitBreakDifferential makes the two splits
                                ' read as one shift, so a non-NORMAL end marker moves from the
                                ' earlier split to split i. For example, a gap of 15 against a
                                ' differential of 30 moves the marker, while a gap of 40 leaves
                                ' it.
                                If Splits(i).Span.StartTime - Splits(i - 1).Span.EndTime <= _comodFiles.GarviDex.SplitBreakDifferential Then
                                    If Splits(i - 1).EndShiftType <> modEnums.enmSplitEnds.NORMAL Then
                                        Splits(i).EndShiftType = Splits(i - 1).EndShiftType
                                        Splits(i - 1).EndShiftType = modEnums.enmSplitEnds.NORMAL
                                        Me.Invalidate()
                                    End If
                                End If
                        End Select
                    End If
                End If
            End If
        End If
        ' The backup is raised only when a left-button release ends a real action.
        If e.Button = MouseButtons.Left Then
            If mAction.State <> ActionState.ButtonState.NULL Then RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
        ' The state is reset last so the checks above still see the action that just ended.
        mAction.State = ActionState.ButtonState.NULL
    End Sub

    ''' <summary>
    ''' Sets the role from the clicked item's Tag. If the item's Name holds the resource text for id
    ''' 32762, the piece after that marker is parsed as a department index and applied first.
    ''' </summary>
    Private Sub tsmiRole_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        Dim tsmiSender As ToolStripMenuItem

        tsmiSender = DirectCast(sender, ToolStripMenuItem)
        If tsmiSender.Name.Contains(CStr(GetResourceString(32762))) Then
            Dim nameParts() As String = Split(tsmiSender.Name, StringTable.StringTable.GetMessageText(32762), -1, CompareMethod.Binary)
            If SplitCount = 1 Then
                For i = 0 To Splits.Count - 1
                    If Splits(i).Span Is Nothing = False Then Splits(i).DeptIndex = CInt(nameParts(1))
                Next
            Else
                Splits(mAction.BreakMinutes).DeptIndex = CInt(nameParts(1))
            End If
        End If
        If SplitCount = 1 Then
            For i = 0 To Splits.Count - 1
                If Splits(i).Span Is Nothing = False Then
                    ' Locked splits keep their role, although the department change above ignores
                    ' the lock.
                    If Not Splits(i).SplitLocked Then Splits(i).RoleIndex = CInt(tsmiSender.Tag)
                End If
            Next
        Else
            If Not Splits(mAction.BreakMinutes).SplitLocked Then Splits(mAction.BreakMinutes).RoleIndex = CInt(tsmiSender.Tag)
        End If
        Me.Refresh()
        RaiseEvent SelectionChanged(Me)
        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Sets the department from the clicked item's Tag. Nothing changes and no events fire when
    ''' Splits is empty.
    ''' </summary>
    Private Sub tsmiDept_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim i As Integer
        Dim tsmiSender As ToolStripMenuItem

        tsmiSender = DirectCast(sender, ToolStripMenuItem)
        If Splits.Count > 0 Then
            If SplitCount = 1 Then
                For i = 0 To Splits.Count - 1
                    If Splits(i).Span Is Nothing = False Then
                        Dim dept As String = GetDeptName(Splits(i).DeptIndex)
                        ' Access is judged on the split's current department, not the chosen one.
                        ' The change goes through when restriction is off, the user is a system
                        ' engineer, the user's accessible list is empty, or that list holds the
                        ' current department.
                        If _comodFiles.Access.RestrictDepartments = False OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(dept) Then
                            Splits(i).DeptIndex = CInt(tsmiSender.Tag)
                            ' Unless PersistRoleOnDeptSelect is set, a department change also
                            ' clears the role to -1.
                            If Not Me.PersistRoleOnDeptSelect Then Splits(i).RoleIndex = -1
                        End If
                    End If
                Next
            Else
                Dim dept As String = GetDeptName(Splits(mAction.BreakMinutes).DeptIndex)
                If _comodFiles.Access.RestrictDepartments = False OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(dept) Then
                    Splits(mAction.BreakMinutes).DeptIndex = CInt(tsmiSender.Tag)
                    If Not Me.PersistRoleOnDeptSelect Then Splits(mAction.BreakMinutes).RoleIndex = -1
                End If
            End If
            Me.Refresh()
            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when the mark is close enough or cannot be checked; otherwise it
    ''' returns a message giving the distance in meters.
    ''' </summary>
    Private Function CheckProximity(ByVal ClockTime As ClockMark, ByVal Department As String, ByVal Role As String) As String
        If _comodFiles.SiteSettings.EnableMobileClockProximityCheck = False Then Return ""
        If ClockTime.IsMobile = False Then Return ""
        If ClockTime.IsMobileManual Then Return ""
        ' A value of -1 in either coordinate means the mark has no position.
        If ClockTime.GPSx = -1 Then Return ""
        If ClockTime.GPSy = -1 Then Return ""
        Dim deptIndex As Integer = _comodFiles.Depts.IndexOf(Department)
        Dim roleIndex As Integer = _comodFiles.SiteSettings.Allowances.IndexOf(Role)
        Dim x As String = ""
        Dim y As String = ""
        ' The reference point comes from the first branch that matches ProximityType and its
        ' prompt setting: department, then role allowance, then site coordinates.
        If Department <> "" AndAlso deptIndex <> -1 AndAlso _comodFiles.SiteSettings.PromptForDeptAtClockon AndAlso _comodFiles.SiteSettings.ProximityType = modEnums.enmProximityType.DEPARTMENT Then
            x = _comodFiles.Depts.Items(deptIndex).GPSx
            y = _comodFiles.Depts.Items(deptIndex).GPSy
        ElseIf Role <> "" AndAlso roleIndex <> -1 AndAlso _comodFiles.SiteSettings.PromptForRoleAtClockon AndAlso _comodFiles.SiteSettings.ProximityType = modEnums.enmProximityType.ROLE Then
            x = _comodFiles.SiteSettings.Allowances(roleIndex).GPSx
            y = _comodFiles.SiteSettings.Allowances(roleIndex).GPSy
        ElseIf _comodFiles.SiteSettings.ProximitySiteGPSx <> "" AndAlso _comodFiles.SiteSettings.ProximitySiteGPSy <> "" AndAlso _comodFiles.SiteSettings.ProximityType = modEnums.enmProximityType.SITE Then
            x = _comodFiles.SiteSettings.ProximitySiteGPSx
            y = _comodFiles.SiteSettings.ProximitySiteGPSy
        End If
        If x = "" Then Return ""
        If y = "" Then Return ""
        Dim DiffKm As Double = CalcDistance(New MapPosition(ClockTime.GPSx, ClockTime.GPSy), New MapPosition(CDbl(x), CDbl(y)), DistanceType.KiloMeters)
        ' The limit is converted from meters to kilometers, so a limit of 200 gives 0.2. A
        ' distance of 0.25 km then fails and is reported as 250 meters.
        If DiffKm <= (_comodFiles.SiteSettings.MobileClockProximityMeters / 1000) Then Return ""
        Return "Too far away." & vbNewLine & "Current distance " & Math.Round(DiffKm * 1000, 2).ToString & " meters."
    End Function
End Class
End Namespace
