' Holds the split-level accessors of a roster user control over ShiftRef.Splits, which is the list
' of splits it reads and writes. Role and department get and set go through index-to-name lookups.
' Split start and end times become clPeriod values anchored at a given date. A list of validity
' strings, msInvalid, is kept by split index, and SortSplits reorders the splits and rebuilds that
' list in sorted order.
Imports SolriNia

Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

#Region "Classes"
    ' Role info

    Public Property PersistRoleOnDeptSelect() As Boolean
        Get
            Return mPersistRoleOnDeptSelect
        End Get
        Set(ByVal value As Boolean)
            mPersistRoleOnDeptSelect = value
        End Set
    End Property

    ' Does our list contain the role?
    Private Function RoleListContains(ByVal RoleName As String) As Boolean

        ' Linear scan over the role list that returns on the first name match, and false when the
        ' list is empty.
        For i = 0 To msRoleList.Count - 1
            If msRoleList(i).Name = RoleName Then
                Return True
            End If
        Next

        ' Return false
        Return False
    End Function
#End Region

#Region "Methods"

    ''' <summary>
    ''' When the text is omitted, it is stored as "".
    ''' </summary>
    Public Sub SetReadOnlySplit(ByVal ReadOnlySplit As Boolean, Optional ByVal ReadOnlySplitText As String = "")
        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText
    End Sub

    Private Function GetRoleListNames() As List(Of String)
        Dim ListNames As New List(Of String)
        For i = 0 To msRoleList.Count - 1
            ListNames.Add(msRoleList(i).Name)
        Next
        Return ListNames
    End Function
#End Region

#Region "Public Access"
    ' Update
    Private Sub SortSplits()
        ' Create a temporary group of visible splits
        Dim Temp As New List(Of RosterEntry)

        ' Each split is paired with its current validity string before sorting, so the string
        ' moves with its split.
        For i = 0 To ShiftRef.Splits.Count - 1

            ' Add them
            Temp.Add(New RosterEntry(ShiftRef.Splits(i), IsInvalid(i)))
        Next

        ' Sort
        Temp.Sort(AddressOf RosterEntry.Compare)

        ' Apply to the real list
        ShiftRef.Splits.Sort(AddressOf RosterEntry.CompareSplits)

        ' Rebuild the validity list
        msInvalid = New List(Of String)
        ' msInvalid is rebuilt in the order given by RosterEntry.Compare, and it lines up with
        ' ShiftRef.Splits only where CompareSplits gives the same order.
        For i = 0 To Temp.Count - 1
            msInvalid.Add(Temp(i).Validity)
        Next
    End Sub
#End Region

    ' Selection changed

    ' Action Clicked

    ' Manual Entry

    ' Insert row handler

    ' Copy across the week

    ' Package

#Region "Packaging"
    Public Function GetSpan(ByVal SplitIndex As Integer, ByVal InitDateTime As Date) As clPeriod
        ' SplitIndex must be within Splits.
        Return New clPeriod(InitDateTime, ShiftRef.Splits(SplitIndex).StartTime, ShiftRef.Splits(SplitIndex).EndTime)
    End Function
    Public Function GetSpans(ByVal InitDateTime As Date) As List(Of clPeriod)
        Dim Result As New List(Of clPeriod)
        For i = 0 To ShiftRef.Splits.Count - 1
            ' Nothing entries are skipped, so result indexes can differ from split indexes.
            If Not ShiftRef.Splits(i) Is Nothing Then
                Result.Add(New clPeriod(InitDateTime, ShiftRef.Splits(i).StartTime, ShiftRef.Splits(i).EndTime))
            End If
        Next
        Return Result
    End Function
    ''' <summary>
    ''' As the default property, control(i) gives the role index of split i.
    ''' </summary>
    Default Friend Property RoleIndex(ByVal SplitIndex As Integer) As Integer
        Get
            Return GetRoleIndex(ShiftRef.Splits(SplitIndex).Role)
        End Get
        Set(ByVal value As Integer)
            ShiftRef.Splits(SplitIndex).Role = GetRoleName(value)
        End Set
    End Property
    Private Property DeptIndex(ByVal SplitIndex As Integer) As Integer
        Get
            Return GetDeptIndex(ShiftRef.Splits(SplitIndex).Department)
        End Get
        Set(ByVal value As Integer)
            ShiftRef.Splits(SplitIndex).Department = GetDeptName(value)
        End Set
    End Property
    Private Property IsInvalid(ByVal SplitIndex As Integer) As String
        Get
            ' Reading past the end gives "" instead of throwing.
            If SplitIndex < msInvalid.Count Then
                Return msInvalid(SplitIndex)
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            ' Only one entry is added, so writes may go at most one past the end. For example,
            ' with Count 3, index 3 works, while index 5 grows the list to 4 and then fails.
            If SplitIndex > msInvalid.Count - 1 Then
                msInvalid.Add("")
            End If
            msInvalid(SplitIndex) = value
        End Set
    End Property
#End Region

End Class
End Namespace
