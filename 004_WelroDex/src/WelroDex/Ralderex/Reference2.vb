' Data contracts for a find-records reply and one fault type. The reply carries a table name, an
' array of Record objects and an error string, and each Record holds an array of Field values.
' Every class keeps XML members it does not declare in ExtensionData, so they are kept when the
' object is serialized again. Each data-member setter raises PropertyChanged, so listeners see
' every assignment that replaces a value.
Option Strict On
Option Explicit On

Namespace WelroDex.Ralderex
    
    ''' <summary>
    ''' The serializer matches XML by the contract Name and Namespace given here, not by the VB
    ''' class name. Renaming the class is harmless, but changing either attribute value breaks
    ''' matching with the other side.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="FindRecordsResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Models"),  _
     System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class FindRecordsResponse
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds members that the incoming XML had but this contract does not declare, so a
        ''' deserialize-then-serialize round trip keeps them. NonSerialized keeps this bag out of
        ''' the classic formatter's output.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets classic-formatter deserialization succeed when the stream lacks this
        ''' field, leaving it Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TableField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RecordsField() As WelroDex.Ralderex.Record
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorField As String
        
        ''' <summary>
        ''' Browsable(false) hides the bag from property grids. Unlike the data members, its setter
        ''' raises no change event.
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Table() As String
            Get
                Return Me.TableField
            End Get
            Set
                ' The test compares references, not text. Assigning a different string instance
                ' with the same characters still raises PropertyChanged, while assigning Nothing
                ' over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.TableField, value) <> true) Then
                    Me.TableField = value
                    Me.RaisePropertyChanged("Table")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Members without an Order are written first, then the rest by ascending Order, so the
        ''' wire order is Table, Records, Error. Changing these values changes the element order the
        ''' other side must accept.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property Records() As WelroDex.Ralderex.Record()
            Get
                Return Me.RecordsField
            End Get
            Set
                ' Only replacing the whole array raises the event. Changing an element of the
                ' current array in place, as in Records(0) = r, is silent.
                If (Object.ReferenceEquals(Me.RecordsField, value) <> true) Then
                    Me.RecordsField = value
                    Me.RaisePropertyChanged("Records")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets let the VB keyword Error serve as a property name. The event still reports
        ''' it as "Error".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property [Error]() As String
            Get
                Return Me.ErrorField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrorField, value) <> true) Then
                    Me.ErrorField = value
                    Me.RaisePropertyChanged("Error")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every setter funnels through here. The string passed must match the property name,
        ''' because listeners filter on it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the event's implicit backing delegate. Copying it to a local
            ' first means a handler removed on another thread between the test and the call cannot
            ' leave Nothing to invoke.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' One row of a reply: it holds only an array of Field values, under the same contract
    ''' namespace as FindRecordsResponse and with the same reference-based change notification.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="Record", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Models"),  _
     System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class Record
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' This stays Nothing when an incoming Record has no Fields element, so readers must test
        ''' for Nothing as well as for an empty array.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FieldsField() As WelroDex.Ralderex.Field
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Fields() As WelroDex.Ralderex.Field()
            Get
                Return Me.FieldsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.FieldsField, value) <> true) Then
                    Me.FieldsField = value
                    Me.RaisePropertyChanged("Fields")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' A fault detail type with no data members of its own, declared under a different contract
    ''' namespace from the reply types. A receiver learns only which fault type arrived, plus any
    ''' extension data it carried.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="MaximumReturnSizeExceededFault", [Namespace]:="http://schemas.datacontract.org/2004/07/LegacyDataAccessService.Faults"),  _
     System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class MaximumReturnSizeExceededFault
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
        ''' No property of this class raises this event. It is present only to satisfy
        ''' INotifyPropertyChanged, like the matching members of the other two classes.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
