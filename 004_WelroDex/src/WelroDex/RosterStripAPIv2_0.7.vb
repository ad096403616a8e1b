' Holds one shift's splits in a strip control, along with the role and department menus and the
' clock marks drawn over it. Initialise must run first: it stores the period and block settings,
' builds mBlocks from the current width, and creates empty previous-day and next-day shifts of the
' same kind as mShiftType. ClearInternal then resets ShiftRef.Splits and the staff info. The read
' members index into ShiftRef.Splits, and RoleType and Department sort it first. Clock marks keep
' both their time and a pixel offset worked out by GetTimeX.
Option Explicit On

Imports System.Math
Imports ObsaTo
Imports ObsaTo.Global.ModTime
Imports ObsaTo.Reports
Imports MemComprExtension
Imports System.Xml.Serialization
Imports ObsaTo.Global.clAPIDataTypes

Namespace WelroDex

Partial Public Class RosterStripAPIv2_0
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Resets the strip. When ShiftRef is Nothing, the splits are left alone, but the rest of the
    ''' reset still runs. When ClearLockedSplitsAsWell is set, the split list is replaced by an
    ''' empty list of the kind that matches mShiftType. Otherwise only splits that IsLocked rejects
    ''' are removed.
    ''' </summary>
    Private Sub ClearInternal(ByVal ClearLockedSplitsAsWell As Boolean, ByVal DayPHParts As List(Of Core.Timesheet.PHPart), Optional DoNotClearStaffInfo As Boolean = False, Optional RaiseChangedEvent As Boolean = False)
        mDayPHParts = Clone(DayPHParts)
        mAction.Origin = ActionState.ActionStateValue.mmNone
        mAction.LastMinute = -1
        If ShiftRef IsNot Nothing Then
            If ClearLockedSplitsAsWell Then
                If mShiftType Is GetType(Core.Roster.Shift) Then
                    ShiftRef.Splits = New Core.APIIDList(Of Core.Roster.Split)
                Else
                    ShiftRef.Splits = New Core.APIIDList(Of Core.Timesheet.Split)
                End If
            Else
                ' Walking backwards keeps RemoveAt from shifting items not yet visited. For [A
                ' unlocked, B locked, C unlocked], C is removed at i=2, B is kept at i=1 and A is
                ' removed at i=0, which leaves [B].
                For i As Integer = ShiftRef.Splits.Count - 1 To 0 Step -1
                    If Not IsLocked(ShiftRef.Splits(i)) Then
                        ShiftRef.Splits.RemoveAt(i)
                    End If
                Next
            End If
        End If
        msInvalid = New List(Of String)
        ' Clock marks, hidden departments and roles, and the default department are reset only
        ' when the caller has not asked to keep staff info.
        If Not DoNotClearStaffInfo Then
            mClockMarks = Nothing
            HideUnavailableDepts(msDeptList)
            HideUnavailableRoles(GetRoleListNames, DayPHParts)
            msDefaultDepartment = ""
        End If
        Me.Refresh()

        ' SelectionChanged is raised only on request, so internal callers can reset the strip
        ' without notifying listeners.
        If RaiseChangedEvent Then
            RaiseEvent SelectionChanged(Me)
        End If
    End Sub

    ''' <summary>
    ''' Full setup. Besides the period, colours and blocks, it rebuilds the role and department
    ''' menus, either directly or after linking departments to roles. Finally it sets
    ''' mInit.IsLocked2.
    ''' </summary>
    Public Sub Initialise(ByVal DateTime As Date, ByVal Span As clPeriod, ByVal BlockMinutes As Integer, ByVal MinimumSplitMins As Integer, ByVal MinimumMinutesBetweenSplits As Integer, ByVal NormalTextColour As Color, ByVal NormalFillColour As Color, ByVal InvalidTextColour As Color, ByVal InvalidFillColour As Color, ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color), ByVal Depts As String(), ByVal DeptTextColours() As Color, ByVal DeptFillColours() As Color, ByVal SkipDeptRoleLinkingStuff As Boolean)
        With mInit
            .Date = DateTime
            .Period = Span
            .FirstSlot = BlockMinutes
            .LastSlot = MinimumSplitMins
            .SlotCount = MinimumMinutesBetweenSplits
        End With
        ' Menu layout stays suspended while the role and department entries are rebuilt, and
        ' resumes once, after both are done.
        mnuRightClick.SuspendLayout()
        mDepts = Depts
        mAllRoles = Clone(Roles)
        If SkipDeptRoleLinkingStuff Then
            RefreshRoleDetails(Roles, RoleTextColours, RoleFillColours)
            RefreshDeptDetails(Depts, DeptTextColours, DeptFillColours)
        Else
            SetupLinkDeptRole()
            RefreshRoleDetailsLinked(Roles, RoleTextColours, RoleFillColours)
            RefreshDeptDetailsLinked(Depts, DeptTextColours, DeptFillColours)
        End If
        mnuRightClick.ResumeLayout()
        mAction.Origin = ActionState.ActionStateValue.mmNone
        mcolNormText = NormalTextColour
        mcolNormFill = NormalFillColour
        mcolInvalidText = InvalidTextColour
        mcolInvalidFill = InvalidFillColour
        ' The block geometry uses Me.Width as it is at this moment.
        mBlocks = New clBlocks(Span, BlockMinutes, Me.Width)
        If mShiftType Is GetType(Core.Roster.Shift) Then
            mFixedPrevDay = New Core.Roster.Shift
            mFixedNextDay = New Core.Roster.Shift
        Else
            mFixedPrevDay = New Core.Timesheet.Shift
            mFixedNextDay = New Core.Timesheet.Shift
        End If
        mInit.IsLocked2 = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Same setup as the full overload, but it leaves mDepts, mAllRoles and the right-click menu
    ''' untouched.
    ''' </summary>
    Public Sub Initialise(ByVal DateTime As Date, ByVal Span As clPeriod, ByVal BlockMinutes As Integer, ByVal MinimumSplitMins As Integer, ByVal MinimumMinutesBetweenSplits As Integer, ByVal NormalTextColour As Color, ByVal NormalFillColour As Color, ByVal InvalidTextColour As Color, ByVal InvalidFillColour As Color)

        With mInit
            .Date = DateTime
            .Period = Span
            .FirstSlot = BlockMinutes
            .LastSlot = MinimumSplitMins
            .SlotCount = MinimumMinutesBetweenSplits
        End With

        mAction.Origin = ActionState.ActionStateValue.mmNone
        mcolNormText = NormalTextColour
        mcolNormFill = NormalFillColour
        mcolInvalidText = InvalidTextColour
        mcolInvalidFill = InvalidFillColour
        mBlocks = New clBlocks(Span, BlockMinutes, Me.Width)
        If mShiftType Is GetType(Core.Roster.Shift) Then
            mFixedPrevDay = New Core.Roster.Shift
            mFixedNextDay = New Core.Roster.Shift
        Else
            mFixedPrevDay = New Core.Timesheet.Shift
            mFixedNextDay = New Core.Timesheet.Shift
        End If
        mInit.IsLocked2 = True
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Adds up Finish minus Start for every split. For 09:00-12:30 and 13:00-17:00 this gives
    ''' 210+240=450. An empty list returns 0. ShiftRef must be set.
    ''' </summary>
    Public Function GetTotalMinutes() As Integer
        Dim mins As Integer
        Dim iEndMins As Integer
        mins = 0
        iEndMins = ShiftRef.Splits.Count - 1
        For i As Integer = 0 To iEndMins
            ' TotalMinutes is a Double, and each sum is converted back to Integer on every pass.
            mins = mins + (ShiftRef.Splits(i).Finish - ShiftRef.Splits(i).Start).TotalMinutes
        Next
        Return mins
    End Function

    Public ReadOnly Property RoleType(Index As Integer) As String
        Get
            ' Sorting first means Index refers to the split's position in sorted order, not
            ' insertion order.
            SortSplits()
            ' Only the upper bound is checked here. With three splits, Index 3 raises
            ' vbObjectError+1.
            If Index >= ShiftRef.Splits.Count Then
                Err.Raise(vbObjectError + 1, , "Index " & Index.ToString() & " is out of range, split count is " & ShiftRef.Splits.Count.ToString() & ".")
            End If
            Return GetRoleName(Me(Index))
        End Get
    End Property

    Public ReadOnly Property Department(Index As Integer) As String
        Get
            SortSplits()
            Dim r As String
            Dim DeptIdx As Integer

            If Index >= ShiftRef.Splits.Count Then
                Err.Raise(vbObjectError + 1, , "Index " & Index.ToString() & " is out of range, split count is " & ShiftRef.Splits.Count.ToString() & ".")
            End If
            DeptIdx = DeptIndex(Index)
            ' Returns "" when there is no department list or when DeptIndex falls outside it.
            If DeptIdx >= 0 AndAlso msDeptList IsNot Nothing AndAlso DeptIdx < msDeptList.Count Then
                r = msDeptList(DeptIdx)
            Else
                r = ""
            End If
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Passing Nothing clears all marks. Otherwise the array is resized to match the list, and an
    ''' empty list gives an empty array. Each mark's X offset is computed at the time it is set.
    ''' </summary>
    Public Sub SetClockTimes(ByVal ClockTimes As List(Of clSetTimes))
        If ClockTimes Is Nothing Then
            mClockMarks = Nothing
        Else
            ReDim mClockMarks(ClockTimes.Count - 1)
            For i As Integer = 0 To ClockTimes.Count - 1
                With ClockTimes(i)
                    mClockMarks(i) = New ClockMark(Me.GetTimeX(.Time), .Modified, .IsMobile, .IsMobileManual, .GPSx, .GPSy, .MobileTimeDiffMins, .Time, .MobileManualLocation, .Department, .Role, .IsClockIn, .Opt)
                End With
            Next
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Recomputes each mark's offset from its stored Time, so marks follow any change in GetTimeX's
    ''' mapping.
    ''' </summary>
    Private Sub RefreshClockTimes()
        If mClockMarks IsNot Nothing Then
            For i As Integer = 0 To mClockMarks.Count - 1
                mClockMarks(i).Offset = Me.GetTimeX(mClockMarks(i).Time)
            Next
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Linear search on Name. After Exit For, i is still below Count. When nothing matches, the
    ''' loop ends with i equal to Count, so for 3 roles the result is -1. An empty list also ends
    ''' with i=0 and gives -1.
    ''' </summary>
    Private Function GetRoleIndex(ByVal RoleType As String) As Integer
        Dim Found As Integer
        Dim i As Integer

        If msRoleList IsNot Nothing Then
            For i = 0 To msRoleList.Count - 1
                If msRoleList(i).Name = RoleType Then
                    Found = i
                    Exit For
                End If
            Next
            If i >= msRoleList.Count Then
                Found = -1
            End If
        Else
            Found = -1
        End If
        Return Found
    End Function

    ''' <summary>
    ''' Returns the first exact match, or -1 when there is no match or no list.
    ''' </summary>
    Private Function GetDeptIndex(ByVal Department As String) As Integer
        Dim Index As Integer

        Index = -1
        If msDeptList IsNot Nothing Then
            Dim i As Integer
            For i = 0 To msDeptList.Count - 1
                If msDeptList(i) = Department Then
                    Index = i
                    Exit For
                End If
            Next
        End If
        Return Index
    End Function

    ''' <summary>
    ''' Scans the menu in display order. Only ToolStripMenuItems whose names start with "_", other
    ''' than "_None", count as department entries, and their Tag is used as an index into
    ''' mbDeptVisible. Returns the first visible Tag, or -1 when none is visible.
    ''' </summary>
    Private Function GetFirstVisibleDeptIndex() As Integer
        Dim i As Integer
        Dim Found As Integer

        Found = -1
        For i = 0 To mnuRightClick.Items.Count - 1
            If TypeOf mnuRightClick.Items(i) Is ToolStripMenuItem Then
                If mnuRightClick.Items(i).Name.Substring(0, 1) = "_" Then
                    If mnuRightClick.Items(i).Name <> "_None" Then
                        If mbDeptVisible(CInt(mnuRightClick.Items(i).Tag)) Then
                            Found = CInt(mnuRightClick.Items(i).Tag)
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        Return Found
    End Function

End Class

End Namespace
