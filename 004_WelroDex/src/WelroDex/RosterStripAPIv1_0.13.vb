' Handles a roster strip's mobile clock proximity check, the finish of a mouse drag action, role
' eligibility against public holiday periods, and the context menu clicks that set a split's role
' and department. The menu and mouse-up handlers write into ShiftRef.Splits through the control's
' default property (a role index per split) and DeptIndex, using mAction.StartIndex as the target
' split whenever the shift has more than one split. After a change they repaint and raise
' BackupRosterStrip, and the menu handlers also raise SelectionChanged. mAction is filled by
' earlier mouse handling and MouseUp sets its Kind back to None.
Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports SolriNia
Imports SolriNia.Core
Imports System.Runtime.InteropServices

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns an empty string when there is nothing to report, otherwise message text followed by
    ''' the distance in metres by which the clock position lies from the chosen reference point.
    ''' </summary>
    Private Function CheckProximity(ByVal ClockTime As ClockMark, ByVal Department As String, ByVal Role As String) As String

        Dim DIndex As Int32
        Dim RIndex As Int32
        Dim GPSx As String
        Dim GPSy As String

        CheckProximity = ""

        If _comodFiles.SiteSettings.EnableMobileClockProximityCheck = True Then

            If ClockTime.IsMobile = False Then Exit Function

            'If this clock is a forgotten 'OUT', then it won't 
            'have a clock in/out location!
            If ClockTime.IsMobileManual = True Then Exit Function

            ' A coordinate of -1 is taken as no recorded position, so no check is made.
            If ClockTime.GPSx = -1.0F Then Exit Function
            If ClockTime.GPSy = -1.0F Then Exit Function

            RIndex = IndexOfDepartment(_comodFiles.Depts, Department)
            DIndex = IndexOfAllowance(_comodFiles.SiteSettings.Allowances, Role)

            GPSx = ""
            GPSy = ""

            ' Each branch needs a different ProximityType, so at most one can match. If that
            ' type's own conditions fail, such as a blank department or one not found, GPSx stays
            ' empty and no distance check runs.
            If Department <> "" AndAlso RIndex <> -1 AndAlso _
               _comodFiles.SiteSettings.PromptForDeptAtClockon = True AndAlso _
               _comodFiles.SiteSettings.ProximityType = enmProximityType.DEPARTMENT Then
                'use GPS from the department file for the ProximityType check...
                GPSx = _comodFiles.Depts.Items(RIndex).GPSx
                GPSy = _comodFiles.Depts.Items(RIndex).GPSy
            ElseIf Role <> "" AndAlso DIndex <> -1 AndAlso _
               _comodFiles.SiteSettings.PromptForRoleAtClockon = True AndAlso _
               _comodFiles.SiteSettings.ProximityType = enmProximityType.ROLE Then
                'use GPS from the ROLE file for the ProximityType check...
                GPSx = _comodFiles.SiteSettings.Allowances(DIndex).GPSx
                GPSy = _comodFiles.SiteSettings.Allowances(DIndex).GPSy
            ElseIf _comodFiles.SiteSettings.ProximitySiteGPSx <> "" AndAlso _
               _comodFiles.SiteSettings.ProximitySiteGPSy <> "" AndAlso _
               _comodFiles.SiteSettings.ProximityType = enmProximityType.SITE Then
                GPSx = _comodFiles.SiteSettings.ProximitySiteGPSx
                GPSy = _comodFiles.SiteSettings.ProximitySiteGPSy
            End If

            ' Only GPSx is tested, so every branch above fills both coordinates together.
            If GPSx <> "" Then

                Dim Dist As Double

                ' CalcDistance returns kilometres, and the limit setting is in metres, so it is
                ' divided by 1000. For example, a limit of 250 gives 0.25 km, and a distance of
                ' 0.3123 km fails and is reported as 312.3.
                Dist = CalcDistance(New MapPosition(CDbl(ClockTime.GPSx), CDbl(ClockTime.GPSy)), New MapPosition(CDbl(GPSx), CDbl(GPSy)), DistanceType.KiloMeters)
                If Dist > (_comodFiles.SiteSettings.MobileClockProximityMeters / 1000) Then

                    Dim sTxt As String = StringTable.StringTable.GetMessageText(303814)
                    Dim Prox As Double = Math.Round(Dist * 1000.0R, 2)

                    CheckProximity = sTxt & Prox.ToString & GetResourceString(303956)

                End If

            End If

        End If

    End Function

    Private Sub RosterStrip_MouseUp(sender As Object, e As MouseEventArgs)

        Dim SpanIndex As Int32

        If ShiftRef IsNot Nothing Then

            ' While a capture is in progress the mouse-up is also passed on to listeners.
            If AppSettings.ControlHelpers.CaptureInProgress = True Then
                RaiseEvent Refer_MouseUp(sender, e)
            End If

            If mAction.Kind <> RosterAction.ActionKind.None Then

                If mAction.StartIndex > -1 Then

                    If Me(mAction.StartIndex) <> -1 Then

                        ' After an action the role on the start split is checked again against the
                        ' public holiday rule for its current span, and cleared if it no longer
                        ' qualifies.
                        If RoleMeetsPHRule(Me(mAction.StartIndex), Me.GetSpan(mAction.StartIndex, mInit.ShiftDate)) = False Then
                            ShiftRef.Splits(mAction.StartIndex).Role = ""
                            Me.Invalidate()
                        End If

                    End If

                End If

            End If

            ' The end-shift type can only move between splits when there are at least two splits
            ' and the action did not start on the first split.
            If ShiftRef.Splits.Count - 1 > 0 Then

                If mAction.StartIndex > 0 Then

                    SpanIndex = Me.SplitContaining(e.X)

                    If SpanIndex > 0 Then

                        ' The split under the mouse is treated as continuing the one before it
                        ' when the gap from the previous split's end to its start is within the
                        ' split break differential.
                        If CompareTimes(Me.GetSpan(SpanIndex, mInit.ShiftDate).StartTime, Me.GetSpan(SpanIndex - 1, mInit.ShiftDate).EndTime) <= GetSplitBreakDifferential(_comodFiles.GarviDex) Then

                            If ShiftRef.Splits(SpanIndex - 1).EndShiftType <> 0 Then

                                ' No move happens when the first split ends with any of these open
                                ' or first-patient types.
                                If ShiftRef.Splits(0).EndShiftType <> ShiftEndType.FROM_OPEN_UNTIL_REQUIRED AndAlso _
                                   ShiftRef.Splits(0).EndShiftType <> ShiftEndType.FROM_OPEN_UNTIL_CLOSE AndAlso _
                                   ShiftRef.Splits(0).EndShiftType <> ShiftEndType.FIRST_PATIENT_UNTIL_REQUIRED AndAlso _
                                   ShiftRef.Splits(0).EndShiftType <> ShiftEndType.FIRST_PATIENT_UNTIL_CLOSE AndAlso _
                                   ShiftRef.Splits(0).EndShiftType <> ShiftEndType.FROM_OPEN AndAlso _
                                   ShiftRef.Splits(0).EndShiftType <> ShiftEndType.FIRST_PATIENT Then

                                    ' The end-shift type moves onto the later split and the
                                    ' earlier split becomes NORMAL, so only one of the pair
                                    ' carries it.
                                    ShiftRef.Splits(SpanIndex).EndShiftType = ShiftRef.Splits(SpanIndex - 1).EndShiftType
                                    ShiftRef.Splits(SpanIndex - 1).EndShiftType = ShiftEndType.NORMAL
                                    Me.Invalidate()

                                End If

                            End If

                        End If

                    End If

                End If

            End If

        End If

        ' A backup is raised only for a left-button release that ended an action.
        If e.Button = MouseButtons.Left Then
            If mAction.Kind <> RosterAction.ActionKind.None Then
                RaiseEvent BackupRosterStrip(Me, Nothing)
            End If
        End If

        mAction.Kind = RosterAction.ActionKind.None

    End Sub

    ''' <summary>
    ''' Decides whether the role at RoleIndex may cover Span, given the public holiday parts of the
    ''' day in mDayPHParts.
    ''' </summary>
    Private Function RoleMeetsPHRule(ByVal RoleIndex As Int32, ByVal Span As clPeriod) As Boolean

        Dim i As Int32

        Select Case msRoleList(RoleIndex).PHFlag

            Case enmPubHolRules.APPLICABLE_NORMAL_ONLY

                ' Normal-only roles fail if the span overlaps any holiday part by even one minute.
                For i = 0 To mDayPHParts.Count - 1
                    If GetOverlapMinutes(mDayPHParts(i), Span) > 0 Then
                        RoleMeetsPHRule = False
                        Exit Function
                    End If
                Next

                RoleMeetsPHRule = True

            Case enmPubHolRules.APPLICABLE_PUB_HOLS_ONLY

                If mDayPHParts.Count > 0 Then
                    ' Holiday-only roles must start at or after the first part's start and end by
                    ' the last part's end. Only these two outer bounds are checked, so with parts
                    ' 08:00-12:00 and 14:00-18:00 a span of 10:00-15:00 still passes. With no
                    ' holiday parts, a holiday-only role always fails.
                    If IsTimeAtOrAfter(Span.StartTime, mDayPHParts(0).StartTime) AndAlso _
                       LessThanOrEqual(Span.EndTime, mDayPHParts(mDayPHParts.Count - 1).EndTime) Then
                        RoleMeetsPHRule = True
                    Else
                        RoleMeetsPHRule = False
                    End If
                Else
                    RoleMeetsPHRule = False
                End If

            Case Else

                RoleMeetsPHRule = True

        End Select

    End Function

    Private Sub tsmiRole_Click(sender As Object, e As EventArgs)

        Dim tsmi As ToolStripMenuItem
        Dim s() As String

        tsmi = CType(sender, ToolStripMenuItem)

        If Me.ShiftRef IsNot Nothing Then

            ' Items whose name contains this message text also carry a department index after a
            ' "|", which is applied before the role.
            If GetItemName(tsmi).Contains(StringTable.StringTable.GetMessageText(32762)) Then

                s = GetItemName(tsmi).Split("|"c)

                ' With a single split the change always goes to split 0, whatever the action's
                ' start index.
                If Me.ShiftRef.Splits.Count = 1 Then
                    Me.DeptIndex(0) = CInt(s(1))
                Else
                    Me.DeptIndex(mAction.StartIndex) = CInt(s(1))
                End If

            End If

            'if SINGLE split then different procedure..
            If Me.ShiftRef.Splits.Count = 1 AndAlso IsLocked(Me.ShiftRef.Splits(0)) = False Then

                ' The menu item's Tag holds the role index. Locked splits keep their role.
                Me(0) = CInt(tsmi.Tag)

            ElseIf Not IsLocked(Me.ShiftRef.Splits(mAction.StartIndex)) Then

                Me(mAction.StartIndex) = CInt(tsmi.Tag)

            End If

            Me.Refresh()

            RaiseEvent SelectionChanged(Me)
            RaiseEvent BackupRosterStrip(Me, Nothing)

        End If

    End Sub

    Private Sub tsmiDept_Click(sender As Object, e As EventArgs)

        Dim tsmi As ToolStripMenuItem
        Dim sDept As String
        Dim sOldDeptName As String

        tsmi = CType(sender, ToolStripMenuItem)

        If ShiftRef IsNot Nothing Then

            If ShiftRef.Splits.Count > 0 Then

                If Me.ShiftRef.Splits.Count = 1 Then

                    ' The user's access is checked against the department the split has now, not
                    ' the one being chosen. The change is allowed if restriction is off, the user
                    ' is a system engineer, or the user's accessible department list is empty or
                    ' contains that name.
                    sOldDeptName = GetDeptName(Me.DeptIndex(0))

                    If _comodFiles.Access.RestrictDepartments = False OrElse _
                       _comodFiles.Access.IsSystemEngineer OrElse _
                       _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Count = 0 OrElse _
                       _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Contains(sOldDeptName) Then
                        Me.DeptIndex(0) = CInt(tsmi.Tag)
                    End If

                    ' The role is cleared unless PersistRoleOnDeptSelect is set. This happens
                    ' outside the access check, so it also runs when the department change was
                    ' refused.
                    If Me.PersistRoleOnDeptSelect = False Then Me(0) = -1

                Else

                    ' This repeats the single-split logic for the split where the action started.
                    sDept = GetDeptName(Me.DeptIndex(mAction.StartIndex))

                    If _comodFiles.Access.RestrictDepartments = False OrElse _
                       _comodFiles.Access.IsSystemEngineer OrElse _
                       _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Count = 0 OrElse _
                       _comodFiles.Access.Users(GetLoggedInUserIndex(_comodFiles.Access)).AccessibleDepartments.Contains(sDept) Then
                        Me.DeptIndex(mAction.StartIndex) = CInt(tsmi.Tag)
                    End If

                    If Me.PersistRoleOnDeptSelect = False Then Me(mAction.StartIndex) = -1

                End If

                Me.Refresh()

                RaiseEvent SelectionChanged(Me)
                RaiseEvent BackupRosterStrip(Me, Nothing)

            End If

        End If

    End Sub

End Class
End Namespace
