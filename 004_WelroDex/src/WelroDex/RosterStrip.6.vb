' Keeps the strip's department list with its text and fill colours, builds the matching
' right-click menu entries, and resets or initialises the strip's splits and drawing state.
' Index-based queries sort Splits in place with SplitInfoComparer before indexing, so an index
' always means a position in that sorted order. Clear and Initialise both rebuild Splits and end
' with Refresh. Clock marks keep their Time and an X offset from GetTimeX, and RefreshClockTimes
' recomputes that offset.
Namespace WelroDex
Partial Public Class RosterStrip
    Inherits UserControl

    ''' <summary>
    ''' Rebuilds three parallel stores (msDeptList, mbDeptVisible, mcolDeptText/mcolDeptFill) so
    ''' index i names the same department in each. Missing colours fall back to black text and white
    ''' fill: with three departments and a one-entry DeptTextColours, departments 1 and 2 get black
    ''' text.
    ''' </summary>
    Private Sub RefreshDeptDetails(ByVal Depts() As String, ByVal DeptTextColours() As Color, ByVal DeptFillColours() As Color)

        ' A Nothing list leaves the current departments and menu items untouched.
        If Depts Is Nothing Then Exit Sub

        msDeptList.Clear()
        For i As Integer = 0 To Depts.Length - 1
            msDeptList.Add(Depts(i))
        Next

        ' ReDim without Preserve drops earlier visibility and colours, so every department starts
        ' visible again. An empty Depts gives ReDim(-1), which makes empty arrays.
        ReDim mbDeptVisible(Depts.Length - 1)
        ReDim mcolDeptText(Depts.Length - 1)
        ReDim mcolDeptFill(Depts.Length - 1)

        For i As Integer = 0 To Depts.Length - 1

            mbDeptVisible(i) = True

            msDeptList(i) = Depts(i)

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

        ' Walks backwards so RemoveAt does not shift items still to be checked. Items whose name
        ' starts with sseparator, meaning the separator and department entries added below, are
        ' removed so repeated calls do not duplicate them.
        For i As Integer = mnuRightClick.Items.Count - 1 To 0 Step -1
            If mnuRightClick.Items(i).Name.Substring(0, 1) = sseparator Then mnuRightClick.Items.RemoveAt(i)
        Next i

        Dim newseparator As New ToolStripSeparator
        newseparator.Name = sseparator
        mnuRightClick.Items.Add(newseparator)

        ' Tag carries the department index so tsmiDept_Click can map a clicked item back to
        ' msDeptList and the colour arrays.
        For i As Integer = 0 To Depts.Length - 1
            Dim tsmDepartment As New ToolStripMenuItem(Depts(i), Nothing, AddressOf tsmiDept_Click)
            tsmDepartment.ForeColor = mcolDeptText(i)
            tsmDepartment.BackColor = mcolDeptFill(i)
            tsmDepartment.Tag = i
            tsmDepartment.Name = sseparator & i.ToString
            mnuRightClick.Items.Add(tsmDepartment)
        Next

    End Sub

    ''' <summary>
    ''' Counts only splits that have a Span, so it can be lower than Splits.Count. The indexed
    ''' properties check against Splits.Count instead.
    ''' </summary>
    Public ReadOnly Property SplitCount() As Integer
        Get
            Dim iCount As Integer = 0
            For i As Integer = 0 To Splits.Count - 1
                If Splits(i).Span Is Nothing Then Continue For
                iCount += 1
            Next
            Return iCount
        End Get
    End Property

    ''' <summary>
    ''' Always passes True, so locked splits are discarded along with the rest.
    ''' </summary>
    Public Sub Clear(ByVal DayPHParts As List(Of clPeriod), Optional ByVal DoNotClearStaffInfo As Boolean = False, Optional ByVal RaiseChangedEvent As Boolean = False)

        ClearInternal(True, DayPHParts, DoNotClearStaffInfo, RaiseChangedEvent)

    End Sub

    Private Sub ClearInternal(ByVal ClearLockedSplitsAsWell As Boolean, ByVal DayPHParts As List(Of clPeriod), Optional ByVal DoNotClearStaffInfo As Boolean = False, Optional ByVal RaiseChangedEvent As Boolean = False)

        mDayPHParts = Clone(Of List(Of clPeriod))(DayPHParts)

        ' Leaves no action in progress and no split selected before the split list is replaced.
        mAction.State = ActionState.ButtonState.None
        mAction.SelectedIndex = -1

        Dim LockedSplits As New List(Of SplitInfo)
        ' Locked splits are copied out before Splits is replaced, then copied back into the new
        ' list.
        If ClearLockedSplitsAsWell = False Then
            For i As Integer = 0 To Splits.Count - 1
                If Splits(i).SplitLocked = True Then LockedSplits.Add(Clone(Of SplitInfo)(Splits(i)))
            Next
        End If

        Splits = New List(Of SplitInfo)
        For i As Integer = 0 To LockedSplits.Count - 1
            Splits.Add(Clone(Of SplitInfo)(LockedSplits(i)))
        Next

        ' Staff-related state is reset only when requested: clock marks, hidden departments and
        ' roles, and the default department.
        If DoNotClearStaffInfo = False Then
            mClockMarks = Nothing
            HideUnavailableDepts(msDeptList)
            HideUnavailableRoles(GetRoleListNames, DayPHParts)
            Me.msDefaultDepartment = ""
        End If

        Me.Refresh()

        ' SelectionChanged fires only on request, so silent clears do not notify listeners.
        If RaiseChangedEvent = True Then
            RaiseEvent SelectionChanged(Me)
        End If

    End Sub

    ''' <summary>
    ''' The four numeric arguments are stored in mInit.Period, StartMinute, EndMinute and FirstIndex
    ''' in that order. Menu layout is suspended while the role and department items are rebuilt.
    ''' </summary>
    Public Sub Initialise(ByVal Span As clPeriod, ByVal BlockMinutes As Integer, ByVal MinimumSplitMins As Integer, ByVal MinimumMinutesBetweenSplits As Integer, ByVal NormalTextColour As Color, ByVal NormalFillColour As Color, ByVal InvalidTextColour As Color, ByVal InvalidFillColour As Color, ByVal Roles As List(Of RoleInfo), ByVal RoleTextColours As List(Of Color), ByVal RoleFillColours As List(Of Color), ByVal Depts() As String, ByVal DeptTextColours() As Color, ByVal DeptFillColours() As Color, ByVal SkipDeptRoleLinkingStuff As Boolean)

        mInit.Period = Span
        mInit.StartMinute = BlockMinutes
        mInit.EndMinute = MinimumSplitMins
        mInit.FirstIndex = MinimumMinutesBetweenSplits

        mnuRightClick.SuspendLayout()

        ' When true, roles and departments are refreshed independently. Otherwise
        ' SetupLinkDeptRole runs first and the linked refresh variants follow.
        If SkipDeptRoleLinkingStuff = True Then

            RefreshRoleDetails(Roles, RoleTextColours, RoleFillColours)
            RefreshDeptDetails(Depts, DeptTextColours, DeptFillColours)

        Else

            SetupLinkDeptRole()

            RefreshRoleDetailsLinked(Roles, RoleTextColours, RoleFillColours)
            RefreshDeptDetailsLinked(Depts, DeptTextColours, DeptFillColours)

        End If

        mnuRightClick.ResumeLayout()

        mAction.State = ActionState.ButtonState.None
        ' Any earlier splits, locked or not, are discarded.
        Splits = New List(Of SplitInfo)

        Me.mcolNormText = NormalTextColour
        Me.mcolNormFill = NormalFillColour
        Me.mcolInvalidText = InvalidTextColour
        Me.mcolInvalidFill = InvalidFillColour

        ' mBlocks is built from the control's Width at this moment.
        Me.mBlocks = New clBlocks(Span, BlockMinutes, Me.Width)

        Me.mFixedPrevDay = New List(Of clPeriod)
        Me.mFixedNextDay = New List(Of clPeriod)

        ' IsActive is set only after colours, blocks and the fixed-day lists exist.
        mInit.IsActive = True

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' This overload rebuilds no role or department data or menu items, so the existing ones stay.
    ''' </summary>
    Public Sub Initialise(ByVal Span As clPeriod, ByVal BlockMinutes As Integer, ByVal MinimumSplitMins As Integer, ByVal MinimumMinutesBetweenSplits As Integer, ByVal NormalTextColour As Color, ByVal NormalFillColour As Color, ByVal InvalidTextColour As Color, ByVal InvalidFillColour As Color)

        mInit.Period = Span
        mInit.StartMinute = BlockMinutes
        mInit.EndMinute = MinimumSplitMins
        mInit.FirstIndex = MinimumMinutesBetweenSplits

        mAction.State = ActionState.ButtonState.None
        Splits = New List(Of SplitInfo)

        Me.mcolNormText = NormalTextColour
        Me.mcolNormFill = NormalFillColour
        Me.mcolInvalidText = InvalidTextColour
        Me.mcolInvalidFill = InvalidFillColour

        Me.mBlocks = New clBlocks(Span, BlockMinutes, Me.Width)

        Me.mFixedPrevDay = New List(Of clPeriod)
        Me.mFixedNextDay = New List(Of clPeriod)

        mInit.IsActive = True

        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Sorting happens before the bounds check, so Index refers to the sorted position. An Index at
    ''' or past Splits.Count raises an error built from the lm message parts.
    ''' </summary>
    Public Function GetSplit(ByVal Index As Integer) As clPeriod

        Splits.Sort(New SplitInfoComparer)
        If Index >= Me.Splits.Count Then
            Err.Raise(vbObjectError + 1, , lmGetSplit & Index.ToString & lmInvalidIndex & Me.Splits.Count.ToString & lmClosBra)
        End If
        Return New clPeriod(Splits(Index).Span)
    End Function

    ''' <summary>
    ''' Splits without a Span are skipped, so positions here can differ from GetSplit's indices when
    ''' such splits exist.
    ''' </summary>
    Public Function GetSplits() As List(Of clPeriod)

        Me.Splits.Sort(New SplitInfoComparer)

        Dim lReturn As New List(Of clPeriod)
        For i As Integer = 0 To Me.Splits.Count - 1
            If Splits(i).Span Is Nothing Then Continue For
            lReturn.Add(Splits(i).Span)
        Next
        Return lReturn
    End Function

    ''' <summary>
    ''' Sums Minutes over splits that have a Span. It returns 0 when there are none, because iReturn
    ''' starts at its default of 0.
    ''' </summary>
    Public Function GetTotalMinutes() As Integer

        Dim iReturn As Integer
        For i As Integer = 0 To Splits.Count - 1
            If Splits(i).Span Is Nothing Then Continue For
            iReturn += Splits(i).Span.Minutes()
        Next
        Return iReturn
    End Function

    ''' <summary>
    ''' Resolves the sorted split's RoleIndex to a name through GetRoleName.
    ''' </summary>
    Public ReadOnly Property RoleType(ByVal Index As Integer) As String
        Get
            Splits.Sort(New SplitInfoComparer)
            If Index >= Me.Splits.Count Then
                Err.Raise(vbObjectError + 1, , lmGetRoleType & Index.ToString & lmInvalidIndex & Me.Splits.Count.ToString & lmClosBra)
            End If
            Return GetRoleName(Me.Splits(Index).RoleIndex)
        End Get
    End Property

    Public ReadOnly Property EndShiftType(ByVal Index As Integer) As enmSplitEnds
        Get
            Splits.Sort(New SplitInfoComparer)

            If Index >= Me.Splits.Count Then
                Err.Raise(vbObjectError + 1, , lmEndShiftType & Index.ToString & lmInvalidIndex & Me.Splits.Count.ToString & lmClosBra)
            End If

            Return Me.Splits(Index).EndShiftType
        End Get
    End Property

    ''' <summary>
    ''' Sorts and bounds-checks like GetSplit, then returns an empty string rather than raising when
    ''' the department list or the split's DeptIndex is unusable.
    ''' </summary>
    Public ReadOnly Property Department(ByVal Index As Integer) As String
        Get

            Splits.Sort(New SplitInfoComparer)

            If Index >= Splits.Count Then
                Err.Raise(vbObjectError + 1, , lmDepartment & Index.ToString & lmInvalidIndex & Me.Splits.Count.ToString & lmClosBra)
            End If

            If Me.msDeptList Is Nothing Then
                Return ""
            End If

            ' A negative DeptIndex, as well as one past the end of msDeptList, yields an empty
            ' string.
            If Splits(Index).DeptIndex < 0 Then
                Return ""
            End If

            If Splits(Index).DeptIndex >= msDeptList.Count Then Return ""
            Return msDeptList(Splits(Index).DeptIndex)

        End Get

    End Property

    ''' <summary>
    ''' Converts each supplied time into a ClockMark whose offset comes from GetTimeX. Nothing
    ''' clears all marks, and an empty list gives an empty array through ReDim(-1).
    ''' </summary>
    Public Sub SetClockTimes(ByVal ClockTimes As List(Of clSetTimes))

        If ClockTimes Is Nothing Then
            mClockMarks = Nothing
        Else
            ReDim mClockMarks(ClockTimes.Count - 1)
            For i As Integer = 0 To ClockTimes.Count - 1
                With ClockTimes.Item(i)
                    mClockMarks(i) = New ClockMark(GetTimeX(.Time), .Modified, .IsMobile, .IsMobileManual, .GPSx, .GPSy, .MobileTimeDiffMins, .Time, .MobileManualLocation, .Department, .Role, .IsClockIn)
                End With
            Next
        End If
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Keeps each mark's Time and recomputes only its X offset through GetTimeX, then repaints.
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
    ''' Searches linearly for an exact Name match, so the first matching role wins. It returns -1
    ''' when nothing matches or when the role list is Nothing.
    ''' </summary>
    Private Function GetRoleIndex(ByVal RoleType As String) As Integer

        If Me.msRoleList Is Nothing Then
            Return -1
        End If

        For i As Integer = 0 To msRoleList.Count - 1
            With msRoleList(i)
                If .Name = RoleType Then
                    Return i
                End If
            End With
        Next

        Return -1

    End Function

End Class
End Namespace
