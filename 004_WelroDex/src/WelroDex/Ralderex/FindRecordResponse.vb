' Publishes FindRecordResponse's backing fields as data members. Each setter stores the value and
' raises PropertyChanged only when the reference differs.
Namespace WelroDex.Ralderex
Partial Public Class FindRecordResponse
    ''' <summary>
    ''' No Order is given, so DataContractSerializer writes Table before the ordered Record (1) and
    ''' Error (2).
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()> _
    Public Property Table As String
        Get
            Return mTable
        End Get
        Set(value As String)
            ' Is compares references, so an equal string held in a different instance still counts
            ' as a change and raises the event.
            If (Not (mTable Is value)) Then
                mTable = value
                Me.RaisePropertyChanged("Table")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute(Order:=1)> _
    Public Property Record() As Field()
        Get
            Return Me.RecordField
        End Get
        Set(ByVal value() As WelroDex.Ralderex.Field)
            ' Only assigning a different array, or Nothing, notifies listeners; replacing elements
            ' inside the same array does not.
            If (Object.ReferenceEquals(Me.RecordField, value) <> True) Then
                Me.RecordField = value
                Me.RaisePropertyChanged("Record")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
    Public Property [Error]() As String
        Get
            Return Me.ErrorField
        End Get
        Set(ByVal value As String)
            If (Object.ReferenceEquals(Me.ErrorField, value) <> True) Then
                Me.ErrorField = value
                Me.RaisePropertyChanged("Error")
            End If
        End Set
    End Property

End Class
End Namespace
