Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.Serialization

Namespace WelroDex.Ralderex
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FindRecordRequest", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Models"),  _
     System.SerializableAttribute()>  _
    Public Class FindRecordRequest
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TableField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KeyNumberField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KeyFieldsField() As Field
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Action() As String
            Get
                Return Me.ActionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ActionField, value) <> true) Then
                    Me.ActionField = value
                    Me.RaisePropertyChanged("Action")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Table() As String
            Get
                Return Me.TableField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TableField, value) <> true) Then
                    Me.TableField = value
                    Me.RaisePropertyChanged("Table")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property KeyNumber() As Integer
            Get
                Return Me.KeyNumberField
            End Get
            Set
                If (Me.KeyNumberField.Equals(value) <> true) Then
                    Me.KeyNumberField = value
                    Me.RaisePropertyChanged("KeyNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property KeyFields() As Field()
            Get
                Return Me.KeyFieldsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.KeyFieldsField, value) <> true) Then
                    Me.KeyFieldsField = value
                    Me.RaisePropertyChanged("KeyFields")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Field", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Models"),  _
     System.SerializableAttribute()>  _
    Public Class Field
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RawField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ValueField As String
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Raw() As String
            Get
                Return Me.RawField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RawField, value) <> true) Then
                    Me.RawField = value
                    Me.RaisePropertyChanged("Raw")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.ValueField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ValueField, value) <> true) Then
                    Me.ValueField = value
                    Me.RaisePropertyChanged("Value")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
