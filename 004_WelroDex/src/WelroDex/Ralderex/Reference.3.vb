' Defines the data contracts exchanged with a records service: a fault payload and a request
' describing a keyed record search. Both classes are marked for the data contract serializer, and
' each keeps unrecognised incoming members in ExtensionData so that they survive a round trip.
' Each property setter stores the new value only when it differs from the current one, and only
' then raises PropertyChanged with the property's name. Data flows from the caller setting
' properties, through serialization in declared member order, to the service.
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace WelroDex.Ralderex
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="InvalidIntegerNumberConversionFault", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Faults"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class InvalidIntegerNumberConversionFault
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this field out of binary serialization; the data contract serializer
        ''' reaches the same object through the IExtensibleDataObject property instead.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Browsable(false) hides the round-trip store from property grids and designers.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raises the event with the given name; in Visual Basic, RaiseEvent does nothing when no
        ''' handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="FindRecordsRequest", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Models"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class FindRecordsRequest
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization accept streams lacking this field, which is
        ''' then left at its default (Nothing for references, 0 for KeyNumber).
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TableField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KeyNumberField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BeginKeyFieldsField() As Field
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EndKeyFieldsField() As Field
        
        ''' <summary>
        ''' Nullable, so a request that never sets a count carries Nothing, which stays distinct
        ''' from an explicit 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MaximumCountField As System.Nullable(Of Integer)
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Having no Order, Table is written before the ordered members, so the wire order is
        ''' Table, KeyNumber, BeginKeyFields, EndKeyFields, MaximumCount.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Table() As String
            Get
                Return Me.TableField
            End Get
            Set
                ' Strings are compared by reference, so assigning an equal-content but separate
                ' string instance still counts as a change and raises the event.
                If (Object.ReferenceEquals(Me.TableField, value) <> true) Then
                    Me.TableField = value
                    Me.RaisePropertyChanged("Table")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property KeyNumber() As Integer
            Get
                Return Me.KeyNumberField
            End Get
            Set
                ' Integer comparison is by value: setting 5 twice raises the event only on the
                ' first assignment.
                If (Me.KeyNumberField.Equals(value) <> true) Then
                    Me.KeyNumberField = value
                    Me.RaisePropertyChanged("KeyNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property BeginKeyFields() As Field()
            Get
                Return Me.BeginKeyFieldsField
            End Get
            Set
                ' Arrays are compared by reference. Changing elements in place raises no event,
                ' while assigning a new array with identical contents does.
                If (Object.ReferenceEquals(Me.BeginKeyFieldsField, value) <> true) Then
                    Me.BeginKeyFieldsField = value
                    Me.RaisePropertyChanged("BeginKeyFields")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property EndKeyFields() As Field()
            Get
                Return Me.EndKeyFieldsField
            End Get
            Set
                ' Same reference rule as BeginKeyFields; the two arrays are stored independently,
                ' with no check tying their lengths together.
                If (Object.ReferenceEquals(Me.EndKeyFieldsField, value) <> true) Then
                    Me.EndKeyFieldsField = value
                    Me.RaisePropertyChanged("EndKeyFields")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property MaximumCount() As System.Nullable(Of Integer)
            Get
                Return Me.MaximumCountField
            End Get
            Set
                ' Nullable Equals treats Nothing as equal to Nothing, so clearing an already empty
                ' count raises nothing. Going from 0 to Nothing is a change and notifies.
                If (Me.MaximumCountField.Equals(value) <> true) Then
                    Me.MaximumCountField = value
                    Me.RaisePropertyChanged("MaximumCount")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Shared by every property setter above; listeners receive the property name as passed to
        ''' RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
