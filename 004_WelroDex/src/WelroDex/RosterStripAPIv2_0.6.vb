' Builds and refreshes a roster strip control's right-click menu of departments and roles from the
' lists and colours it is given, keeping per-index visibility and colour arrays alongside the menu
' items. Department items carry names starting with "d" and role items names starting with "c", so
' each refresh finds and removes its own earlier entries by that prefix before adding new ones.
' The department refresh reads role colours and indices through GetRoleIndex from arrays that the
' role refresh fills, so role details need loading before department details. PrepareForUpdate
' resets per-shift state before a shift is edited, locking splits outside the filtered departments
' and re-hiding unavailable departments and roles.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Input

Imports WelroDex.Cloud
Imports ObsaTo
Imports ObsaTo.Core
Imports ObsaTo.Core.Roster

Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

#Region "Import2.0 Prep Function"

    'PreFetch Value for 1 day


    'Update Allowance:

    Public Sub RefreshColours(NormalTextColour As Color, NormalFillColour As Color)
        ' Only the stored colours change here; no repaint is requested.
        mcolNormText = NormalTextColour
        mcolNormFill = NormalFillColour
    End Sub
    Public Sub RefreshDeptDetailsLinked(Depts As String(), DeptTextColours() As Color, DeptFillColours() As Color)
        mnuRightClick.SuspendLayout()

        Dim mnuTsmi As ToolStripMenuItem
        Dim mnuRoleTsmi As ToolStripMenuItem

        '20090707 - Fix it so that it shows only if related roles.
        Dim RoleList As List(Of ToolStripItem) 'List of Role Menu ItemsAdd
        Dim dr As ToolStripSeparator
        Dim DeptList As List(Of ToolStripItem)

        Dim d As Integer

        Dim IdxItemToDelete As Integer

        ' With no department list, all stored state and the menu stay as they were; ResumeLayout
        ' is still called to balance the SuspendLayout above.
        If Depts Is Nothing Then
            mnuRightClick.ResumeLayout()
            Exit Sub
        End If

        ' msDeptList is rebuilt to hold exactly the Depts entries; the loop below
        ' overwrites them by index.
        msDeptList.Clear()
        For i = 0 To Depts.Length - 1
            msDeptList.Add(Depts(i))
        Next

        ' ReDim without Preserve drops earlier values, so every department is made visible again;
        ' for three departments each array gets indexes 0 to 2.
        ReDim mbDeptVisible(Depts.Length - 1)
        ReDim mcolDeptText(Depts.Length - 1)
        ReDim mcolDeptFill(Depts.Length - 1)

        For i = 0 To Depts.Length - 1
            mbDeptVisible(i) = True
            msDeptList(i) = Depts(i)

            ' Missing or short colour arrays fall back to black text and white fill, e.g. three
            ' departments with two text colours give Black for the third.
            If DeptTextColours IsNot Nothing AndAlso i < DeptTextColours.Length Then
                mcolDeptText(i) = DeptTextColours(i)
            Else
                mcolDeptText(i) = Color.Black
            End If

            If DeptFillColours IsNot Nothing AndAlso i < DeptFillColours.Length Then
                mcolDeptFill(i) = DeptFillColours(i)
            Else
                mcolDeptFill(i) = Color.White
            End If
        Next

        ' Walking backwards keeps RemoveAt from shifting items not yet checked; every item whose
        ' name begins with "d", including the earlier separator, is removed.
        IdxItemToDelete = mnuRightClick.Items.Count - 1

        While IdxItemToDelete >= 0
            If mnuRightClick.Items(IdxItemToDelete).Name.Substring(0, 1) = "d" Then
                mnuRightClick.Items.RemoveAt(IdxItemToDelete)
            End If
            IdxItemToDelete -= 1
        End While

        ' The separator is named "d" so the next refresh removes it with the department items.
        dr = New ToolStripSeparator
        dr.Name = "d"
        mnuRightClick.Items.Add(dr)

        ' For this session user, only MenuDepts is appended, and only when at least one department
        ' exists; no per-department items are built.
        If WelroDex.Cloud.Session.modSession.Username = "defaccounts" Then
            If Depts.Length > 0 Then
                mnuRightClick.Items.Add(MenuDepts)
            End If
            mnuRightClick.ResumeLayout()
            Exit Sub
        End If

        DeptList = New List(Of ToolStripItem)

        For d = 0 To Depts.Length - 1
            ' Tag holds the department's index into msDeptList and the colour arrays, and the name
            ' becomes "d0", "d1" and so on.
            mnuTsmi = New ToolStripMenuItem(Depts(d), Nothing, New EventHandler(AddressOf tsmiDept_Click))

            mnuTsmi.ForeColor = mcolDeptText(d)
            mnuTsmi.BackColor = mcolDeptFill(d)
            mnuTsmi.Tag = d
            mnuTsmi.Name = "d" & d.ToString

            DeptList.Add(mnuTsmi)

            ' Only departments with an entry in DeptRoleLink get role items, and only for roles
            ' that RoleListContains finds, taking colours and Tag from the role arrays via
            ' GetRoleIndex.
            If DeptRoleLink.Contains(Depts(d)) Then
                If DeptRoleLink.Item(Depts(d)).Roles IsNot Nothing Then
                    RoleList = New List(Of ToolStripItem)

                    For Each sRoleName As String In DeptRoleLink.Item(Depts(d)).Roles
                        'values for "tsmi_Role_ " shoudl only come from Roles associated with the Department.
                        If RoleListContains(sRoleName) Then
                            mnuRoleTsmi = New ToolStripMenuItem(sRoleName, Nothing, New EventHandler(AddressOf tsmiRole_Click))
                            mnuRoleTsmi.ForeColor = mcolRoleText(GetRoleIndex(sRoleName))
                            mnuRoleTsmi.BackColor = mcolRoleFill(GetRoleIndex(sRoleName))
                            mnuRoleTsmi.Tag = GetRoleIndex(sRoleName)
                            ' For department 2 and role index 5 the name is "tsmi_Dept_2_Role_5".
                            mnuRoleTsmi.Name = "tsmi_Dept_" & d.ToString & "_Role_" & GetRoleIndex(sRoleName).ToString
                            RoleList.Add(mnuRoleTsmi)
                        End If
                    Next

                    mnuRightClick.Items.AddRange(RoleList.ToArray)
                    mnuTsmi.DropDownItems.AddRange(RoleList.ToArray)
                End If
            End If
        Next

        ' Department items are appended after the "d" separator, so they come last in the menu.
        mnuRightClick.Items.AddRange(DeptList.ToArray)

        mnuRightClick.ResumeLayout()

    End Sub
    Public Sub RefreshRoleDetailsLinked(ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color))
        mnuRightClick.SuspendLayout()

        '******** NEW FUNCTION - DROPS THE FUNCTION DOWN CLEANER (YES REPEAT CODE... WHO CARES IT WORKS)

        msRoleList.Clear()

        Dim RolesExternal As List(Of RoleInfo)

        ' Roles carrying an optional allowance are split out so they can be offered through a
        ' single menu entry instead of one item each.
        RolesExternal = AllowanceHelpers.AllowanceUtils.RolesWithOptAllow(Roles)

        Dim RoleClone As List(Of RoleInfo) = Clone(Of List(Of RoleInfo))(Roles)

        ' When ShowOptAllowance is set and such roles exist, they are dropped from Roles and the
        ' allowance entry with its separator is added.
        If ShowOptAllowance AndAlso RolesExternal.Count > 0 Then
            Roles = AllowanceHelpers.AllowanceUtils.RolesWithoutOptAllow(Roles)

            If RolesExternal.Count > 0 Then
                Dim SepOptAllow As New ToolStripSeparator
                Dim OptAllowanceShow As New ToolStripMenuItem

                SepOptAllow.Name = "tsmiRole_Sep"
                OptAllowanceShow.Name = "tsmiSHOWALLOWANCESFORSHIFTTIME"

                OptAllowanceShow.Text = "•  Show Additional Allowance Information For Shifts"

                ' Any earlier allowance entry, its separator and its handler are removed first, so repeated
                ' refreshes do not stack entries or Click handlers.
                For OptIndex = mnuRightClick.Items.Count - 1 To 0 Step -1
                    If mnuRightClick.Items(OptIndex).Name.StartsWith("tsmiSHOW") OrElse mnuRightClick.Items(OptIndex).Name = "tsmiRole_Sep" Then
                        RemoveHandler mnuRightClick.Items(OptIndex).Click, AddressOf showOptAllowScreen
                        mnuRightClick.Items.RemoveAt(OptIndex)
                    End If
                Next

                mnuRightClick.Items.Add(SepOptAllow)
                mnuRightClick.Items.Add(OptAllowanceShow)

                ' The handler is attached only to the new entry; the removal loop above detaches
                ' it from any earlier one.
                AddHandler OptAllowanceShow.Click, AddressOf showOptAllowScreen
            End If
        End If


        Dim dr As ToolStripSeparator

        Dim mnu As ToolStripMenuItem
        Dim r As Integer

        ' When Roles is empty, msRoleList stays cleared while the role arrays and earlier "c"
        ' items are left untouched.
        If Roles.Count > 0 Then
            msRoleList = Clone(Of List(Of RoleInfo))(Roles)
            ReDim mbRoleVisible(Roles.Count - 1)

            ReDim mcolRoleText(Roles.Count - 1)
            ReDim mcolRoleFill(Roles.Count - 1)

            For r = 0 To Roles.Count - 1
                mbRoleVisible(r) = True

                msRoleList(r) = Roles(r)

                ' Colours are paired by position in Roles as it stands after any allowance
                ' filtering; positions past the end of a colour list get Black or White.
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


            'faster way of removing unused objects
            Dim IdxItemToDelete As Integer

            ' The empty-name check guards Substring; items named "c" or "c" plus an index,
            ' including the earlier role separator, are removed.
            For IdxItemToDelete = mnuRightClick.Items.Count - 1 To 0 Step -1
                If mnuRightClick.Items(IdxItemToDelete).Name <> "" AndAlso mnuRightClick.Items(IdxItemToDelete).Name.Substring(0, 1) = "c" Then
                    mnuRightClick.Items.RemoveAt(IdxItemToDelete)
                End If
            Next

            Dim RoleList As List(Of ToolStripItem) 'List of Role Menu ItemsAdd

            RoleList = New List(Of ToolStripItem)
            dr = New ToolStripSeparator
            dr.Name = "c"
            RoleList.Add(dr)

            ' Tag -1 marks removing the role; the entry is hidden when mbForceRoleSelect requires
            ' a role to be chosen.
            mnu = New ToolStripMenuItem("•  Unallocate", Nothing, New EventHandler(AddressOf tsmiRole_Click))
            mnu.Tag = -1
            mnu.Name = "tsmi_Role_-1"
            mnu.Visible = Not mbForceRoleSelect
            RoleList.Add(mnu)

            Dim mnuRole As New List(Of ToolStripItem)
            Dim mnuJob As New List(Of ToolStripItem)

            'split by roles/jobs
            For r = 0 To Roles.Count - 1
                ' Roles linked to a department are left out here because the department refresh
                ' places them under that department's items.
                If RoleDeptLink.Contains(Roles(r).Name) = False Then
                    mnu = New ToolStripMenuItem(Roles(r).Name, Nothing, New EventHandler(AddressOf tsmiRole_Click))
                    mnu.ForeColor = mcolRoleText(r)
                    mnu.BackColor = mcolRoleFill(r)
                    mnu.Tag = r
                    mnu.Name = "c" & r.ToString

                    ' Jobs are listed first, with a separator only when both groups are non-empty:
                    ' two jobs and three roles give separator, Unallocate, two jobs, mnuSep2,
                    ' three roles.
                    If Roles(r).IsJob = True Then
                        mnuJob.Add(mnu)
                    Else
                        mnuRole.Add(mnu)
                    End If
                End If
            Next

            RoleList.AddRange(mnuJob)

            If mnuJob.Count > 0 AndAlso mnuRole.Count > 0 Then
                Dim mnuSep2 As ToolStripSeparator
                mnuSep2 = New ToolStripSeparator
                mnuSep2.Name = "mnuSep2"

                RoleList.Add(mnuSep2)

            End If
            RoleList.AddRange(mnuRole)

            mnuRightClick.Items.AddRange(RoleList.ToArray)


        End If

        Roles = RoleClone
        '********
        mnuRightClick.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Private alias that passes straight through to RefreshRoleDetailsLinked.
    ''' </summary>
    Private Sub RefreshRoleDetails(ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color))
        RefreshRoleDetailsLinked(Roles, RoleTextColours, RoleFillColours)
    End Sub
    ''' <summary>
    ''' Private alias that passes straight through to RefreshDeptDetailsLinked.
    ''' </summary>
    Private Sub RefreshDeptDetails(Depts As String(), DeptTextColours() As Color, DeptFillColours() As Color)
        RefreshDeptDetailsLinked(Depts, DeptTextColours, DeptFillColours)
    End Sub
    Public Sub PrepareForUpdate(DayPHParts As List(Of Timesheet.PHPart), ByRef Shift As Object, FixedPrevDay As Object, FixedNextDay As Object, Optional Departments As List(Of String) = Nothing)

        ' With no departments given, every split counts as outside the filter and is locked when
        ' ShowShiftsInFilteredDepartmentOnly is set.
        If Departments Is Nothing Then Departments = New List(Of String)
        mDayPHParts = Clone(Of List(Of Timesheet.PHPart))(DayPHParts)


        mFixedPrevDay = FixedPrevDay
        mFixedNextDay = FixedNextDay

        With mAction
            .Origin = ActionState.ActionStateValue.NoState
        End With

        'ensure there is a local copy of the shift... by the time the process finishes, the ShiftRef should no longer be linked to the callback value
        ShiftRef = Shift
        ' Cleared first so splits locked for a previous shift do not carry over.
        LockedSplits.Splits.Clear()

        If ShowShiftsInFilteredDepartmentOnly AndAlso ShiftRef IsNot Nothing Then
            For c As Integer = 0 To ShiftRef.Splits.Count - 1
                Dim spl As Object = ShiftRef.Splits(c)
                If Departments.Contains(spl.Department) = False Then
                    ' Each outside split is copied with its department, times, role and Opt, and
                    ' its end type set to NORMAL.
                    Dim locsplit As New Split
                    locsplit.Department = spl.Department
                    locsplit.EndShiftType = Core.ShiftEndType.NORMAL
                    locsplit.StartTime = spl.StartTime
                    locsplit.EndTime = spl.EndTime

                    locsplit.Role = spl.Role
                    locsplit.Opt = spl.Opt

                    LockedSplits.Splits.Add(locsplit)
                End If
            Next
        End If

        msInvalid = New List(Of String)

        mClockMarks = Nothing
        'Restore the original dept lists if available
        HideUnavailableDepts(msDeptList)
        HideUnavailableRoles(GetRoleListNames, mDayPHParts)

        msDefaultDepartment = ""

        Refresh()
    End Sub
    Public Sub Clear(DayPHParts As List(Of Timesheet.PHPart), Optional DoNotClearStaffInfo As Boolean = False, Optional RaiseChangedEvent As Boolean = False)
        ' The first argument passed to ClearInternal is always True here; the other options pass
        ' through unchanged.
        Me.ClearInternal(True, DayPHParts, DoNotClearStaffInfo, RaiseChangedEvent)
    End Sub
#End Region
End Class
End Namespace
