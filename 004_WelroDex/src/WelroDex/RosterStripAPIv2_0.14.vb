' Computes proximity warnings for mobile clock marks and handles mouse release on a roster strip,
' reverting a dragged period whose role breaks public holiday rules and moving end types between
' close splits. The proximity check measures the distance from a clock mark's GPS position to a
' department, role or site point chosen by the site's proximity type. The neighbour lookup reads
' the shared mClockMarks list to borrow department and role from an adjacent entry. The mouse-up
' handler relies on the role rule check, which compares a period with the day's public holiday
' parts in mDayPHParts.
Imports WelroDex._comodMain
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

#Region "Grab Proximity "
    ''' <summary>
    ''' Fills Department and Role by reference from the adjacent entry in mClockMarks; both stay
    ''' unchanged when the proximity type is SITE or no matching neighbour exists. With
    ''' PromptAtClockOutForRoleOrDept set, a clock-in borrows from the next entry if that is a
    ''' clock-out; otherwise a clock-out borrows from the previous entry if that is a clock-in.
    ''' </summary>
    Private Sub GetDepartmentAndRoleFromPreviousOrNextClockEntry(ByRef Department As String, ByRef Role As String, ByVal ClockMarks() As ClockMark, ClockIndex As Integer)
        If _comodFiles.SiteSettings.ProximityType = enmProximityType.SITE Then Exit Sub
        If _comodFiles.GarviDex.Custom.PromptAtClockOutForRoleOrDept Then
            'role and department
            If ClockMarks(ClockIndex).IsClockIn Then
                ' Bounds guard so the last entry never reads one past the end.
                If ClockIndex + 1 < mClockMarks.Count Then
                    If mClockMarks(ClockIndex + 1).IsClockIn = False Then
                        Department = mClockMarks(ClockIndex + 1).Department
                        Role = mClockMarks(ClockIndex + 1).Role
                    End If
                End If
            End If
        Else
            If Not mClockMarks(ClockIndex).IsClockIn Then
                ' The first entry has no previous entry to borrow from.
                If ClockIndex > 0 Then
                    If mClockMarks(ClockIndex - 1).IsClockIn Then
                        Department = mClockMarks(ClockIndex - 1).Department
                        Role = mClockMarks(ClockIndex - 1).Role
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when the mark is close enough or the check cannot be made, and
    ''' otherwise a message ending with the distance in metres.
    ''' </summary>
    Private Function CheckProximity(ByVal ClockTime As ClockMark, ByVal Department As String, ByVal Role As String) As String
        'GPSy is lat 
        'GPSx is long
        Dim DeptIndex As Integer
        Dim RoleIndex As Integer
        Dim deptGPSx As String
        Dim deptGPSy As String
        Dim numDistance As Double
        If _comodFiles.SiteSettings.EnableMobileClockProximityCheck = False Then
            Return ""
        End If
        If ClockTime.IsMobile = False Then Return ""
        If ClockTime.IsMobileManual Then Return ""
        ' A coordinate of -1 on the mark makes the check skip.
        If ClockTime.GPSx = -1 Then Return ""
        If ClockTime.GPSy = -1 Then Return ""
        DeptIndex = _comodFiles.Depts.IndexOf(Department)
        RoleIndex = _comodFiles.SiteSettings.Allowances.IndexOf(Role)
        deptGPSx = ""
        deptGPSy = ""
        ' The reference point depends on ProximityType, and each branch tests a different value,
        ' so at most one can match. Department and role also need their prompt setting on and the
        ' name found in their list.
        If Department <> "" AndAlso DeptIndex <> -1 AndAlso _comodFiles.SiteSettings.PromptForDeptAtClockon AndAlso _comodFiles.SiteSettings.ProximityType = enmProximityType.DEPARTMENT Then
            deptGPSx = _comodFiles.Depts.Items(DeptIndex).GPSx
            deptGPSy = _comodFiles.Depts.Items(DeptIndex).GPSy
        ElseIf Role <> "" AndAlso RoleIndex <> -1 AndAlso _comodFiles.SiteSettings.PromptForRoleAtClockon AndAlso _comodFiles.SiteSettings.ProximityType = enmProximityType.ROLE Then
            deptGPSx = _comodFiles.SiteSettings.Allowances(RoleIndex).GPSx
            deptGPSy = _comodFiles.SiteSettings.Allowances(RoleIndex).GPSy
        ElseIf _comodFiles.SiteSettings.ProximitySiteGPSx <> "" AndAlso _comodFiles.SiteSettings.ProximitySiteGPSy <> "" AndAlso _comodFiles.SiteSettings.ProximityType = enmProximityType.SITE Then
            deptGPSx = _comodFiles.SiteSettings.ProximitySiteGPSx
            deptGPSy = _comodFiles.SiteSettings.ProximitySiteGPSy
        End If

        ' An unconfigured reference point gives no message, which also keeps CDbl from seeing an
        ' empty string.
        If deptGPSx = "" Or deptGPSy = "" Then Return ""
        numDistance = CalcDistance(New MapPosition(ClockTime.GPSx, ClockTime.GPSy), New MapPosition(CDbl(deptGPSx), CDbl(deptGPSy)), DistanceType.KiloMeters)
        ' The setting is in metres and the distance in kilometres. For example, a setting of 200
        ' gives a limit of 0.2; a distance of 0.35123 exceeds it and reports 351.23m.
        If numDistance > _comodFiles.SiteSettings.MobileClockProximityMeters / 1000 Then
            Return LookupResourceObject(303814) & Math.Round(numDistance * 1000, 2).ToString() & "m"
        End If
        Return ""
    End Function

