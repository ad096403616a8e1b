' Keeps track of which roster splits in the strip are locked against editing, and of which
' departments the right-click menu offers. Locks are held in LockedSplits. SetLeaveDates and
' SetDeptLock add to it, ClearLockedSplits empties it, and IsLocked matches a timesheet split
' against it. Both locking methods set PersistRoleOnDeptSelect when they lock a split.
' HideUnavailableDepts combines an allowed-department list with the user's department access to
' set department visibility, move splits out of hidden departments and record a sole visible
' department in msSoleDepartment.
Imports ObsaTo.Comod
Imports ObsaTo.Comod.Configuration
Imports WelroDex.Cloud
Imports System.ServiceModel
Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

#Region "Properties"

#End Region

#Region "Locks"

    ''' <summary>
    ''' Compares a timesheet split with the locked roster splits. Start time, end time and role are
    ''' each passed through SafeCheck on both sides before comparing.
    ''' </summary>
    Public Function IsLocked(ByVal CheckSplit As ObsaTo.Core.Timesheet.Split) As Boolean
        Dim bIsLocked As Boolean = False
        ' The first locked split that matches on all three fields returns True at once. With an
        ' empty lock list, or no match at all, the result is False.
        For Each lockedSplit As ObsaTo.Core.Roster.Split In LockedSplits.Splits
            bIsLocked = False
            bIsLocked = SafeCheck(lockedSplit.StartTime) = SafeCheck(CheckSplit.StartTime)
            bIsLocked = bIsLocked And SafeCheck(lockedSplit.EndTime) = SafeCheck(CheckSplit.EndTime)
            bIsLocked = bIsLocked And SafeCheck(lockedSplit.Role) = SafeCheck(CheckSplit.Role)
            If bIsLocked Then
                IsLocked = bIsLocked
                Exit Function
            End If
        Next
        ' Reached only when no locked split matched, so bIsLocked is False here.
        IsLocked = bIsLocked
    End Function

    Public Sub ClearLockedSplits()
        LockedSplits.Splits.Clear()
    End Sub

    Public Sub LockSplit(ByVal ThisSplit As ObsaTo.Core.Roster.Split)
        LockedSplits.Splits.Add(ThisSplit)
    End Sub

    ''' <summary>
    ''' Replaces all current locks with the splits of matching leave entries. Because it clears
    ''' first, locks added earlier by SetDeptLock are lost, while calling SetDeptLock afterwards
    ''' adds to these.
    ''' </summary>
    Public Sub SetLeaveDates(ByVal FromDate As Date, ByVal ListOfLeave As clsLeaveDates, ByVal LockthisSplit As Boolean)
        Dim slStaffCode As String

        ClearLockedSplits()
        ' Reset here so it ends up True only if at least one leave split is locked below.
        PersistRoleOnDeptSelect = False
        Dim thisShift As ObsaTo.Core.Roster.Shift = ShiftRef

        ' When locking is not requested or no shift is loaded, the method returns after the clear,
        ' leaving no locks.
        If LockthisSplit And thisShift IsNot Nothing Then
            If TypeOf ListOfLeave Is clsLeaveDates Then
                For i As Integer = 0 To ListOfLeave.Count - 1
                    ' The leave item gives the staff code, the shift structure and the leave date.
                    slStaffCode = ListOfLeave.Item(i).getStaffCode
                    Dim tempShift As modSubmitted.clShiftStruct = ListOfLeave.Item(i).getLeaveShiftStruct
                    Dim lDate As Date = ListOfLeave.Item(i).getDateOfLeave
                    ' The time of day is dropped from the leave date, so a FromDate that carries a
                    ' time of day never matches below.
                    Dim dte As Date = lDate.Date

                    'Check to see if there are any splits on the selected day.

                    If thisShift.StaffCode = slStaffCode And FromDate = dte Then
                        Dim adjustedSplits As List(Of clRoster.clSplit) = tempShift.ContainedSplits
                        For Each adjustedSplit As clRoster.clSplit In adjustedSplits
                            Dim newSplit As New ObsaTo.Core.Roster.Split
                            ' Span times are turned into full date-times anchored on the leave
                            ' day, so IsLocked can compare them with timesheet split times.
                            newSplit.StartTime = adjustedSplit.Span.StartTime.ToDate(dte, False)
                            newSplit.Department = adjustedSplit.Department
                            newSplit.EndShiftType = adjustedSplit.EndShiftType
                            newSplit.EndTime = adjustedSplit.Span.EndTime.ToDate(dte, False)
                            newSplit.Role = adjustedSplit.RoleType
                            ' Every locked split written here comes from a leave entry whose staff
                            ' code equals the shift's, so this value is the same on each pass.
                            LockedSplits.StaffCode = slStaffCode
                            LockSplit(newSplit)
                            PersistRoleOnDeptSelect = True
                        Next
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Locks each non-empty split of the current shift whose department the logged-in user may not
    ''' access. Nothing is cleared first, so these locks add to any already held.
    ''' </summary>
    Public Sub SetDeptLock()


        If ShiftRef Is Nothing Then Exit Sub

        Dim m As Object
        Dim slDept As String

        For m = 0 To ShiftRef.Splits.Count - 1
            If Not IsEmpty(ShiftRef.Splits(m)) Then

                ' DeptIndex(m) is the department index of split m, which is turned into the name
                ' used by the access check.
                slDept = GetDeptName(DeptIndex(m))

                ' A department is accessible if restrictions are off, the user is a system
                ' engineer, the user's accessible list is empty, or that list contains the name.
                ' The split is locked only when none of these holds.
                If Not (_comodFiles.Access.RestrictDepartments = False OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(slDept)) Then

                    LockSplit(ShiftRef.Splits(m))
                    PersistRoleOnDeptSelect = True

                End If
            End If
        Next

    End Sub

    Public Sub SetDefaultRole(ByVal DefRole As String)
        msDefaultRole = DefRole
    End Sub

    Public Sub SetDefaultDepartment(ByVal Department As String)
        msDefaultDepartment = Department
    End Sub

#End Region

#Region "Selective Department Viewing and Filtering"
    ''' <summary>
    ''' Shows only departments that are in AllowedDepts and accessible to the user. In the branch
    ''' taken depends on the session username, the department submenu is rebuilt; otherwise the
    ''' existing top-level menu items are shown or hidden.
    ''' </summary>
    Public Sub HideUnavailableDepts(ByVal AllowedDepts As List(Of String))
        ' Counts departments in AllowedDepts regardless of access. The sole-department rule at the
        ' end depends on this count.
        Dim i_viewableDeptIndex As Integer = 0
        Dim s_onlyViewableDept As String = ""
        If WelroDex.Cloud.Session.Username = "BENT DEVELOPMENTS" Then

            ' Layout is suspended while the submenu is rebuilt and resumed after the loop.
            mnuRightClick.SuspendLayout()
            Me.MenuDepts.DropDownItems.Clear()
            If Me.mDepts IsNot Nothing Then
                Dim newMenuDeptItems As New List(Of ToolStripItem)
                For x As Integer = 0 To Me.mDepts.Length - 1

                    Dim s_deptName As String = mDepts(x)
                    Dim b_deptIsViewable As Boolean = AllowedDepts.Contains(s_deptName)
                    Dim b_deptIsAccessible As Boolean = _comodFiles.Access.RestrictDepartments = False OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(s_deptName)

                    ' True only when the department is both allowed and accessible.
                    Me.mbDeptVisible(x) = If(b_deptIsViewable = False, False, b_deptIsAccessible)


                    If b_deptIsViewable Then
                        If b_deptIsAccessible Then
                            ' Items are named "D" plus the department index, with the index also
                            ' kept in Tag. Role items below append "R" plus the role index.
                            Dim newDeptItem As New ToolStripMenuItem(s_deptName, Nothing, AddressOf tsmiDept_Click)
                            newDeptItem.ForeColor = Me.mcolDeptText(x)
                            newDeptItem.BackColor = Me.mcolDeptFill(x)
                            newDeptItem.Tag = x
                            newDeptItem.Name = "D" & x.ToString

                            newMenuDeptItems.Add(newDeptItem)
                            If DeptRoleLink.Contains(s_deptName) = True AndAlso DeptRoleLink(s_deptName).Roles IsNot Nothing Then
                                For Each Role As String In DeptRoleLink(s_deptName).Roles
                                    Dim roleindex As Integer = GetRoleIndex(Role)
                                    ' Roles that GetRoleIndex cannot find (-1) get no menu item.
                                    If roleindex = -1 Then Continue For
                                    Dim newRoleItem As New ToolStripMenuItem(Role, Nothing, AddressOf tsmiRole_Click)
                                    newRoleItem.ForeColor = Me.mcolRoleText(roleindex)
                                    newRoleItem.BackColor = Me.mcolRoleFill(roleindex)
                                    newRoleItem.Tag = roleindex
                                    newRoleItem.Name = "D" & x.ToString & "R" & roleindex.ToString
                                    newDeptItem.DropDownItems.Add(newRoleItem)
                                Next
                            End If

                        End If


                    End If
                    If b_deptIsViewable Then
                        i_viewableDeptIndex = i_viewableDeptIndex + 1
                        s_onlyViewableDept = s_deptName
                    Else
                        'Reassign splits in a hidden department to the first allowed department, or none

                        If ShowShiftsInFilteredDepartmentOnly = False Then
                            If ReadOnlySplit = False Then
                                If ShiftRef IsNot Nothing Then
                                    Dim bReindexDepartments As Boolean = False
                                    For i_splitIndex As Integer = 0 To ShiftRef.Splits.Count - 1
                                        If DeptIndex(i_splitIndex) = x Then
                                            bReindexDepartments = True
                                            If AllowedDepts.Count = 0 Then
                                                ' With no allowed departments a split gets index -1,
                                                ' meaning no department.
                                                DeptIndex(i_splitIndex) = -1
                                            Else
                                                DeptIndex(i_splitIndex) = GetDeptIndex(AllowedDepts(0))
                                            End If
                                        End If
                                    Next
                                    If bReindexDepartments = True Then
                                        ' Raised at most once per hidden department, and only if
                                        ' at least one split was moved out of it.
                                        RaiseEvent SelectionChanged(Me)
                                    End If
                                End If

                            End If
                        End If

                    End If

                Next
                ' The rebuilt department items are added in one call after the loop, in the order
                ' of mDepts.
                Me.MenuDepts.DropDownItems.AddRange(newMenuDeptItems.ToArray)
            End If
            Me.mnuRightClick.ResumeLayout()
        Else

            For i As Integer = 0 To mnuRightClick.Items.Count - 1
                If TypeOf (mnuRightClick.Items(i)) Is ToolStripMenuItem Then
                    ' Only top-level items named with a leading "D" are treated as departments,
                    ' and the "Dlocked" item is left alone. Tag holds the department index used
                    ' for mbDeptVisible and the split comparison.
                    If mnuRightClick.Items(i).Name.Substring(0, 1) = "D" Then
                        If mnuRightClick.Items(i).Name <> "Dlocked" Then
                            Dim b_deptIsViewable As Boolean = AllowedDepts.Contains(mnuRightClick.Items(i).Text)
                            Dim b_deptIsAccessible As Boolean = _comodFiles.Access.RestrictDepartments = False OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(mnuRightClick.Items(i).Text)

                            ' The item is visible only when its department is both allowed and
                            ' accessible.
                            mnuRightClick.Items(i).Visible = If(b_deptIsViewable = False, False, b_deptIsAccessible)
                            Me.mbDeptVisible(mnuRightClick.Items(i).Tag) = If(b_deptIsViewable = False, False, b_deptIsAccessible)
                            If b_deptIsViewable Then
                                i_viewableDeptIndex = i_viewableDeptIndex + 1
                                s_onlyViewableDept = mnuRightClick.Items(i).Text
                            Else
                                'Reassign splits in a hidden department to the first allowed department, or none

                                If ShowShiftsInFilteredDepartmentOnly = False Then
                                    If ReadOnlySplit = False Then
                                        If ShiftRef IsNot Nothing Then
                                            Dim bReindexDepartments As Boolean = False
                                            For i_splitIndex As Integer = 0 To ShiftRef.Splits.Count - 1
                                                If DeptIndex(i_splitIndex) = mnuRightClick.Items(i).Tag Then
                                                    bReindexDepartments = True
                                                    If AllowedDepts.Count = 0 Then
                                                        DeptIndex(i_splitIndex) = -1
                                                    Else
                                                        ' Same reassignment as the other branch: splits of
                                                        ' the hidden department go to the first allowed
                                                        ' department's index.
                                                        DeptIndex(i_splitIndex) = GetDeptIndex(AllowedDepts(0))
                                                    End If
                                                End If
                                            Next
                                            If bReindexDepartments = True Then
                                                RaiseEvent SelectionChanged(Me)
                                            End If
                                        End If

                                    End If
                                End If

                            End If

                        End If
                    End If
                End If
            Next
        End If
        ' Exactly one allowed department sets msSoleDepartment to its name. For example,
        ' AllowedDepts holding one name found in the menu gives a count of 1, so that name is
        ' stored. Zero or several allowed departments clear it to "".
        If i_viewableDeptIndex = 1 Then
            msSoleDepartment = s_onlyViewableDept
        Else
            msSoleDepartment = ""
        End If


    End Sub
#End Region
End Class
End Namespace
