' Records which staff have seen which note: each entry pairs a note ID with staff codes and seen
' dates. IndexOfStaffMember relies on IndexOfNote to locate the entry before searching its SeenBy
' list.
Namespace WelroDex
<Serializable()>
Public Class clNotesSeen
    Inherits List(Of Entry)
    Public Audit As clAudit
    Sub New()
        Me.Audit = New clAudit
    End Sub
    ''' <summary>
    ''' Linear scan that returns the first position whose NoteID matches, or -1 when none does.
    ''' </summary>
    Function IndexOfNote(ByVal NoteID As Integer) As Integer
        Dim x As Integer = 0
        Dim n As Integer = -1
        For x = 0 To Me.Count - 1
            If Me.Item(x).NoteID = NoteID Then
                n = x
                Exit For
            End If
        Next
        Return n
    End Function
    Function IndexOfStaffMember(ByVal NoteIndex As Integer, ByVal StaffCode As String) As Integer
        Dim x As Integer = 0
        Dim y As Integer = -1
        ' The argument is looked up as a note ID; -1 comes back if that note, its SeenBy list or
        ' the staff code is missing, and otherwise the position within SeenBy.
        Dim n As Integer = Me.IndexOfNote(NoteIndex)
        If n = -1 Then Return -1
        If Me.Item(n).SeenBy Is Nothing Then Return -1
        For x = 0 To Me.Item(n).SeenBy.Count - 1
            If Me.Item(n).SeenBy(x).StaffCode = StaffCode Then
                y = x
                Exit For
            End If
        Next
        Return y
    End Function
    <Serializable()>
    Public Class Entry
        Public ID As String
        Public NoteID As Integer
        Public SeenBy As New List(Of clsNoteSeen)
    End Class
    <Serializable()>
    Public Class clsNoteSeen
        Sub New()

        End Sub
        Sub New(ByVal StaffCode As String, ByVal SeenDate As Date)
            Me.StaffCode = StaffCode
            Me.SeenDate = SeenDate
        End Sub
        Public StaffCode As String
        Public SeenDate As Date
    End Class
    Public Overloads Function Add() As Entry
        Dim n As New Entry
        MyBase.Add(n)
        Return n
    End Function
End Class
End Namespace