#End Region


    Friend Sub RosterStrip_MouseUp(sender As Object, e As MouseEventArgs)
        Dim splitIdx As Integer

        If ShiftRef IsNot Nothing Then
            If AppSettings.ControlHelpers.CaptureInProgress Then
                RaiseEvent Refer_MouseUp(sender, e)
            End If
            ' After a drag, the period under FirstMinute is checked against its role's public
            ' holiday rule. If the check fails, the property named by that resource lookup is set
            ' to empty and the strip is redrawn.
            If mAction.Origin <> ActionState.ActionStateValue.DONT_MOVE Then
                If mAction.FirstMinute > -1 Then
                    If Me.RoleIndex(mAction.FirstMinute) <> -1 Then
                        If RoleMeetsPHRule(Me.RoleIndex(mAction.FirstMinute), GetSpan(mAction.FirstMinute, mInit.Date)) = False Then
                            CallByName(ShiftRef.Period(mAction.FirstMinute), LookupResourceObject(304398), CallType.Let, "")
                            Me.Invalidate()
                        End If
                    End If
                End If
            End If
            If mShiftType Is GetType(ObsaTo.Core.Roster.Shift) Then
                ' Runs only for Roster.Shift strips whose value, read through the resource-named
                ' property, is greater than 1.
                If CallByName(ShiftRef.Period, LookupResourceObject(29330), CallType.Get) - 1 > 0 Then
                    If mAction.FirstMinute > 0 Then
                        ' Maps the mouse X position to a split. Index 0 is skipped because it has
                        ' no earlier split to compare against.
                        splitIdx = Me.SplitContaining(e.X)
                        If splitIdx > 0 Then
                            ' When the gap from the previous split is within the split-break differential, the
                            ' earlier period's end type moves to this period and the earlier one
                            ' becomes NORMAL. This is skipped if the earlier type is already
                            ' NORMAL or the first period has an open or first-patient end type.
                            If Me.GetSpan(splitIdx, mInit.Date).StartTime - Me.GetSpan(splitIdx - 1, mInit.Date).EndTime <= _comodFiles.GarviDex.SplitBreakDifferential Then
                                If ShiftRef.Period(splitIdx - 1).EndType <> ShiftEndType.NORMAL _
                                    AndAlso ShiftRef.Period(0).EndType <> ShiftEndType.FROM_OPEN_UNTIL_REQUIRED _
                                    AndAlso ShiftRef.Period(0).EndType <> ShiftEndType.FROM_OPEN_UNTIL_CLOSE _
                                    AndAlso ShiftRef.Period(0).EndType <> ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED _
                                    AndAlso ShiftRef.Period(0).EndType <> ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE _
                                    AndAlso ShiftRef.Period(0).EndType <> ShiftEndType.FROM_OPEN _
                                    AndAlso ShiftRef.Period(0).EndType <> ShiftEndType.FIRST_PATIENT Then
                                    ' The earlier end type is copied before it is reset, so
                                    ' reversing these two lines would lose it.
                                    ShiftRef.Period(splitIdx).EndType = ShiftRef.Period(splitIdx - 1).EndType
                                    ShiftRef.Period(splitIdx - 1).EndType = ShiftEndType.NORMAL
                                    Me.Invalidate()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Left-button release after a move raises BackupRosterStrip. This must be tested before
        ' Origin is reset below.
        If e.Button = MouseButtons.Left AndAlso mAction.Origin <> ActionState.ActionStateValue.DONT_MOVE Then
            RaiseEvent BackupRosterStrip(Me, Nothing)
        End If
        'always clear the flag
        mAction.Origin = ActionState.ActionStateValue.DONT_MOVE
    End Sub


