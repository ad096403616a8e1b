' Holds part of a roster strip control: a clock display setting that repaints on change, a
' read-only split flag with its text, and name lookups over the role list.
Imports C1.Win.C1Schedule
Imports System.Linq
Imports WelroDex.PatternReader


Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

#Region "EventDelegates"

#End Region

    ''' <summary>
    ''' Setting this calls Refresh so the control redraws at once with the new clock format.
    ''' </summary>
    Public Property ClockTimeDisplay As enmClockTimeDisplay
        Get
            Return Me.mClockTimeDisplay
        End Get
        Set(value As enmClockTimeDisplay)
            Me.mClockTimeDisplay = value
            Me.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Exact, case-sensitive name match; an empty role list gives False.
    ''' </summary>
    Private Function RoleListContains(ByVal RoleName As String) As Boolean
        For i As Integer = 0 To Me.msRoleList.Count - 1
            If Me.msRoleList(i).Name = RoleName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Omitting the text resets it to empty rather than keeping the previous text.
    ''' </summary>
    Public Sub SetReadOnlySplit(ByVal ReadOnlySplit As Boolean, Optional ByVal ReadOnlySplitText As String = "")
        Me.ReadOnlySplit = ReadOnlySplit
        Me.ReadOnlySplitText = ReadOnlySplitText
    End Sub

    ''' <summary>
    ''' Builds a new list in role-list order, keeping any duplicate names.
    ''' </summary>
    Private Function GetRoleListNames() As List(Of String)
        Dim Result As List(Of String) = New List(Of String)
        For i As Integer = 0 To Me.msRoleList.Count - 1
            Result.Add(Me.msRoleList(i).Name)
        Next
        Return Result
    End Function

End Class
End Namespace
