' Keeps the per-split state for one shift of a roster day: which departments and roles the
' right-click menu offers, which splits are locked, coloured indicator periods, and defaults for
' new splits. Leave data and the user's department access both add entries to LockedSplits through
' LockSplit. IsLocked later matches a split against those entries by value, so SetLeaveDates
' clears the list before refilling it and SetDeptLock adds to it afterwards. HideUnavailableDepts
' and HideUnavailableRoles walk the menu, using each item's name prefix and Tag, and raise
' SelectionChanged when they reassign splits.
Option Explicit On

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits UserControl

    'The following collections link the departments and the roles permitted for them

    'Used in role selection
    'Event raised if a change is made to the shift by this control
    'Used in automatic clear from the UI
    'The Link to the shift underlying this control in the roster day

    Public Sub SetupLinkDeptRole()
        'This procedure sets up a table to link departments and roles (given all roles have some link to some department)
        DeptRoleLink.Clear()
        ' Both tables are emptied so that repeated calls rebuild them from the current department
        ' settings rather than appending to them.
        RoleDeptLink.Clear()

        For Each ThisDept As clGarviDexSettings.clDepartment In _comodFiles.GarviDex.Departments
            DeptRoleLink.Add(ThisDept, ThisDept.Name, Nothing, Nothing)
            ' Departments without linked roles are still added to DeptRoleLink but add nothing to
            ' RoleDeptLink.
            If ThisDept.LinkedRoles IsNot Nothing Then
                ' A role linked to several departments is recorded only once, the first time it is
                ' met.
                For Each ThisRole As String In ThisDept.LinkedRoles
                    'Check that the role is not already added to the collection
                    If RoleDeptLink.Contains(ThisRole) = False Then RoleDeptLink.Add(ThisRole, ThisRole, Nothing, Nothing)
                Next
            End If
        Next
    End Sub

    Public Sub ClearIndicators()
        ' AddIndicator appends to this list, so the list must exist before AddIndicator is called.
        mIndicators = New List(Of Indicator)
    End Sub

    Public Sub AddIndicator(Spans As List(Of clPeriod), Colour As System.Drawing.Color)
        Dim NewIndicator As New Indicator

        ' The periods are copied into the indicator's own list, so later adding or removing items
        ' in Spans does not change the indicator.
        NewIndicator.Periods.AddRange(Spans)
        NewIndicator.Colour = Colour
        mIndicators.Add(NewIndicator)
    End Sub

#Region "Properties"
    Public ReadOnly Property SplitCount As Integer
        Get
            ' There is no null check, so ShiftRef must be set before this is read.
            Return ShiftRef.Splits.Count
        End Get
    End Property

    Public Property ForceRoleSelect As Boolean
        Get
            Return mbForceRoleSelect
        End Get
        Set(value As Boolean)
            mbForceRoleSelect = value
            'Hide the menu option to mark splits invalid if ForceRoleSelect is true
            Dim iCount As Integer
            ' Separators are skipped by the type test, and the loop stops at the first item named
            ' "invalid".
            For iCount = 0 To Me.mnuRightClick.Items.Count - 1
                If TypeOf Me.mnuRightClick.Items.Item(iCount) Is ToolStripMenuItem Then
                    If Me.mnuRightClick.Items.Item(iCount).Name = "invalid" Then
                        Me.mnuRightClick.Items.Item(iCount).Visible = Not value
                        Exit For
                    End If
                End If
            Next
        End Set
    End Property

    Public Property Invalid(ByVal Index As Integer) As String
        Get
            ' Indexes at or beyond the split count read as an empty string.
            If Index < Me.ShiftRef.Splits.Count Then
                Return Me.IsInvalid(Index)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            ' A set beyond the split count changes nothing and only repaints the control.
            If Index < ShiftRef.Splits.Count Then
                Me.IsInvalid(Index) = value
            Else
                Me.Refresh()
            End If
        End Set
    End Property
