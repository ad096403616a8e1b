' Lets a roster strip control hold and edit the splits of one shift, and rebuild its right-click
' menu of roles and departments. Split times are clamped by MaxSpanSize against the shift date,
' and splits that shrink to nothing are dropped or refused. The role, department and
' invalid-reason values for each split sit in indexed properties keyed by the split's position in
' ShiftRef.Splits. The refresh methods fill the visibility and colour arrays that AddSplit and the
' menu read, so those arrays need an entry for every role and department index looked up.
Imports SolriNia.Core

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Stores the neighbouring days' shifts, then re-clamps every existing split and drops any that
    ''' no longer has positive length. With no ShiftRef nothing is checked, but the two neighbouring
    ''' shifts are still stored.
    ''' </summary>
    Public Sub ValidateSplitsFromNextAndPrevDays(ByVal FixedPrevDay As Shift, ByVal FixedNextDay As Shift)
        mFixedPrevDay = FixedPrevDay
        mFixedNextDay = FixedNextDay
        If Not ShiftRef Is Nothing Then
            Dim DeleteSplitIndex As Integer
            Dim Split As Split = Nothing

            ' Walks backwards so that RemoveAt does not shift splits that have not been visited
            ' yet.
            For DeleteSplitIndex = ShiftRef.Splits.Count - 1 To 0 Step -1

                Split = ShiftRef.Splits(DeleteSplitIndex)

                Dim FixedSplit As New clPeriod(mInit.ShiftDate, Split.StartTime, Split.EndTime)

                'gets the fixed size of the split
                FixedSplit = MaxSpanSize(FixedSplit, True)

                ' A clamped period whose end is at or before its start has zero or negative
                ' length, so the split is deleted rather than kept empty.
                If FixedSplit.EndTime <= FixedSplit.StartTime Then

                    ShiftRef.Splits.RemoveAt(DeleteSplitIndex)

                Else
                    ' Writes the clamped times back onto the same Split object as dates anchored
                    ' to the shift date.
                    Split.StartTime = FixedSplit.StartTime.ToDate(mInit.ShiftDate, False)
                    Split.EndTime = FixedSplit.EndTime.ToDate(mInit.ShiftDate, False)
                End If
                Split = Nothing
            Next

        End If
    End Sub
    ''' <summary>
    ''' Clamps the split's times, appends it only if it still has positive length, then resolves a
    ''' role and a department for it. Split is ByRef and its times are overwritten even when the
    ''' split ends up not being added. SelectionChanged fires only if the split was added and
    ''' RaiseChangedEvent is True.
    ''' </summary>
    Public Sub AddSplit(ByVal DayPHParts As List(Of clPeriod), ByRef Split As Split, ByVal InvalidReason As String, ByVal RaiseChangedEvent As Boolean, Optional isReadOnly As Boolean = False, Optional ReadOnlySplitText As String = "")
        Me.ReadOnlySplit = isReadOnly
        Me.ReadOnlySplitText = ReadOnlySplitText

        ' Keeps a copy of the public-holiday parts, so later changes to the caller's list do not
        ' reach this control.
        mDayPHParts = Clone(DayPHParts)
        Dim FixedSplit As New clPeriod(mInit.ShiftDate, Split.StartTime, Split.EndTime)

        'gets the fixed size of the split
        FixedSplit = MaxSpanSize(FixedSplit, True)

        Split.StartTime = FixedSplit.StartTime.ToDate(mInit.ShiftDate, False)
        Split.EndTime = FixedSplit.EndTime.ToDate(mInit.ShiftDate, False)

        If Split.EndTime > Split.StartTime Then
            ShiftRef.Splits.Add(Split)

            ' z is the position of the split just appended, which keys the RoleIndex, DeptIndex
            ' and IsInvalid entries set below.
            Dim z As Integer = ShiftRef.Splits.Count - 1
            Me.RoleIndex(z) = GetRoleIndex(Split.Role)


            If Me.RoleIndex(z) <> -1 Then
                ' A known role is dropped to -1 if it is hidden or fails RoleMeetsPHRule for the
                ' clamped period. OrElse skips the rule check once the role is hidden.
                If mbRoleVisible(Me.RoleIndex(z)) = False OrElse RoleMeetsPHRule(Me.RoleIndex(z), FixedSplit) = False Then
                    Me.RoleIndex(z) = -1
                End If
            End If

            ' Falls back to the forced role, which can still be -1 when forcing is off or no role
            ' is visible.
            If Me.RoleIndex(z) = -1 Then
                Me.RoleIndex(z) = GetRoleIndexForForcedRole()
            End If


            ' An empty department takes the first non-empty of the new-split department, the
            ' default department and the sole department. If all three are empty, the first
            ' visible department is used. For example, empty new-split and default departments
            ' with a sole department of "A" give GetDeptIndex("A").
            If Split.Department = "" Then
                If msDeptForNewSplits = "" Then
                    If msDefaultDepartment = "" Then
                        If msSoleDepartment = "" Then
                            Me.DeptIndex(z) = GetFirstVisibleDeptIndex()
                        Else
                            Me.DeptIndex(z) = GetDeptIndex(msSoleDepartment)
                        End If
                    Else
                        Me.DeptIndex(z) = GetDeptIndex(msDefaultDepartment)
                    End If
                Else
                    Me.DeptIndex(z) = GetDeptIndex(msDeptForNewSplits)
                End If

            Else
                Dim DeptIndex As Integer = GetDeptIndex(Split.Department)
                ' OrElse keeps mbDeptVisible from being indexed with -1 when the name is unknown.
                ' An unknown or hidden department goes through the same fallback chain as an empty
                ' one.
                If DeptIndex = -1 OrElse mbDeptVisible(DeptIndex) = False Then
                    If msDeptForNewSplits = "" Then
                        If msDefaultDepartment = "" Then
                            If msSoleDepartment = "" Then
                                DeptIndex = GetFirstVisibleDeptIndex()
                            Else
                                DeptIndex = GetDeptIndex(msSoleDepartment)
                            End If
                        Else
                            DeptIndex = GetDeptIndex(msDefaultDepartment)
                        End If
                    Else
                        DeptIndex = GetDeptIndex(msDeptForNewSplits)
                    End If
                End If
                Me.DeptIndex(z) = DeptIndex
            End If


            ' Stores the caller's invalid reason against the new split's position.
            Me.IsInvalid(z) = InvalidReason
            SortSplits()
            Me.Refresh()

            If RaiseChangedEvent Then RaiseEvent SelectionChanged(Me)
        End If
    End Sub
    ''' <summary>
    ''' Returns -1 unless role selection is forced. Otherwise it returns the first visible role
    ''' index, or -1 if none is visible. For example, visibility {False, True, True} gives 1.
    ''' </summary>
    Private Function GetRoleIndexForForcedRole() As Integer

        Dim iRoleCount As Integer
        Dim x As Integer
        If mbForceRoleSelect = False Then Return -1

        iRoleCount = mbRoleVisible.Count - 1

        For x = 0 To iRoleCount
            If mbRoleVisible(x) Then Exit For
        Next
        ' If the loop finds nothing, x ends one past the last index. The x > iRoleCount test
        ' short-circuits before mbRoleVisible(x) would go out of range. With an empty array,
        ' iRoleCount is -1, so x = 0 also returns -1.
        If (x > iRoleCount) OrElse (mbRoleVisible(x) = False) Then
            x = -1
        End If
        Return x

    End Function
    ''' <summary>
    ''' Shadows hides the base property rather than overriding it, so code holding a base
    ''' UserControl reference reaches MyBase.Enabled directly.
    ''' </summary>
    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value

        End Set
    End Property
    Public Function GetTimeX(ByVal CheckTime As Date) As Integer
        'converts a time to its position in the containing strip
        Dim t As New clTime(mInit.ShiftDate, CheckTime)
        Return GetStartTimePosition(mBlocks, t)
    End Function

    Public Function GetTimeX(ByVal CheckTime As clTime) As Integer

        'converts a time to its position in the containing strip
        Return GetStartTimePosition(mBlocks, CheckTime)
    End Function
    ''' <summary>
    ''' Rebuilds roles and the role menu, replaces the normal and invalid colours, then repaints.
    ''' MinimumSplitMins is stored in mInit.EndX.
    ''' </summary>
    Public Sub RefreshOptions(ByVal MinimumSplitMins As Integer, ByVal NormalTextColour As System.Drawing.Color, _
                              ByVal NormalFillColour As System.Drawing.Color, ByVal InvalidTextColour As System.Drawing.Color,
                              ByVal InvalidFillColour As System.Drawing.Color, ByVal Roles As List(Of RoleInfo), _
                              ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color))
        mInit.EndX = MinimumSplitMins

        RefreshRoleDetails(Roles, RoleTextColours, RoleFillColours)

        mcolNormText = NormalTextColour
        mcolNormFill = NormalFillColour
        mcolInvalidText = InvalidTextColour
        mcolInvalidFill = InvalidFillColour
        Me.Refresh()

    End Sub
    ''' <summary>
    ''' Only stores the colours. Nothing is repainted until the control next refreshes.
    ''' </summary>
    Public Sub RefreshColours(ByVal NormalTextColour As System.Drawing.Color, ByVal NormalFillColour As System.Drawing.Color)

        mcolNormText = NormalTextColour
        mcolNormFill = NormalFillColour
    End Sub

    ''' <summary>
    ''' Replaces the department list, their colours and the department menu entries. A Nothing list
    ''' leaves everything unchanged.
    ''' </summary>
    Public Sub RefreshDeptDetailsLinked(ByVal Depts() As String, ByVal DeptTextColours() As System.Drawing.Color, ByVal DeptFillColours() As System.Drawing.Color)
        If Not Depts Is Nothing Then
            Dim d As Integer
            msDeptList.Clear()
            For d = 0 To Depts.Length - 1
                msDeptList.Add(Depts(d))
            Next

            ReDim mbDeptVisible(Depts.Length - 1)
            ReDim mcolDeptText(Depts.Length - 1)
            ReDim mcolDeptFill(Depts.Length - 1)
            ' Every department starts visible. Missing colours default to black text on white, so
            ' three departments with one text colour give departments 1 and 2 black text.
            For d = 0 To Depts.Length - 1   'Dont bother checking if they are the same coz they can be the same
                mbDeptVisible(d) = True
                msDeptList(d) = Depts(d)
                If Not DeptTextColours Is Nothing AndAlso d < DeptTextColours.Length Then
                    mcolDeptText(d) = DeptTextColours(d)
                Else
                    mcolDeptText(d) = System.Drawing.Color.Black
                End If

                If Not DeptFillColours Is Nothing AndAlso d < DeptFillColours.Length Then
                    mcolDeptFill(d) = DeptFillColours(d)
                Else
                    mcolDeptFill(d) = System.Drawing.Color.White
                End If
            Next

            ' Removes every menu item whose name starts with the marker character. Role refreshes
            ' remove the same items, so whichever refresh runs last decides what the marker-named
            ' part of the menu holds.
            For d = mnuRightClick.Items.Count - 1 To 0 Step -1
                If mnuRightClick.Items(d).Name.Substring(0, 1) = "Ý" Then mnuRightClick.Items.RemoveAt(d)
            Next

            Dim mnuSeparator As New ToolStripSeparator
            mnuSeparator.Name = "Ý"
            mnuRightClick.Items.Add(mnuSeparator)

            Dim tsmiDept As ToolStripMenuItem
            Dim s As String
            For d = 0 To Depts.Length - 1
                tsmiDept = New ToolStripMenuItem(Depts(d), Nothing, AddressOf tsmiDept_Click)
                tsmiDept.ForeColor = mcolDeptText(d)
                tsmiDept.BackColor = mcolDeptFill(d)
                ' Tag carries the department index that tsmiDept_Click receives through the
                ' sender.
                tsmiDept.Tag = d
                tsmiDept.Name = "Ý" & d.ToString
                mnuRightClick.Items.Add(tsmiDept)

                ' Linked roles are listed under their department only if they also exist in the
                ' current role list. Their names encode both the department and role indexes.
                If DeptRoleLink.Contains(Depts(d)) Then
                    For Each s In DeptRoleLink(Depts(d))
                        If RoleListContains(s) Then
                            Dim tsmi As New ToolStripMenuItem(s, Nothing, AddressOf tsmiRole_Click)
                            tsmi.ForeColor = mcolRoleText(GetRoleIndex(s))
                            tsmi.BackColor = mcolRoleFill(GetRoleIndex(s))
                            tsmi.Tag = GetRoleIndex(s)
                            tsmi.Name = "ÝDeptÝ" & d.ToString & "Ý" & GetRoleIndex(s).ToString
                            mnuRightClick.Items.Add(tsmi)
                            tsmiDept.DropDownItems.Add(tsmi)
                        End If
                    Next
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Like RefreshRoleDetails, but roles that have an entry in RoleDeptLink are left out of the
    ''' top-level menu. With no roles, the list is cleared while the old visibility, colour arrays
    ''' and menu items stay as they were.
    ''' </summary>
    Public Sub RefreshRoleDetailsLinked(ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color))
        msRoleList.Clear()

        If Roles.Count > 0 Then
            msRoleList = Clone(Roles)


            ReDim mbRoleVisible(Roles.Count - 1)
            ReDim mcolRoleText(Roles.Count - 1)
            ReDim mcolRoleFill(Roles.Count - 1)

            For r As Integer = 0 To Roles.Count - 1
                mbRoleVisible(r) = True
                msRoleList(r) = Roles(r)

                If r < RoleTextColours.Count Then
                    mcolRoleText(r) = RoleTextColours(r)
                Else
                    mcolRoleText(r) = Color.Black
                End If

                If r < RoleFillColours.Count Then
                    mcolRoleFill(r) = RoleFillColours(r)
                Else
                    mcolRoleFill(r) = Color.White
                End If

            Next


            For z As Integer = mnuRightClick.Items.Count - 1 To 0 Step -1
                If mnuRightClick.Items(z).Name.Substring(0, 1) = "Ý" Then mnuRightClick.Items.RemoveAt(z)
            Next

            Dim mnuSeparator As New ToolStripSeparator
            mnuSeparator.Name = "Ý"
            mnuRightClick.Items.Add(mnuSeparator)

            ' The unassigned item carries Tag -1, matching the "no role" index. It is shown only
            ' when role selection is not forced.
            Dim tsmiRole As New ToolStripMenuItem("<UNASSIGNED>", Nothing, AddressOf tsmiRole_Click)
            tsmiRole.Tag = -1
            tsmiRole.Name = "ÝÝUnassigned"
            tsmiRole.Visible = mbForceRoleSelect = False
            mnuRightClick.Items.Add(tsmiRole)

            For d As Integer = 0 To Roles.Count - 1
                If RoleDeptLink.Contains(Roles(d).Name) = False Then
                    tsmiRole = New ToolStripMenuItem(Roles(d).Name, Nothing, AddressOf tsmiRole_Click)
                    tsmiRole.ForeColor = mcolRoleText(d)
                    tsmiRole.BackColor = mcolRoleFill(d)
                    tsmiRole.Tag = d
                    tsmiRole.Name = "Ý" & d.ToString
                    mnuRightClick.Items.Add(tsmiRole)
                End If
            Next

        End If

    End Sub


    ''' <summary>
    ''' Rebuilds the role list, marks every role visible, and fills in default black and white
    ''' colours for any missing entries. It then rebuilds the marker-named menu items with the
    ''' unassigned entry followed by one item per role. Each item's Tag holds the role's index.
    ''' </summary>
    Private Sub RefreshRoleDetails(ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color))
        msRoleList.Clear()

        If Roles.Count > 0 Then

            For r As Integer = 0 To Roles.Count - 1
                msRoleList.Add(Roles(r))
            Next

            ReDim mbRoleVisible(Roles.Count - 1)
            ReDim mcolRoleText(Roles.Count - 1)
            ReDim mcolRoleFill(Roles.Count - 1)

            For r As Integer = 0 To Roles.Count - 1
                mbRoleVisible(r) = True
                msRoleList(r) = Roles(r)

                If r < RoleTextColours.Count Then
                    mcolRoleText(r) = RoleTextColours(r)
                Else
                    mcolRoleText(r) = Color.Black
                End If

                If r < RoleFillColours.Count Then
                    mcolRoleFill(r) = RoleFillColours(r)
                Else
                    mcolRoleFill(r) = Color.White
                End If

            Next


            For z As Integer = mnuRightClick.Items.Count - 1 To 0 Step -1
                If mnuRightClick.Items(z).Name.Substring(0, 1) = "Ý" Then mnuRightClick.Items.RemoveAt(z)
            Next

            Dim mnuSeparator As New ToolStripSeparator
            mnuSeparator.Name = "Ý"
            mnuRightClick.Items.Add(mnuSeparator)

            Dim tsmiRole As New ToolStripMenuItem("<UNASSIGNED>", Nothing, AddressOf tsmiRole_Click)
            tsmiRole.Tag = -1
            tsmiRole.Name = "ÝÝUnassigned"
            tsmiRole.Visible = mbForceRoleSelect = False
            mnuRightClick.Items.Add(tsmiRole)

            For d As Integer = 0 To Roles.Count - 1
                tsmiRole = New ToolStripMenuItem(Roles(d).Name, Nothing, AddressOf tsmiRole_Click)
                tsmiRole.ForeColor = mcolRoleText(d)
                tsmiRole.BackColor = mcolRoleFill(d)
                tsmiRole.Tag = d
                tsmiRole.Name = "Ý" & d.ToString
                mnuRightClick.Items.Add(tsmiRole)
            Next

        End If

    End Sub

End Class
End Namespace
