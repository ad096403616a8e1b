' A partial UserControl that edits the splits of a roster or timesheet shift held in ShiftRef, and
' mShiftType decides which fields each split uses. Indexed properties map a split's role, job and
' department to list positions. A parallel list, msInvalid, holds one label per split and must be
' reordered whenever the splits are sorted. The Clear menu handler removes the piece under the
' pointer, redraws the strip and raises events so the host can react and back up the strip.
Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

    ''' <summary>
    ''' On timesheet shifts the getter tries the role first and falls back to the job id when the
    ''' role lookup gives -1. Other shift types look up the role only. The setter leaves at most one
    ''' of Role and Jobid non-empty.
    ''' </summary>
    Default Friend Property RoleIndex(ByVal SplitIndex As Integer) As Integer
        Get
            Dim mRoleIndex As Integer
            If mShiftType Is GetType(ObsaTo.Core.Timesheet.Shift) Then
                Dim mFoundIndex As Integer = GetRoleIndex(ShiftRef.Splits(SplitIndex).Role)
                If mFoundIndex <> -1 Then
                    mRoleIndex = mFoundIndex
                Else
                    mRoleIndex = GetRoleIndex(ShiftRef.Splits(SplitIndex).Jobid)
                End If
            Else
                mRoleIndex = GetRoleIndex(ShiftRef.Splits(SplitIndex).Role)
            End If
            Return mRoleIndex
        End Get
        Set(ByVal value As Integer)
            ' Any index outside msRoleList, or a missing list, clears the assignment. For example,
            ' value = -1 on a timesheet shift blanks both Jobid and Role.
            If value < 0 OrElse msRoleList Is Nothing OrElse value >= msRoleList.Count Then
                If mShiftType Is GetType(ObsaTo.Core.Timesheet.Shift) Then
                    ShiftRef.Splits(SplitIndex).Jobid = ""
                End If
                ShiftRef.Splits(SplitIndex).Role = ""
            ElseIf msRoleList(value).IsJob AndAlso mShiftType Is GetType(ObsaTo.Core.Timesheet.Shift) Then
                ShiftRef.Splits(SplitIndex).Jobid = msRoleList(value).Name
                If ShiftRef.Splits(SplitIndex).Role <> "" Then
                    ShiftRef.Splits(SplitIndex).Role = ""
                End If
            Else
                ShiftRef.Splits(SplitIndex).Role = msRoleList(value).Name
                If mShiftType Is GetType(ObsaTo.Core.Timesheet.Shift) Then
                    If ShiftRef.Splits(SplitIndex).Jobid <> "" Then
                        ShiftRef.Splits(SplitIndex).Jobid = ""
                    End If
                End If
            End If
        End Set
    End Property

    Private Property DeptIndex(ByVal SplitIndex As Integer) As Integer
        Get
            Return GetDeptIndex(ShiftRef.Splits(SplitIndex).Dept)
        End Get
        Set(ByVal value As Integer)
            ShiftRef.Splits(SplitIndex).Dept = GetDeptName(value)
            Return
        End Set
    End Property

#Region "IsInvalid Property"
    ''' <summary>
    ''' msInvalid can be shorter than the split list. The getter returns "" past its end, and the
    ''' setter pads with "" first. With Count 2 and SplitIndex 4, three blanks are added and then
    ''' index 4 is set.
    ''' </summary>
    Private Property IsInvalid(ByVal SplitIndex As Integer) As String
        Get
            If SplitIndex < msInvalid.Count Then
                Return msInvalid(SplitIndex)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            Do While SplitIndex > msInvalid.Count - 1
                msInvalid.Add("")
            Loop
            msInvalid(SplitIndex) = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Pairs each split with its label and sorts the pairs with CompareTagged. It then sorts the
    ''' shift's own splits by start time and rebuilds msInvalid from the sorted pairs. The labels
    ''' line up with the splits only while both comparers put them in the same order.
    ''' </summary>
    Private Sub SortSplits()
        Dim mSplitList As New List(Of SplitSortEntry)
        For mIndex As Integer = 0 To ShiftRef.Splits.Count - 1
            mSplitList.Add(New SplitSortEntry(ShiftRef.Splits(mIndex), IsInvalid(mIndex)))
        Next
        mSplitList.Sort(AddressOf SortComparers.Default.CompareTagged)

        ' Any type other than a roster shift is cast to a timesheet shift here.
        If mShiftType Is GetType(ObsaTo.Core.Roster.Shift) Then
            CType(ShiftRef, ObsaTo.Core.Roster.Shift).Splits.Sort(AddressOf SortComparers.Default.CompareRosterStarts)
        Else
            CType(ShiftRef, ObsaTo.Core.Timesheet.Shift).Splits.Sort(AddressOf SortComparers.Default.CompareTimesheetStarts)
        End If

        msInvalid = New List(Of String)
        For mInvalidIndex As Integer = 0 To mSplitList.Count - 1
            msInvalid.Add(mSplitList(mInvalidIndex).Label)
        Next

    End Sub

    ''' <summary>
    ''' The surface the strip's staff and splits are drawn on, which the branded theme colours
    ''' along with the roster's side panels. The strip draws itself, so this is the strip.
    ''' </summary>
    Friend ReadOnly Property mpnlSearchStaff As Control
        Get
            Return Me
        End Get
    End Property

    ' Helpers for the strip's own code.

    Private Shared Function FormatPeriod(ByVal span As clPeriod, ByVal shortTimes As Boolean) As String
        Return span.ToString(shortTimes)
    End Function

    Friend Shared Function GetToolTipMain(ByVal target As Object) As Object
        Return DirectCast(target, RosterStripAPIv2_0).tipMain
    End Function

    ''' <summary>The pointer over a mobile clock mark, which opens its map position when clicked.</summary>
    Private Shared Function GetLookupDefaultValue() As Cursor
        Return Cursors.Hand
    End Function

    Private Shared Function IsRoleAssigned(ByVal role As Object) As Boolean
        ' A role counts as assigned only if it is not Nothing and its text is non-empty.
        Return role IsNot Nothing AndAlso CStr(role) <> ""
    End Function

    ''' <summary>A piece with no length (start equal to end) is blank and is not copied.</summary>
    Private Shared Function IsBlankSplit(ByVal split As Object) As Boolean
        ' StartTime and EndTime are read late-bound, so any object exposing them is accepted.
        Return split Is Nothing OrElse CDate(split.StartTime) = CDate(split.EndTime)
    End Function

    Private Shared Function IsEmpty(ByVal split As Object) As Boolean
        Return IsBlankSplit(split)
    End Function

    ''' <summary>
    ''' The Clear menu item: with the action text it stands for the host's action; otherwise it
    ''' removes the piece under the pointer.
    ''' </summary>
    Private Sub tsmiClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CType(sender, ToolStripMenuItem).Text = msActionText Then
            RaiseEvent ActionClicked(Me)
        ElseIf ShiftRef IsNot Nothing AndAlso mAction.FirstMinute >= 0 AndAlso mAction.FirstMinute < ShiftRef.Splits.Count Then
            ShiftRef.Splits.RemoveAt(mAction.FirstMinute)
            ' The end type is recomputed from the remaining splits before the strip redraws.
            SetShiftEndType()
            Refresh()
            RaiseEvent SelectionChanged(Me)
        End If
        ' This backup event is raised on every path, even when nothing was removed.
        RaiseEvent BackupRosterStrip(Me, Nothing)
    End Sub
End Class
End Namespace
