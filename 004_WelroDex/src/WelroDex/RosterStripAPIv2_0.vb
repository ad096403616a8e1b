Namespace WelroDex
Partial Public Class RosterStripAPIv2_0
    Inherits UserControl

    Default Friend Property RoleIndex(ByVal SplitIndex As Integer) As Integer
        Get
            Dim mRoleIndex As Integer
            If mShiftType Is GetType(ObsaTo.Core.Timesheet.Shift) Then
                Dim mFoundIndex As Integer = GetRoleIndex(ShiftRef.Splits(SplitIndex).Role)
                If mFoundIndex <> -1 Then
                    mRoleIndex = mFoundIndex
                Else
                    ' On timesheets a job is stored in Jobid with Role empty, so a role miss falls
                    ' back to Jobid.
                    mRoleIndex = GetRoleIndex(ShiftRef.Splits(SplitIndex).Jobid)
                End If
            Else
                mRoleIndex = GetRoleIndex(ShiftRef.Splits(SplitIndex).Role)
            End If
            Return mRoleIndex
        End Get
        Set(ByVal value As Integer)
            ' An out-of-range index, or no role list, clears the piece's role and job.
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
    Private Property IsInvalid(ByVal SplitIndex As Integer) As String
        Get
            If SplitIndex < msInvalid.Count Then
                Return msInvalid(SplitIndex)
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            ' Pads with "" up to SplitIndex, e.g. Count 2 and index 4 adds three entries.
            Do While SplitIndex > msInvalid.Count - 1
                msInvalid.Add("")
            Loop
            msInvalid(SplitIndex) = value
        End Set
    End Property

#End Region

    Private Sub SortSplits()
        Dim mSplitList As New List(Of SplitSortEntry)
        For mIndex As Integer = 0 To ShiftRef.Splits.Count - 1
            mSplitList.Add(New SplitSortEntry(ShiftRef.Splits(mIndex), IsInvalid(mIndex)))
        Next
        ' Labels are rebuilt in this list's order, so CompareTagged must order pieces exactly as
        ' the start-time sort below does, or invalid flags land on the wrong piece.
        mSplitList.Sort(AddressOf SortComparers.Default.CompareTagged)

        If mShiftType Is GetType(ObsaTo.Core.Roster.Shift) Then
            CType(ShiftRef, ObsaTo.Core.Roster.Shift).Splits.Sort(AddressOf SortComparers.Default.CompareRosterStarts)
        Else
            CType(ShiftRef, ObsaTo.Core.Timesheet.Shift).Splits.Sort(AddressOf SortComparers.Default.CompareTimesheetStarts)
        End If

        ' After this, msInvalid has exactly one entry per piece, including "" for unflagged ones.
        msInvalid = New List(Of String)
        For mInvalidIndex As Integer = 0 To mSplitList.Count - 1
            msInvalid.Add(mSplitList(mInvalidIndex).Label)
        Next

    End Sub

End Class
End Namespace