#End Region

    Public Sub SetEndOfShift(ByVal EndType As modEnums.enmSplitEnds)
        Me.SplitEndType = EndType
    End Sub

    Public Sub SetDepartmentForNewSplits(ByVal Department As String)
        'New splits are assigned to this department by default. However, the user may change it
        Me.msDeptForNewSplits = Department
    End Sub

    ''' <summary>
    ''' A split is locked when its start, end, end type and role all equal those of some locked
    ''' split; the department is not compared. Returns True on the first match and False when the
    ''' list is empty.
    ''' </summary>
    Public Function IsLocked(ByVal CheckSplit As SolriNia.Core.Split) As Boolean
        Dim bLocked As Boolean = False

        For Each AsplitLocked As SolriNia.Core.Split In LockedSplits.Splits
            'Check if all attributes are the same
            bLocked = False
            ' The comparison is by value, so a split rebuilt from leave data matches a shift split
            ' that holds the same times and role.
            bLocked = (SafeCheck(AsplitLocked.StartTime) = SafeCheck(CheckSplit.StartTime))
            bLocked = bLocked And (SafeCheck(AsplitLocked.EndTime) = SafeCheck(CheckSplit.EndTime))
            bLocked = bLocked And (SafeCheck(AsplitLocked.EndShiftType) = SafeCheck(CheckSplit.EndShiftType))
            bLocked = bLocked And (SafeCheck(AsplitLocked.Role) = SafeCheck(CheckSplit.Role))
            If bLocked Then Return bLocked
        Next

        ' Reached only when no locked split matched.
        Return bLocked
    End Function

    Public Sub ClearLockedSplits()
        LockedSplits.Splits.Clear()
    End Sub

    Public Sub LockSplit(ByVal ThisSplit As SolriNia.Core.Split)
        LockedSplits.Splits.Add(ThisSplit)
    End Sub

    'Set locked splits from leave dates - NB shift is then locked
    Public Sub SetLeaveDates(ByVal FromDate As Date, ByVal ListOfLeave As clsLeaveDates, ByVal LockthisSplit As Boolean)
        Dim DayRosterShift As SolriNia.Core.Shift
        Dim iLeaveCount As Integer
        Dim NewSplit As SolriNia.Core.Split
        Dim enOtherRSS As List(Of clRoster.clSplit)
        Dim ARoster As clRoster.clSplit
        Dim ALeaveDay As modSubmitted.clShiftStruct, FirstDate As Date
        Dim ThisStaffCode As String

        ' Earlier locks are dropped on every call, so afterwards the list holds only the current
        ' leave splits until SetDeptLock adds more.
        Me.ClearLockedSplits()
        ' Ends True only if at least one leave split is locked below.
        PersistRoleOnDeptSelect = False
        DayRosterShift = Me.ShiftRef
        ' When LockthisSplit is False or there is no shift, the call only clears the locks.
        If LockthisSplit And DayRosterShift IsNot Nothing Then
            If TypeOf ListOfLeave Is clsLeaveDates Then

                For iLeaveCount = 0 To ListOfLeave.Count - 1
                    ThisStaffCode = CStr(ListOfLeave.Item(iLeaveCount).getStaffCode)
                    ALeaveDay = CType(ListOfLeave.Item(iLeaveCount).getLeaveShiftStruct, modSubmitted.clShiftStruct)
                    FirstDate = ListOfLeave.Item(iLeaveCount).getDateOfLeave.Date

                    ' Only leave for this shift's staff member on FromDate is used; for example,
                    ' of three leave entries, only the one with the same staff code and date has
                    ' its splits locked.
                    If DayRosterShift.StaffCode = ThisStaffCode And FromDate = FirstDate Then
                        enOtherRSS = ALeaveDay.ContainedSplits
                        For Each ARoster In enOtherRSS
                            'Each split is received as a leave split that is locked
                            NewSplit = New SolriNia.Core.Split
                            ' The span holds times of day, which are turned into full dates on the
                            ' leave day.
                            NewSplit.StartTime = ARoster.Span.StartTime.ToDate(FirstDate, False)
                            NewSplit.Department = ARoster.Department
                            ' The end type is converted between the two enums by numeric value.
                            NewSplit.EndShiftType = CType(ARoster.EndShiftType, SolriNia.Core.ShiftEndType)
                            NewSplit.EndTime = ARoster.Span.EndTime.ToDate(FirstDate, False)
                            NewSplit.Role = ARoster.RoleType
                            LockedSplits.StaffCode = ThisStaffCode
                            LockSplit(NewSplit)
                            PersistRoleOnDeptSelect = True
                        Next
                    End If
                Next iLeaveCount
            End If
        End If
    End Sub

    ''' <summary>
    ''' Splits already locked are skipped; every other split is locked when the logged-in user may
    ''' not access its department.
    ''' </summary>
    Public Sub SetDeptLock()
        Dim iMax, iCount As Integer, sDeptName As String
        Dim bAllowAccessToDept As Boolean

        If ShiftRef Is Nothing Then Exit Sub

        iMax = ShiftRef.Splits.Count - 1
        For iCount = 0 To iMax
            If Not IsLocked(ShiftRef.Splits(iCount)) Then
                sDeptName = Me.GetDeptName(Me.DeptIndex(iCount))
                ' Access is allowed when restrictions are off, the user is a system engineer, the
                ' user's department list is empty, or it contains the name. For example, with
                ' restrictions on and a list of {"Ward A"}, a split in "Ward B" is locked.
                bAllowAccessToDept = Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(sDeptName)
                If Not bAllowAccessToDept Then
                    'Lock the split if the user may not access its department
                    LockSplit(ShiftRef.Splits(iCount))
                    PersistRoleOnDeptSelect = True
                End If
            End If
        Next
    End Sub

    Public Sub SetDefaultRole(DefRole As String)
        Me.msDefaultRole = DefRole
    End Sub

    Public Sub SetDefaultDepartment(ByVal Department As String)
        Me.msDefaultDepartment = Department
    End Sub

    Public Sub HideUnavailableDepts(ByVal AllowedDepts As List(Of String))
        Dim DeptVisibleCount As Integer = 0, sSoleDeptName As String = "", iCount As Integer
        ' Department items are the menu items whose names start with "D", other than "Delete";
        ' each Tag holds that department's index.
        For iCount = 0 To mnuRightClick.Items.Count - 1
            If TypeOf Me.mnuRightClick.Items.Item(iCount) Is System.Windows.Forms.ToolStripMenuItem Then
                If mnuRightClick.Items(iCount).Name.Substring(0, 1) = "D" Then
                    If mnuRightClick.Items(iCount).Name <> "Delete" Then
                        Dim bSetDept As Boolean = AllowedDepts.Contains(mnuRightClick.Items.Item(iCount).Text)
                        Dim bAllowAccessToDept As Boolean = Not _comodFiles.Access.RestrictDepartments OrElse _comodFiles.Access.IsSystemEngineer OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex).AccessibleDepartments.Contains(mnuRightClick.Items.Item(iCount).Text)
                        ' An item is shown only if the staff member is allowed the department and
                        ' the user may access it.
                        mnuRightClick.Items.Item(iCount).Visible = bSetDept AndAlso bAllowAccessToDept
                        mbDeptVisible(CInt(mnuRightClick.Items.Item(iCount).Tag)) = bSetDept AndAlso bAllowAccessToDept

                        'If Department unavailable, set splits to alternative departments
                        If bSetDept Then
                            DeptVisibleCount += 1
                            sSoleDeptName = mnuRightClick.Items.Item(iCount).Text
                        Else
                            ' Splits in a removed department move to the first allowed department,
                            ' or to -1 when none is allowed.
                            If Me.ShiftRef Is Nothing = False Then
                                Dim bSplitsReset As Boolean = False
                                For iCounter As Integer = 0 To ShiftRef.Splits.Count - 1
                                    If Me.DeptIndex(iCounter) = mnuRightClick.Items.Item(iCount).Tag Then
                                        bSplitsReset = True
                                        If AllowedDepts.Count = 0 Then
                                            Me.DeptIndex(iCounter) = -1 'No departments for the staff member
                                        Else
                                            Me.DeptIndex(iCounter) = GetDeptIndex(AllowedDepts.Item(0))
                                        End If
                                    End If
                                Next
                                If bSplitsReset = True Then
                                    ' Raised once for each removed department that held splits,
                                    ' not once per split.
                                    RaiseEvent SelectionChanged(Me)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next iCount

        ' For example, allowing only {"Ward A"} makes it the sole department, while allowing two
        ' leaves msSoleDepartment empty.
        If DeptVisibleCount = 1 Then
            msSoleDepartment = sSoleDeptName
        Else
            msSoleDepartment = ""
        End If
    End Sub

    Public Sub HideUnavailableRoles(ByVal AllowedRoles As List(Of String), ByVal DayPHParts As List(Of clPeriod))
        Dim iCount As Integer
        ' The public-holiday periods for the day are kept for later use by the control.
        mDayPHParts = _comodMain.Clone(DayPHParts)
        For iCount = 0 To mnuRightClick.Items.Count - 1
            If TypeOf Me.mnuRightClick.Items.Item(iCount) Is System.Windows.Forms.ToolStripMenuItem Then
                ' Top-level role items are named with an "R" prefix, other than "RemoveRole";
                ' every other menu item falls to the submenu branch.
                If Me.mnuRightClick.Items.Item(iCount).Name.Substring(0, 1) = "R" AndAlso Me.mnuRightClick.Items.Item(iCount).Name <> "RemoveRole" Then
                    Dim bVisible As Boolean = AllowedRoles.Contains(Me.mnuRightClick.Items.Item(iCount).Text)
                    Me.mnuRightClick.Items.Item(iCount).Visible = bVisible
                    mbRoleVisible(CInt(Me.mnuRightClick.Items.Item(iCount).Tag)) = bVisible
                    If bVisible = False Then
                        'Role has been hidden - clear the role of splits assigned to it
                        If Me.ShiftRef Is Nothing = False Then
                            Dim bSplitsReset As Boolean = False
                            For iCounter As Integer = 0 To ShiftRef.Splits.Count - 1
                                ' The control's default indexed property holds each split's role
                                ' index, and -1 means no particular role.
                                If Me(iCounter) = Me.mnuRightClick.Items.Item(iCount).Tag Then
                                    bSplitsReset = True
                                    Me(iCounter) = -1 'No particular role
                                End If
                            Next iCounter
                            If bSplitsReset = True Then
                                RaiseEvent SelectionChanged(Me)
                            End If
                        End If
                    End If
                Else
                    'Roles within the sub-menus
                    Dim SubMenuItem As ToolStripMenuItem = CType(Me.mnuRightClick.Items.Item(iCount), ToolStripMenuItem)
                    ' Items without drop-down children, such as plain department entries, are
                    ' skipped here.
                    If SubMenuItem.DropDownItems.Count > 0 Then
                        For iSubCount As Integer = 0 To SubMenuItem.DropDownItems.Count - 1
                            Dim bVisible As Boolean = AllowedRoles.Contains(SubMenuItem.DropDownItems(iSubCount).Text)
                            SubMenuItem.DropDownItems(iSubCount).Visible = bVisible
                            ' Each drop-down child's Tag is used as a role index into
                            ' mbRoleVisible.
                            mbRoleVisible(CInt(SubMenuItem.DropDownItems(iSubCount).Tag)) = bVisible
                            If bVisible = False AndAlso Me.ShiftRef IsNot Nothing Then
                                'Role has been hidden - clear the role of splits assigned to it
                                Dim bSplitsReset As Boolean = False
                                For iListCount As Integer = 0 To ShiftRef.Splits.Count - 1
                                    ' Missing splits are skipped in this loop, which the top-level
                                    ' loop above does not do.
                                    If ShiftRef.Splits(iListCount) Is Nothing = False Then
                                        If Me(iListCount) = SubMenuItem.DropDownItems(iSubCount).Tag Then
                                            bSplitsReset = True
                                            Me(iListCount) = -1 'No particular role
                                        End If
                                    End If
                                Next iListCount
                                ' Raised once for each hidden submenu role that held splits.
                                If bSplitsReset = True Then
                                    RaiseEvent SelectionChanged(Me)
                                End If
                            End If
                        Next iSubCount
                    End If
                End If
            End If
        Next
    End Sub

    Public Sub UpdateFixedSplitsForNextDay(ByVal FixedNextDay As SolriNia.Core.Shift)
        ' Refresh repaints the control immediately after the new shift is stored.
        mFixedNextDay = FixedNextDay
        Me.Refresh()
    End Sub

    Public Sub UpdateFixedSplitsForPrevDay(ByVal FixedPrevDay As SolriNia.Core.Shift)
        ' Refresh repaints the control immediately after the new shift is stored.
        mFixedPrevDay = FixedPrevDay
        Me.Refresh()
    End Sub

End Class

End Namespace
