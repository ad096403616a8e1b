' Defines three serializable fault contracts in the data contract namespaces a remote service
' uses, so that fault details can be read back into typed objects. Each class keeps any
' unrecognised incoming XML in ExtensionData through IExtensibleDataObject, so it survives a round
' trip. Each class also raises INotifyPropertyChanged events through its own RaisePropertyChanged
' helper. Only LegacyDatabaseFault carries data members (three optional strings whose setters
' notify on change). The other two classes carry only extension data, so their type alone
' identifies the fault.
Option Strict On
Option Explicit On


Namespace WelroDex.Ralderex
    
    ''' <summary>
    ''' The DataContract Name and Namespace must match the sender's contract exactly, or the
    ''' serializer will not map the incoming fault detail to this class.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MissingSubkeyFieldFault", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Faults"),  _
     System.SerializableAttribute()>  _
    Public Class MissingSubkeyFieldFault
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension data out of binary [Serializable] streams. The data
        ''' contract serializer fills it through the ExtensionData property instead.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Browsable(false) hides this from property grids. The setter does not raise
        ''' PropertyChanged.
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
        ''' PropertyChangedEvent is the hidden delegate field Visual Basic declares for the
        ''' PropertyChanged event.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate to a local first means a handler removed on another thread
            ' between the check and the call cannot leave a null to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' The delegate is Nothing while no handler is attached, so the call is skipped.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Unlike the other two faults, this contract lives in a different data contract namespace and
    ''' carries its details as three string members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="LegacyDatabaseFault", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyInteropUtilities"),  _
     System.SerializableAttribute()>  _
    Public Class LegacyDatabaseFault
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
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
        ''' OptionalField lets binary deserialization of a stream that lacks this field succeed. The
        ''' field is then left as Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorMessageField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FieldNameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ObjectTypeField As String
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrorMessage() As String
            Get
                Return Me.ErrorMessageField
            End Get
            Set
                ' The comparison is by reference, not by string value. Assigning an equal but
                ' separate string instance still stores it and raises PropertyChanged, while
                ' reassigning the same instance, or Nothing over Nothing, does nothing.
                If (Object.ReferenceEquals(Me.ErrorMessageField, value) <> true) Then
                    Me.ErrorMessageField = value
                    ' The event fires after the field is updated, so handlers that read
                    ' ErrorMessage see the new value.
                    Me.RaisePropertyChanged("ErrorMessage")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FieldName() As String
            Get
                Return Me.FieldNameField
            End Get
            Set
                ' The same reference check applies here. For example, setting FieldName from
                ' Nothing to a new string raises one notification named "FieldName".
                If (Object.ReferenceEquals(Me.FieldNameField, value) <> true) Then
                    Me.FieldNameField = value
                    Me.RaisePropertyChanged("FieldName")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ObjectType() As String
            Get
                Return Me.ObjectTypeField
            End Get
            Set
                ' The notification name passed below must match the property name exactly, because
                ' binding clients look properties up by that string.
                If (Object.ReferenceEquals(Me.ObjectTypeField, value) <> true) Then
                    Me.ObjectTypeField = value
                    Me.RaisePropertyChanged("ObjectType")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' This fault has the same shape as MissingSubkeyFieldFault and shares its namespace. Only the
    ''' contract Name distinguishes the two on the wire.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="UnknownTableFault", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Faults"),  _
     System.SerializableAttribute()>  _
    Public Class UnknownTableFault
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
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
        ''' The helper is Protected, so derived classes can raise PropertyChanged for properties
        ''' they add.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
