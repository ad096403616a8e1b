' Calls a remote data-access service through WCF. The class derives from ClientBase over the
' ILegacyDataAccessService contract, and its constructors only choose how the endpoint is
' configured. Each operation passes its request object to the base channel and returns that
' channel's response unchanged.
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace WelroDex.Ralderex
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class LegacyDataAccessServiceClient
        Inherits System.ServiceModel.ClientBase(Of WelroDex.Ralderex.ILegacyDataAccessService)
        Implements WelroDex.Ralderex.ILegacyDataAccessService
        
        Public Sub New()
            ' Takes the endpoint for the contract from the application configuration file.
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration endpoint but replaces its address with the given URI
        ''' string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file, because the caller supplies both the binding and the
        ''' address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function LegacyFindRecord(ByVal FindRequest As WelroDex.Ralderex.FindRecordRequest) As WelroDex.Ralderex.FindRecordResponse Implements WelroDex.Ralderex.ILegacyDataAccessService.LegacyFindRecord
            ' Blocks until the service answers, and communication errors or faults reach the
            ' caller.
            Return MyBase.Channel.LegacyFindRecord(FindRequest)
        End Function
        
        Public Function LegacyFindRecords(ByVal FindRequest As WelroDex.Ralderex.FindRecordsRequest) As WelroDex.Ralderex.FindRecordsResponse Implements WelroDex.Ralderex.ILegacyDataAccessService.LegacyFindRecords
            ' Forwards the request the same way as the single-record lookup.
            Return MyBase.Channel.LegacyFindRecords(FindRequest)
        End Function
    End Class
End Namespace
