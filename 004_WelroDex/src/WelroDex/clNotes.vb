' Keeps a list of dated notes aimed at names and departments, with an audit object created
' alongside. Callers get a blank entry from Add and fill it in place; SortFromDate reorders
' entries by start date, earliest first.
Namespace WelroDex
<Serializable()>
Public Class clNotes
    Inherits List(Of Entry)
    <Serializable()>
    Public Class Entry
        Public ID As String
        Public ToDate As Date
        Public FromDate As Date
        Public Names As List(Of String)
        Public Departments As List(Of String)
        Public Note As String
        Public NoteType As modEnums.enmNotesType
        Public RequireConfirmation As Boolean
    End Class
    Sub New()
        Me.Audit = New clAudit
    End Sub
    Public Sub SortFromDate()
        Me.Sort(New FromDateComparer)
    End Sub
    Public Audit As clAudit
    Private Class FromDateComparer
        Implements IComparer(Of Entry)
        Public Function Compare(x As Entry, y As Entry) As Integer Implements IComparer(Of Entry).Compare
            Return Date.Compare(x.FromDate, y.FromDate)
        End Function
    End Class
    ''' <summary>
    ''' Returns the appended entry itself, so later field changes show up in the list.
    ''' </summary>
    Public Overloads Function Add() As Entry
        Dim n As New Entry
        MyBase.Add(n)
        Return n
    End Function
End Class
End Namespace
