Imports WelroDex.Cloud.Session
Imports ObsaTo.Core.Timesheet

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

    Private msAllowedRoles As List(Of String),
           mbForceRoleSelect As Boolean

    ' Allows the RosterStripAPI to know all about the roles

    Public Sub HideUnavailableRoles(AllowedRoles As List(Of String), DayPHParts As List(Of PHPart))

        ' This is used when a person is using the calendar to book other people into shifts.
        ' All instances of the tsShift there will be using the roster strip API to CONTROL the 
        ' shift details, so the roster strip API must honour the split selection context menu 
        ' details used in the Calendar to control the shift.

        ' Also used to hide the context menu items based on the
        ' employee being modified/entered by the viewer.

        mDayPHParts = _comodMain.Clone(DayPHParts)

        ' We need clear representation of the roles which are allowed to be visible
        msAllowedRoles.Clear()
        ' AddRange throws if AllowedRoles is Nothing, so callers must always pass a list. An empty
        ' list is allowed, and every role item is then hidden.
        msAllowedRoles.AddRange(AllowedRoles)

        ' Rebuilt from scratch on every call. For example, with roles A (IsOptAllow), B
        ' (IsOptAllow) and C, and AllowedRoles = {B, C}, this holds only B.
        mAllowedOptAllowRoles.Clear()
        For i As Integer = 0 To mAllRoles.Count - 1
            Dim oRole As RoleInfo = mAllRoles(i)
            If oRole.IsOptAllow AndAlso AllowedRoles.Contains(oRole.Name) Then
                mAllowedOptAllowRoles.Add(oRole.Name)
            End If
        Next

        ' This should be called before any use of the control to set shifts.
        ' It will be called online by the calendar to control the roles as part of the shift
        ' The best way to do this is to assign the roles to hide in the menu AND set any shifts with the hidden
        ' roles to something else.

        For i As Integer = 0 To mnuRightClick.Items.Count - 1
            If TypeOf mnuRightClick.Items.Item(i) Is ToolStripMenuItem Then
                ' Only items whose name starts with this string-table value are handled as single
                ' role entries. Every other ToolStripMenuItem is handled as a parent of role
                ' dropdowns.
                If StringResources2.StringTable.GetMessageText(163322) = mnuRightClick.Items.Item(i).Name.Substring(0, 1) Then
                    If mnuRightClick.Items.Item(i).Name <> StringResources2.StringTable.GetMessageText(302528) Then    ' No roles.
                        Dim lbVisible As Boolean = AllowedRoles.Contains(mnuRightClick.Items.Item(i).Text)
                        mnuRightClick.Items.Item(i).Visible = lbVisible
                        ' mbRoleVisible is indexed by the menu item's Tag, so every role item's
                        ' Tag must hold an index within mbRoleVisible.
                        mbRoleVisible(mnuRightClick.Items.Item(i).Tag) = lbVisible
                        If lbVisible = False Then
                            If ShiftRef IsNot Nothing Then
                                ' Check if in a split where the role is used
                                Dim lbAltered As Boolean = False
                                For j As Integer = 0 To ShiftRef.Splits.Count - 1

                                    If RoleIndex(j) = mnuRightClick.Items.Item(i).Tag Then
                                        ' Assign a non-hidden choice
                                        lbAltered = True
                                        RoleIndex(j) = -1      ' forces a setting when used
                                    End If

                                Next j
                                ' Raised at most once per hidden role, however many splits were
                                ' reset to -1.
                                If lbAltered Then
                                    RaiseEvent SelectionChanged(Me)
                                End If
                            End If
                        End If
                    End If
                Else
                    Dim menu As ToolStripMenuItem = mnuRightClick.Items.Item(i)
                    If menu.DropDownItems.Count > 0 Then
                        ' For this user and menu name the dropdown is two levels deep (groups,
                        ' then roles). Otherwise the roles sit directly under the menu.
                        If modSession.Username = StringResources2.StringTable.GetMessageText(302538) AndAlso menu.Name = StringResources2.StringTable.GetMessageText(302558) Then
                            For gCount As Integer = 0 To menu.DropDownItems.Count - 1
                                Dim groupMenu As ToolStripMenuItem = menu.DropDownItems(gCount)
                                For dCount As Integer = 0 To groupMenu.DropDownItems.Count - 1
                                    Dim lbVisible As Boolean = AllowedRoles.Contains(groupMenu.DropDownItems(dCount).Text)
                                    groupMenu.DropDownItems(dCount).Visible = lbVisible
                                    mbRoleVisible(groupMenu.DropDownItems(dCount).Tag) = lbVisible
                                    If lbVisible = False Then
                                        If ShiftRef IsNot Nothing Then
                                            Dim lbAltered As Boolean = False
                                            For j As Integer = 0 To ShiftRef.Splits.Count - 1

                                                If ShiftRef.Splits(j) IsNot Nothing AndAlso Me.RoleIndex(j) = groupMenu.DropDownItems(dCount).Tag Then
                                                    lbAltered = True
                                                    RoleIndex(j) = -1
                                                End If

                                            Next j
                                            If lbAltered Then
                                                RaiseEvent SelectionChanged(Me)
                                            End If
                                        End If
                                    End If

                                Next dCount
                            Next gCount
                        Else
                            For tCount As Integer = 0 To menu.DropDownItems.Count - 1
                                Dim lbVisible As Boolean = AllowedRoles.Contains(menu.DropDownItems(tCount).Text)
                                menu.DropDownItems(tCount).Visible = lbVisible
                                mbRoleVisible(menu.DropDownItems(tCount).Tag) = lbVisible
                                If lbVisible = False Then
                                    If ShiftRef IsNot Nothing Then
                                        Dim lbAltered As Boolean = False
                                        For j As Integer = 0 To ShiftRef.Splits.Count - 1

                                            If ShiftRef.Splits(j) IsNot Nothing AndAlso Me.RoleIndex(j) = menu.DropDownItems(tCount).Tag Then
                                                lbAltered = True
                                                RoleIndex(j) = -1
                                            End If

                                        Next j
                                        If lbAltered Then
                                            RaiseEvent SelectionChanged(Me)
                                        End If
                                    End If
                                End If

                            Next tCount
                        End If
                    End If

                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' The value is only stored and the control repainted, and no split is trimmed here.
    ''' ValidateSplitsFromNextAndPrevDays does the trimming.
    ''' </summary>
    Public Sub UpdateFixedSplitsForNextDay(FixedNextDay As Object)

        mFixedNextDay = FixedNextDay
        Me.Refresh()
    End Sub

    Public Sub UpdateFixedSplitsForPrevDay(FixedPrevDay As Object)

        mFixedPrevDay = FixedPrevDay

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Both neighbouring days are stored even when ShiftRef is Nothing. In that case no split is
    ''' trimmed.
    ''' </summary>
    Public Sub ValidateSplitsFromNextAndPrevDays(FixedPrevDay As Object, ByVal FixedNextDay As Object)

        mFixedPrevDay = FixedPrevDay
        mFixedNextDay = FixedNextDay

        If ShiftRef Is Nothing Then
            Exit Sub
        End If

        ' Walk the splits from last to first because a split may be removed inside the loop, and
        ' going backwards keeps the indices still to be visited pointing at the same splits.
        For i As Integer = ShiftRef.Splits.Count - 1 To 0 Step -1

            Dim lSplit As Object = ShiftRef.Splits(i)

            Dim lSpan As clPeriod = New clPeriod(mInit.[Date], CDate(lSplit.StartTime), CDate(lSplit.EndTime))
            lSpan = MaxSpanSize(lSpan, True)

            If lSpan.EndTime <= lSpan.StartTime Then
                ' The split is removed through a late-bound method whose name comes from the
                ' string table. That happens when clipping by MaxSpanSize leaves it with no
                ' length.
                CallByName(ShiftRef.Splits, StringResources2.StringTable.GetMessageText(304494), CallType.Method, i)
            Else
                ' we can record it back into the split immediately.
                lSplit.StartTime = lSpan.StartTime.ToDate(mInit.[Date], False)
                lSplit.EndTime = lSpan.EndTime.ToDate(mInit.[Date], False)
            End If

            lSplit = Nothing

        Next i
    End Sub

    Public Sub AddSplit(ByVal DayPHParts As List(Of PHPart), ByRef Split As Object, ByVal InvalidReason As String, ByVal RaiseChangedEvent As Boolean, _
                        Optional isReadOnly As Boolean = False, Optional ReadOnlySplitText As String = "")

        ' Add a new split to the end of the day.  You do not need to call sortsplits before adding a split using this method.
        ' AddSplit is designed to introduce NEW splits to the day and won't break if there are errors in the underlying data 
        ' (where a split starts before it previously ended)
        
        ReadOnlySplit = isReadOnly
        Me.ReadOnlySplitText = ReadOnlySplitText
        mDayPHParts = _comodMain.Clone(DayPHParts)
        Dim lSpan As New clPeriod(mInit.[Date], CDate(Split.StartTime), CDate(Split.EndTime))
        lSpan = MaxSpanSize(lSpan, True)
        ' Split is ByRef, so the caller's start and end times are replaced by the clipped ones.
        ' This happens even when the split is then rejected below and never added.
        Split.StartTime = lSpan.StartTime.ToDate(mInit.[Date], False)
        Split.EndTime = lSpan.EndTime.ToDate(mInit.[Date], False)

        ' Don't take any split to 0 or less minutes, even if we are forcing it to be long enough to be useful.
        If Split.EndTime <= Split.StartTime Then
            Exit Sub
        End If

        CallByName(ShiftRef.Splits, StringResources2.StringTable.GetMessageText(29900), CallType.Method, Split)

        ' now check that all our roles supply sufficient time for us
        ' if they don't then move the splits role to the authorised (that is, last) role.
        Dim newIndex As Integer

        ' This assumes the call above appends the split at the end of Splits. RoleIndex, DeptIndex
        ' and IsInvalid below are all set through this index.
        newIndex = ShiftRef.Splits.Count - 1

        ' The allocated shift API has selected role info in a different format to the roster strip API.
        ' the call therefore only comes through a bit differently.
        If mShiftType Is GetType(ObsaTo.Core.Timesheet.Shift) Then
            If Split.RoleName = "" Then
                RoleIndex(newIndex) = GetRoleIndex(Split.Name)
            Else
                RoleIndex(newIndex) = GetRoleIndex(Split.RoleName)
            End If
        Else
            RoleIndex(newIndex) = GetRoleIndex(Split.RoleName)
        End If
        ' A role that is hidden, or that fails the PH rule for the clipped span, is dropped so
        ' that a forced role can take its place.
        If RoleIndex(newIndex) <> -1 Then
            If mbRoleVisible(RoleIndex(newIndex)) = False OrElse RoleMeetsPHRule(RoleIndex(newIndex), lSpan) = False Then
                RoleIndex(newIndex) = -1
            End If
        End If
        If RoleIndex(newIndex) = -1 Then
            ' This stays -1 when mbForceRoleSelect is off or no role is visible.
            RoleIndex(newIndex) = GetRoleIndexForForcedRole()
        End If

        ' With no department given, the fallback order is msDeptForNewSplits, then
        ' msDefaultDepartment, then msSoleDepartment, then the first visible department.
        If Split.Department = "" Then
            If msDeptForNewSplits = "" Then
                If msDefaultDepartment = "" Then
                    If msSoleDepartment = "" Then
                        DeptIndex(newIndex) = GetFirstVisibleDeptIndex()
                    Else
                        DeptIndex(newIndex) = GetDeptIndex(msSoleDepartment)
                    End If
                Else
                    DeptIndex(newIndex) = GetDeptIndex(msDefaultDepartment)
                End If
            Else
                DeptIndex(newIndex) = GetDeptIndex(msDeptForNewSplits)
            End If
        Else
            ' Check that the department will be visible if the department being copied is selected.
            Dim lnDeptIndex As Integer = GetDeptIndex(Split.Department)
            ' An unknown department always goes to the fallback. A known but hidden department is
            ' kept when ShowShiftsInFilteredDepartmentOnly is set.
            If lnDeptIndex = -1 OrElse (lnDeptIndex <> -1 AndAlso mbDeptVisible(lnDeptIndex) = False) Then
                If lnDeptIndex <> -1 AndAlso ShowShiftsInFilteredDepartmentOnly Then
                    ' If department shifts are only shown when they match the current department - no need for further checks.
                Else
                    If msDeptForNewSplits = "" Then
                        If msDefaultDepartment = "" Then
                            If msSoleDepartment = "" Then
                                lnDeptIndex = GetFirstVisibleDeptIndex()
                            Else
                                lnDeptIndex = GetDeptIndex(msSoleDepartment)
                            End If
                        Else
                            lnDeptIndex = GetDeptIndex(msDefaultDepartment)
                        End If
                    Else
                        lnDeptIndex = GetDeptIndex(msDeptForNewSplits)
                    End If
                End If
            End If
            DeptIndex(newIndex) = lnDeptIndex
        End If

        ' Set the invalid reason before SortSplits, because newIndex is only known to be the new
        ' split's position until the splits are re-sorted.
        IsInvalid(newIndex) = InvalidReason
        SortSplits()

        Me.Refresh()

        If RaiseChangedEvent Then
            RaiseEvent SelectionChanged(Me)
        End If

    End Sub

    ''' <summary>
    ''' When forcing, this returns the lowest visible role index. It returns -1 when forcing is off
    ''' or no role is visible.
    ''' </summary>
    Private Function GetRoleIndexForForcedRole() As Integer
        ' force a role to be set.
        Dim lnLastVisible As Integer
        If mbForceRoleSelect Then
            lnLastVisible = mbRoleVisible.Count - 1
            For i As Integer = 0 To lnLastVisible
                If mbRoleVisible(i) Then
                    Return i
                End If
            Next i
        End If

        Return -1

    End Function

    Public Overloads Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    Public Function GetTimeX(ByVal CheckTime As Date) As Integer
        ' A bare Date is placed on the strip's own day, mInit.Date, before it is mapped to an X
        ' position.
        Return mBlocks.StartTimePos(New clTime(mInit.[Date], CheckTime))
    End Function

    Public Function GetTimeX(ByVal CheckTime As clTime) As Integer
        Return mBlocks.StartTimePos(CheckTime)
    End Function

    Public Sub RefreshOptions(ByVal MinimumSplitMins As Integer, ByVal NormalTextColour As Drawing.Color, ByVal NormalFillColour As Drawing.Color, _
                              ByVal InvalidTextColour As Drawing.Color, ByVal InvalidFillColour As Drawing.Color, _
                              ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color))

        ' The minimum split length in minutes is kept in mInit.LastSlot.
        mInit.LastSlot = MinimumSplitMins
        ' Role details are refreshed before the repaint below, so the new role colours and the
        ' base colours show together.
        RefreshRoleDetails(Roles, RoleTextColours, RoleFillColours)

        mcolNormText = NormalTextColour
        mcolNormFill = NormalFillColour
        mcolInvalidText = InvalidTextColour
        mcolInvalidFill = InvalidFillColour

        Me.Refresh()

    End Sub

End Class
End Namespace
