' Filters the strip's right-click menu down to the departments and roles allowed for a staff
' member's day. When an option is hidden, existing splits are moved off it, and SelectionChanged
' is raised if that changes any of them. The visibility flags recorded here (mbDeptVisible,
' mbRoleVisible) and the day's public-holiday parts kept in mDayPHParts are then used by AddSplit
' when it picks a role and department for a new split. The periods of the neighbouring days'
' splits are held in mFixedPrevDay and mFixedNextDay, which the validate routine refreshes before
' it trims each current split with MaxSpanSize and drops any split left empty. The remaining
' members pass options, colours and time positions through to the drawing state and repaint.
Imports System.Math
Imports System.Drawing.Drawing2D

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    ' record a situation in which only a single department is applicable to the staff member on this day
    ' (this variable is used to enforce USE DEPT)
    ' record a situation in which "all departments" applies but one is set as the default
    ' (this variable is used to enforce DEFAULT DEPT)

    Public Sub HideUnavailableDepts(ByVal AllowedDepts As List(Of String))
        ' Counts the menu departments named in AllowedDepts, whether or not the user can access
        ' them. If the count ends at exactly one, that department's text becomes msSoleDepartment
        ' after the loop.
        Dim lAllowedDeptCount As Integer = 0
        Dim sOnlyAllowedDept As String = ""
        ' Any exception inside the loop is swallowed and stops the scan, so the sole-department
        ' result below is computed only from the items processed up to that point.
        Try
            For j As Integer = 0 To mnuRightClick.Items.Count - 1
                If TypeOf (mnuRightClick.Items(j)) Is ToolStripMenuItem Then
                    ' Only items whose Name starts with "d" are treated as departments. Each one's
                    ' Tag is its index into mbDeptVisible and is compared with the DeptIndex
                    ' stored on splits.
                    If mnuRightClick.Items(j).Name.Substring(0, 1) = "d" Then
                        ' In this branch the department entries are the drop-down children of the
                        ' AddNewSplit item rather than top-level items, and each child gets the
                        ' same visibility and reassignment rules.
                        If Cloud.Session.modSession.Username = "admin" AndAlso mnuRightClick.Items(j).Name = "AddNewSplit" Then
                            Dim oMenu As ToolStripMenuItem = CType(mnuRightClick.Items(j), ToolStripMenuItem)
                            For jj As Integer = 0 To oMenu.DropDownItems.Count - 1
                                Dim sDeptName As String = oMenu.DropDownItems(jj).Text
                                Dim bInAllowedDepts As Boolean = AllowedDepts.Contains(sDeptName)
                                Dim bUserHasAccessToThisDept As Boolean
                                ' Access is granted when department restriction is off, the user
                                ' is a system engineer, the logged-in user has no department list,
                                ' or that list contains the name. Membership in AllowedDepts is
                                ' then also required.
                                bUserHasAccessToThisDept = (
                        RestrictDepartments = False OrElse _
                        IsSystemEngineer = True OrElse _
                        Users(LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _
                        Users(LoggedInUserIndex).AccessibleDepartments.Contains(sDeptName))
                                oMenu.DropDownItems(jj).Visible = True
                                If bInAllowedDepts = False Then bUserHasAccessToThisDept = False
                                oMenu.DropDownItems(jj).Visible = bUserHasAccessToThisDept
                                oMenu.DropDownItems(jj).Available = bUserHasAccessToThisDept
                                mbDeptVisible(CInt(oMenu.DropDownItems(jj).Tag)) = bUserHasAccessToThisDept
                                If bInAllowedDepts = True Then
                                    lAllowedDeptCount += 1
                                    sOnlyAllowedDept = oMenu.DropDownItems(jj).Text
                                Else
                                    Dim FoundChanges As Boolean = False
                                    ' set the splits with the disalloewd deptname to the first dept in the list
                                    For i As Integer = 0 To Splits.Count - 1
                                        If Splits(i).Span IsNot Nothing Then
                                            If Splits(i).DeptIndex = oMenu.DropDownItems(jj).Tag Then
                                                FoundChanges = True
                                                ' With no allowed departments at all, the affected
                                                ' splits lose their department (-1). Otherwise they
                                                ' all move to the first name in AllowedDepts; for
                                                ' example, allowed {"Ward A","ICU"} moves every
                                                ' split of a hidden "Theatre" to Ward A's index.
                                                If AllowedDepts.Count = 0 Then
                                                    Splits(i).DeptIndex = -1
                                                Else
                                                    Splits(i).DeptIndex = GetDeptIndex(AllowedDepts(0))
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' SelectionChanged fires once for each hidden department that
                                    ' had splits, so one call can raise it several times.
                                    If FoundChanges Then
                                        RaiseEvent SelectionChanged(Me)
                                    End If
                                End If
                            Next
                        Else
                            Dim bInAllowedDepts As Boolean = AllowedDepts.Contains(mnuRightClick.Items(j).Text)
                            Dim bUserHasAccessToThisDept As Boolean
                            ' Same access rule as in the drop-down branch, applied to the
                            ' top-level item's text.
                            bUserHasAccessToThisDept = (
                        RestrictDepartments = False OrElse _
                        IsSystemEngineer = True OrElse _
                        Users(LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _
                        Users(LoggedInUserIndex).AccessibleDepartments.Contains(mnuRightClick.Items(j).Text))
                            mnuRightClick.Items(j).Visible = True                                   ' True at beginning and False below if not in allowed depts
                            If bInAllowedDepts = False Then bUserHasAccessToThisDept = False
                            ' Visible and Available both take the combined result, so the True set
                            ' above survives only for items that are both allowed and accessible
                            ' to this user.
                            mnuRightClick.Items(j).Visible = bUserHasAccessToThisDept
                            mnuRightClick.Items(j).Available = bUserHasAccessToThisDept
                            ' The same result is recorded in mbDeptVisible, keyed by the item's
                            ' Tag, so later code can check department visibility without walking
                            ' the menu.
                            mbDeptVisible(CInt(mnuRightClick.Items(j).Tag)) = bUserHasAccessToThisDept
                            If bInAllowedDepts = True Then
                                lAllowedDeptCount += 1
                                sOnlyAllowedDept = mnuRightClick.Items(j).Text
                            Else
                                Dim FoundChanges As Boolean = False
                                ' set the splits with the disalloewd deptname to the first dept in the list
                                For i As Integer = 0 To Splits.Count - 1
                                    If Splits(i).Span IsNot Nothing Then
                                        If Splits(i).DeptIndex = mnuRightClick.Items(j).Tag Then
                                            FoundChanges = True
                                            ' Same reassignment as above: -1 when nothing is
                                            ' allowed, otherwise the first allowed department.
                                            If AllowedDepts.Count = 0 Then
                                                Splits(i).DeptIndex = -1
                                            Else
                                                Splits(i).DeptIndex = GetDeptIndex(AllowedDepts(0))
                                            End If
                                        End If
                                    End If
                                Next
                                If FoundChanges Then
                                    RaiseEvent SelectionChanged(Me)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        ' msSoleDepartment is the third fallback in AddSplit's department choice, after the
        ' new-split department and the default department.
        If lAllowedDeptCount = 1 Then
            msSoleDepartment = sOnlyAllowedDept
        Else
            msSoleDepartment = ""
        End If
        ' This second pass changes nothing. It only writes each visible department item except
        ' "dNew" to the console with its position, text and visibility.
        For j As Integer = 0 To mnuRightClick.Items.Count - 1
            If TypeOf (mnuRightClick.Items(j)) Is ToolStripMenuItem Then
                If mnuRightClick.Items(j).Name.Substring(0, 1) = "d" Then
                    If mnuRightClick.Items(j).Name <> "dNew" Then
                        Dim bInAllowedDepts As Boolean = AllowedDepts.Contains(mnuRightClick.Items(j).Text)
                        If mnuRightClick.Items(j).Visible = True Then
                            Console.WriteLine(j.ToString & mnuRightClick.Items(j).Text & ":" & mnuRightClick.Items(j).Visible.ToString)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    Public Sub HideUnavailableRoles(ByVal AllowedRoles As List(Of String), ByVal DayPHParts As List(Of clPeriod))
        ' The public-holiday parts are cloned and kept in mDayPHParts so RoleMeetsPHRule can test
        ' spans passed to later AddSplit calls against this day.
        mDayPHParts = Clone(DayPHParts)
        For j As Integer = 0 To mnuRightClick.Items.Count - 1
            If TypeOf (mnuRightClick.Items(j)) Is ToolStripMenuItem Then
                ' Role items are top-level entries whose Name starts with "r", excluding "rNone".
                ' Each Tag indexes mbRoleVisible and is compared with the RoleIndex stored on
                ' splits.
                If mnuRightClick.Items(j).Name.Substring(0, 1) = "r" AndAlso mnuRightClick.Items(j).Name <> "rNone" Then
                    Dim bVisible As Boolean = AllowedRoles.Contains(mnuRightClick.Items(j).Text)
                    mnuRightClick.Items(j).Visible = bVisible
                    mbRoleVisible(CInt(mnuRightClick.Items(j).Tag)) = bVisible
                    ' Hiding a role clears the role (-1) of every split with a span that uses it,
                    ' rather than moving the split to another role as departments do.
                    If bVisible = False Then
                        Dim FoundChanges As Boolean = False
                        For jj As Integer = 0 To Splits.Count - 1
                            If Splits(jj).Span IsNot Nothing Then
                                If Splits(jj).RoleIndex = mnuRightClick.Items(j).Tag Then
                                    FoundChanges = True
                                    Splits(jj).RoleIndex = -1
                                End If
                            End If
                        Next
                        If FoundChanges Then
                            RaiseEvent SelectionChanged(Me)
                        End If
                    End If
                Else
                    ' Every other top-level menu item reaches this branch, including "rNone" and
                    ' the department items. Only items with drop-down children are examined, and
                    ' those children are filtered as roles.
                    Dim oMenu As ToolStripMenuItem = CType(mnuRightClick.Items(j), ToolStripMenuItem)
                    If oMenu.DropDownItems.Count > 0 Then
                        ' For the admin's AddNewSplit menu the roles sit two levels down, under
                        ' each department child. Each department's role list is filtered
                        ' separately, but all of them write to the same mbRoleVisible slots by
                        ' Tag.
                        If Cloud.Session.modSession.Username = "admin" AndAlso oMenu.Name = "AddNewSplit" Then
                            For jj As Integer = 0 To oMenu.DropDownItems.Count - 1
                                Dim oDropMenu As ToolStripMenuItem = CType(oMenu.DropDownItems(jj), ToolStripMenuItem)
                                For kk As Integer = 0 To oDropMenu.DropDownItems.Count - 1
                                    Dim bVisible As Boolean = AllowedRoles.Contains(oDropMenu.DropDownItems(kk).Text)
                                    oDropMenu.DropDownItems(kk).Visible = bVisible
                                    mbRoleVisible(CInt(oDropMenu.DropDownItems(kk).Tag)) = bVisible
                                    If bVisible = False Then
                                        Dim FoundChanges As Boolean = False
                                        For l As Integer = 0 To Splits.Count - 1
                                            If Splits(l).Span IsNot Nothing Then
                                                If Splits(l).RoleIndex = oDropMenu.DropDownItems(kk).Tag Then
                                                    FoundChanges = True
                                                    Splits(l).RoleIndex = -1
                                                End If
                                            End If
                                        Next
                                        If FoundChanges Then
                                            RaiseEvent SelectionChanged(Me)
                                        End If
                                    End If
                                Next
                            Next
                        Else
                            ' One-level case: the item's direct children are the roles, filtered
                            ' and cleared from splits as above.
                            For jj As Integer = 0 To oMenu.DropDownItems.Count - 1
                                Dim bVisible As Boolean = AllowedRoles.Contains(oMenu.DropDownItems(jj).Text)
                                oMenu.DropDownItems(jj).Visible = bVisible
                                mbRoleVisible(CInt(oMenu.DropDownItems(jj).Tag)) = bVisible
                                If bVisible = False Then
                                    Dim FoundChanges As Boolean = False
                                    For l As Integer = 0 To Splits.Count - 1
                                        If Splits(l).Span IsNot Nothing Then
                                            If Splits(l).RoleIndex = oMenu.DropDownItems(jj).Tag Then
                                                FoundChanges = True
                                                Splits(l).RoleIndex = -1
                                            End If
                                        End If
                                    Next
                                    If FoundChanges Then
                                        RaiseEvent SelectionChanged(Me)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub SetFixedSplitsForNextDay(ByVal FixedNextDay As clRoster.clSplits)
        ' The list is rebuilt from scratch on every call, so earlier next-day periods never
        ' linger. Each next-day split's span is passed through MinSpanSize with 1440 before being
        ' stored.
        mFixedNextDay = New List(Of clPeriod)

        For i As Integer = 0 To FixedNextDay.Count - 1
            mFixedNextDay.Add(MinSpanSize(FixedNextDay.Item(i).Span, 1440))
        Next
    End Sub
    Private Sub SetFixedSplitsForPrevDay(ByVal FixedPrevDay As clRoster.clSplits)
        ' Same as for the next day, filling mFixedPrevDay from the previous day's splits.
        mFixedPrevDay = New List(Of clPeriod)

        For i As Integer = 0 To FixedPrevDay.Count - 1
            mFixedPrevDay.Add(MinSpanSize(FixedPrevDay.Item(i).Span, 1440))
        Next
    End Sub

    Public Sub UpdateFixedSplitsForNextDay(ByVal FixedNextDay As clRoster.clSplits)
        SetFixedSplitsForNextDay(FixedNextDay)
        ' Refresh repaints at once so the new neighbouring-day periods are drawn.
        Me.Refresh()
    End Sub
    Public Sub UpdateFixedSplitsForPrevDay(ByVal FixedPrevDay As clRoster.clSplits)
        SetFixedSplitsForPrevDay(FixedPrevDay)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Sets both neighbour lists without repainting or touching the current splits, unlike
    ''' ValidateSplitsFromNextAndPrevDays.
    ''' </summary>
    Public Sub SetSplitsFromNextAndPrevDays(ByVal FixedPrevDay As clRoster.clSplits, ByVal FixedNextDay As clRoster.clSplits)
        SetFixedSplitsForPrevDay(FixedPrevDay)
        SetFixedSplitsForNextDay(FixedNextDay)
    End Sub

    Public Sub ValidateSplitsFromNextAndPrevDays(ByVal FixedPrevDay As clRoster.clSplits, ByVal FixedNextDay As clRoster.clSplits)
        SetFixedSplitsForPrevDay(FixedPrevDay)
        SetFixedSplitsForNextDay(FixedNextDay)
        ' Iterating from the last index down lets RemoveAt drop a split without shifting the ones
        ' not yet visited.
        For i As Integer = Splits.Count - 1 To 0 Step -1
            With Splits(i)
                If .Span IsNot Nothing Then
                    Dim ONA As clPeriod
                    ' This runs after both neighbour lists above are refreshed. A result whose end
                    ' is not after its start leaves nothing of the split, so the split is removed.
                    ONA = MaxSpanSize(.Span, True)
                    If ONA.EndTime <= ONA.StartTime Then
                        Splits.RemoveAt(i)
                    Else
                        ' Start and end are copied into new clTime objects rather than sharing the
                        ' instances held by ONA.
                        .Span.StartTime = New clTime(ONA.StartTime)
                        .Span.EndTime = New clTime(ONA.EndTime)
                    End If
                End If
            End With
        Next        ' i
    End Sub

    Public Sub AddSplit(ByVal DayPHParts As List(Of clPeriod), _
                        ByVal Span As clPeriod, _
                        ByVal RoleType As String, _
                        ByVal InvalidReason As String, _
                        ByVal Department As String, _
                        ByVal RaiseChangedEvent As Boolean, _
                        Optional ByVal EndShiftType As modEnums.enmSplitEnds = modEnums.enmSplitEnds.NORMAL, _
                        Optional ByVal SplitIsLocked As Boolean = False, _
                         Optional ByVal isReadOnly As Boolean = False, _
                         Optional ByVal ReadOnlySplitText As String = "")

        ' These read-only settings are control-wide fields. Every call overwrites them, even one
        ' that later exits because the span is empty.
        ReadOnlySplit = isReadOnly
        Me.ReadOnlySplitText = ReadOnlySplitText


        mDayPHParts = Clone(DayPHParts)

        Dim oSplit As New SplitInfo
        oSplit.Span = New clPeriod(Span)
        oSplit.SplitLocked = SplitIsLocked
        oSplit.Span = MaxSpanSize(oSplit.Span, True)    ' ensure is not longer than 24 hours
        ' A span that trims to nothing is dropped silently: no split is added, nothing is
        ' repainted and no event is raised.
        If oSplit.Span.EndTime <= oSplit.Span.StartTime Then Exit Sub

        oSplit.RoleIndex = GetRoleIndex(RoleType)
        If oSplit.RoleIndex <> -1 Then
            ' A named role is kept only if its menu item is visible and it passes the
            ' public-holiday rule. The rule is checked against the span as passed in, not the
            ' trimmed one.
            If mbRoleVisible(oSplit.RoleIndex) = False OrElse Not RoleMeetsPHRule(oSplit.RoleIndex, Span) Then
                oSplit.RoleIndex = -1
            End If
        End If
        ' When role selection is forced this becomes the first visible role. Otherwise the split
        ' stays without a role (-1).
        If oSplit.RoleIndex = -1 Then
            oSplit.RoleIndex = GetRoleIndexForForcedRole()        ' This used to automatically set the role index to the first visible role, but that is no longer necessarily the best thing to do
        End If


        ' With no department given, the choice falls through msDeptForNewSplits, then
        ' msDefaultDepartment, then msSoleDepartment, and finally the first visible department,
        ' taking the first one that is not empty.
        If Department = "" Then
            If msDeptForNewSplits = "" Then
                If msDefaultDepartment = "" Then
                    If msSoleDepartment = "" Then
                        oSplit.DeptIndex = GetFirstVisibleDeptIndex()
                    Else
                        oSplit.DeptIndex = GetDeptIndex(msSoleDepartment)
                    End If
                Else
                    oSplit.DeptIndex = GetDeptIndex(msDefaultDepartment)
                End If
            Else
                    oSplit.DeptIndex = GetDeptIndex(msDeptForNewSplits)
            End If
        Else
            ' A named department that GetDeptIndex resolves is used as found. Only an unresolved
            ' name (-1) falls back through the same chain used for an empty name.
            Dim lIndex As Integer = GetDeptIndex(Department)
            If lIndex = -1 Then
                If lIndex = -1 OrElse mbDeptVisible(lIndex) = False Then


                    If msDeptForNewSplits = "" Then
                        If msDefaultDepartment = "" Then
                            If msSoleDepartment = "" Then
                                lIndex = GetFirstVisibleDeptIndex()
                            Else
                                lIndex = GetDeptIndex(msSoleDepartment)
                            End If
                        Else
                            lIndex = GetDeptIndex(msDefaultDepartment)
                        End If
                    Else
                            lIndex = GetDeptIndex(msDeptForNewSplits)
                    End If

                End If
            End If
            oSplit.DeptIndex = lIndex
        End If

        oSplit.EndShiftType = EndShiftType
        oSplit.Invalid = InvalidReason
        Splits.Add(oSplit)
        ' Sorting after each add keeps Splits in SplitInfoComparer order, so indexes held from
        ' before the call may no longer point at the same split.
        Splits.Sort(New SplitInfoComparer)
        Me.Refresh()

        ' With False the split is still added and drawn, but listeners are not notified.
        If RaiseChangedEvent = True Then
            RaiseEvent SelectionChanged(Me)
        End If
    End Sub

    ''' <summary>
    ''' Decides whether a role may cover Span on this day, using the mDayPHParts stored by the
    ''' latest AddSplit or HideUnavailableRoles call.
    ''' </summary>
    Private Function RoleMeetsPHRule(ByVal RoleIndex As Integer, ByVal Span As clPeriod) As Boolean
        Dim lApplicablePH As enmPubHolRules = msRoleList(RoleIndex).PHFlag
        Select Case lApplicablePH
            Case enmPubHolRules.APPLICABLE_PUB_HOLS_AND_NORMAL
                Return True
            Case enmPubHolRules.APPLICABLE_NORMAL_ONLY
                ' Normal-only roles fail when any public-holiday part overlaps the span. For
                ' example, a holiday part covering the whole day rejects every span, while an
                ' empty mDayPHParts accepts all spans.
                Dim n As Integer = mDayPHParts.Count - 1
                For j As Integer = 0 To n
                    If CheckIfPeriodsOverlap(mDayPHParts.Item(j), Span) > 0 Then
                        Return False
                    End If
                Next
            Case enmPubHolRules.APPLICABLE_PUB_HOLS_ONLY
                ' Holiday-only roles need at least one overlapping holiday part, so with no
                ' holiday parts they are always rejected.
                For j As Integer = 0 To mDayPHParts.Count - 1
                    If OverlapPeriods(mDayPHParts.Item(j), Span, True) Then
                        Return True
                    End If
                Next
                Return False
        End Select
        ' Normal-only roles that find no overlap end here, as do roles with any other flag value;
        ' all of them are accepted.
        Return True
    End Function

    ''' <summary>
    ''' Returns the lowest index whose role is visible when forced selection is on; for example,
    ''' visibility {False, True, True} gives 1. With forcing off, or no visible role, it returns -1.
    ''' </summary>
    Private Function GetRoleIndexForForcedRole() As Integer
        If mbForceRoleSelect = True Then
            For i As Integer = 0 To mbRoleVisible.Count - 1
                If mbRoleVisible(i) = True Then
                    Return i
                End If
            Next
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Passes straight through to the base control's Enabled.
    ''' </summary>
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    Public Function GetTimeX(ByVal CheckTime As clTime) As Integer
        ' Converts a time to its horizontal position using the current block layout in mBlocks.
        Return mBlocks.StartTimePos(CheckTime)
    End Function

    Public Overloads Sub RefreshOptions(ByVal MinimumSplitMins As Integer, _
                                        ByVal NormalTextColour As Color, _
                                        ByVal NormalFillColour As Color, _
                                        ByVal InvalidTextColour As Color, _
                                        ByVal InvalidFillColour As Color, _
                                        ByVal Roles As List(Of RoleInfo), _
                                        ByVal RoleTextColours As List(Of Color), _
                                        ByVal RoleFillColours As List(Of Color))

        ' The minimum split length is kept in mInit.EndMinute. Role details and colours are both
        ' updated before the single repaint at the end.
        mInit.EndMinute = MinimumSplitMins
        RefreshRoleDetails(Roles, RoleTextColours, RoleFillColours)

        mcolNormText = NormalTextColour
        mcolNormFill = NormalFillColour
        mcolInvalidText = InvalidTextColour
        mcolInvalidFill = InvalidFillColour

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Unlike RefreshOptions this does not repaint, so the new colours appear only on the control's
    ''' next paint.
    ''' </summary>
    Public Overloads Sub RefreshColours(ByVal NormalTextColour As Color, _
                                        ByVal NormalFillColour As Color)
        mcolNormText = NormalTextColour
        mcolNormFill = NormalFillColour
    End Sub


End Class
End Namespace