#Region "Public Holiday Checks"
    ''' <summary>
    ''' Decides from the role's PHFlag whether Span is allowed on this day. Normal-only roles fail
    ''' if Span overlaps any holiday part by at least a minute; for example, a part covering the
    ''' whole day and a 09:00–17:00 span overlap, so the result is False. Holiday-only roles need
    ''' Span inside the holiday bounds, and fail when there are no parts. Any other flag passes.
    ''' </summary>
    Private Function RoleMeetsPHRule(ByVal RoleIndex As Integer, ByVal Span As clPeriod) As Boolean
        'check whether the time entered meets PH rules i.e. whether ph or not
        Dim PHPartIndex As Integer
        Dim ShiftEncompassesPubHol As Boolean

        Dim Flag As enmPubHolRules
        Dim LastPHIndex As Integer
        Flag = msRoleList(RoleIndex).PHFlag
        Select Case Flag
            Case enmPubHolRules.APPLICABLE_NORMAL_ONLY
                'check to see if any part of the span is during a PH
                LastPHIndex = mDayPHParts.Count - 1
                PHPartIndex = 0
                While PHPartIndex <= LastPHIndex
                    ' Each part's times are anchored to mInit.Date, so the overlap is measured on
                    ' the strip's own day.
                    If (New clPeriod With {.StartTime = New clTime(mInit.Date, mDayPHParts(PHPartIndex).StartDate), .EndTime = New clTime(mInit.Date, mDayPHParts(PHPartIndex).EndDate)}).OverlapMinutes(Span) > 0 Then Return False
                    PHPartIndex += 1
                End While
                Return True
            Case enmPubHolRules.APPLICABLE_PUB_HOLS_ONLY
                If mDayPHParts.Count > 0 Then
                    ' The first part's start and the last part's end are used as the bounds, so
                    ' any gap between parts counts as covered.
                    ShiftEncompassesPubHol = (New clPeriod() With {.StartTime = New clTime(mInit.Date, mDayPHParts(0).StartDate), .EndTime = New clTime(mInit.Date, mDayPHParts(mDayPHParts.Count - 1).EndDate)}).Contains(Span, True)
                    If ShiftEncompassesPubHol = False Then
                        Return False
                    Else
                        Return True
                    End If
                End If
                Return False
            Case Else
                Return True
        End Select
    End Function
#End Region

End Class
End Namespace
