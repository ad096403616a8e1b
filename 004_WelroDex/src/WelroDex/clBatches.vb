Namespace WelroDex
<Serializable()> _
Public Class clBatches
    Inherits List(Of clDetail)
    <Serializable()> _
    Public Class clDetail
        Public Batch As String
        Public Groups As clGroups
    End Class
    ''' <summary>The pay groups of a batch by its name (the current groups when none matches).</summary>
    Default Public Overloads ReadOnly Property Item(ByVal BatchName As String) As clGroups
        Get
            Return GetPayGroup(BatchName)
        End Get
    End Property

    ''' <summary>Adds the pay groups of the batch BatchName.</summary>
    Public Overloads Sub Add(ByVal BatchName As String, ByVal Groups As clGroups)
        Dim Detail As New clDetail
        Detail.Batch = BatchName
        Detail.Groups = Groups
        MyBase.Add(Detail)
    End Sub

    Public Function GetPayGroup(ByVal BatchName As String) As clGroups
        Dim PayGroup As clGroups
        Dim x As Integer
        ' The first batch whose name matches wins.
        For x = 0 To Count - 1
            If Item(x).Batch = BatchName Then
                PayGroup = _comodMain.Clone(Item(x).Groups)
                Return PayGroup
            End If
        Next
        ' Reached when the list is empty or no batch name matches.
        PayGroup = _comodFiles.Groups
        Return PayGroup
    End Function
End Class
End Namespace
