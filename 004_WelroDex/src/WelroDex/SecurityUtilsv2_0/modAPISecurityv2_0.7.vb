' Declares the data containers that the module's security API code uses to carry request state,
' users with their permissions, backup sets, site departments, MFA tokens and per-site API
' credentials. Apart from constructors, none of these classes contain logic. Most classes that
' hold lists create them up front, so callers can add items without checking for Nothing. Classes
' with no constructor leave every field at its type default. ApiRequest, UserSiteAccessChanges,
' PureAPIDetails and PureAPIDetail are not marked Serializable.
#Region "Imports"
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports ObsaTo.Core
Imports System.Security.Cryptography
Imports MFACore = ObsaTo
#End Region

Namespace WelroDex.SecurityUtilsv2_0

Partial Public Module modAPISecurityv2_0

#Region "Classes"
    ''' <summary>
    ''' Gathers one request's inputs, results and status in a single object. It has no constructor,
    ''' so its strings and object fields such as AuthInfo, Users and CoreApi start as Nothing, and
    ''' its Booleans start as False.
    ''' </summary>
    Private Class ApiRequest
        Public HostName As String
        Public ApiKey As String
        Public ApiSecret As String
        Public SessionToken As String
        Public RequestBody As String
        Public ResponseBody As String
        Public ErrorMessage As String
        Public RoutingServer3 As String
        Public PassthroughIp As String
        Public Backups As ObsaTo.Core.BackupCollection
        Public UserEmail As String

        Public AuthInfo As AuthDetails
        Public Users As UserList
        Public BackupSets As BackupList
        Public SitesDepartments As SitesDepartmentList

        ''' <summary>
        ''' ExpiryDate is nullable, so a missing expiry (Nothing) can be told apart from a real
        ''' date. RequestTime below is not nullable and defaults to Date.MinValue.
        ''' </summary>
        Public ExpiryDate As Date?
        Public MfaCode As String
        Public RequestUrl As String
        Public HttpMethod As String

        Public RequestTime As Date
        Public IsAuthenticated As Boolean
        Public ClientAddress As String
        Public IsSuccessful As Boolean


        Public CoreApi As ObsaTo.Core

        Public StatusText As String
        Public DeviceId As String
    End Class

    <Serializable>
    Public Class SitesDepartmentList
        Sub New()
            Items = New List(Of SiteDepartments)
        End Sub
        Public Items As List(Of SiteDepartments)
    End Class

    <Serializable>
    Public Class SiteDepartments
        ''' <summary>
        ''' _id starts as an empty string rather than Nothing, so a new instance can be compared or
        ''' concatenated without a null check.
        ''' </summary>
        Sub New()
            _id = ""
            Departments = New List(Of SiteDepartment)
        End Sub
        Public _id As String
        Public Departments As List(Of SiteDepartment)
    End Class

    <Serializable>
    Public Class SiteDepartment
        Sub New()
            Name = ""
        End Sub
        Public Name As String
    End Class

    <Serializable>
    Public Class UserList
        Sub New()
            Items = New List(Of AuthDetails)
        End Sub
        Public Items As List(Of AuthDetails)
    End Class

    <Serializable>
    Public Class AuthDetails
        ''' <summary>
        ''' The constructor creates LoginSettings and Items and empties the two strings, which
        ''' leaves only the Boolean MFA flags at their default of False.
        ''' </summary>
        Sub New()
            Email = ""
            Username = ""
            LoginSettings = New ObsaTo.Core.LoginSettings
            Items = New List(Of AuthDetails.Item)
        End Sub
        Public Email As String
        Public Username As String
        Public ForceMFA As Boolean
        Public MFAIsSetUp As Boolean
        Public LoginSettings As ObsaTo.Core.LoginSettings
        Public Items As List(Of AuthDetails.Item)
        ''' <summary>
        ''' Permissions is always created by the constructor, so a new Item never holds Nothing
        ''' there. This ForceMFA flag is separate from the outer AuthDetails.ForceMFA.
        ''' </summary>
        <Serializable>
        Public Class Item
            Sub New()
                Name = ""
                Description = ""
                APIKey = ""
                APISecret = ""
                Permissions = New AuthDetails.Permissions
            End Sub
            Public Name As String
            Public IsCentralisedPayrollBureau As Boolean
            Public Permissions As AuthDetails.Permissions
            Public Description As String
            Public APIKey As String
            Public APISecret As String
            Public CrossRosterCheck As Boolean
            Public CrossAvailCheck As Boolean
            Public UserType As UserType
            Public ForceMFA As Boolean
            Public EnableHR As Boolean
            Public EnablePayroll As Boolean
        End Class
        <Serializable>
        Public Class Permissions
            ''' <summary>
            ''' With no departments assigned, Depts is an empty list rather than Nothing.
            ''' </summary>
            Sub New()
                Depts = New List(Of String)
            End Sub
            Public IsAdmin As Boolean
            Public CanCreateAdmins As Boolean
            Public Desktop As enumUserPerm
            Public Depts As List(Of String)
        End Class
    End Class

    <Serializable>
    Public Class BackupList
        Sub New()
            Items = New List(Of BackupDetails)
        End Sub
        Public Items As List(Of BackupDetails)
    End Class

    <Serializable>
    Public Class BackupDetails
        Public BackupSetName As String
    End Class

    ''' <summary>
    ''' MFAToken has no constructor, so Token starts as Nothing and UTCExpiry starts as
    ''' Date.MinValue.
    ''' </summary>
    <Serializable>
    Public Class MFAToken
        Public Token As String
        Public UTCExpiry As Date
    End Class

    Public Class UserSiteAccessChanges
        ''' <summary>
        ''' Both lists start empty, so a caller can add changes directly.
        ''' </summary>
        Sub New()
            ToModify = New List(Of Modification)
            ToRemove = New List(Of String)
        End Sub
        Public ToModify As List(Of Modification)
        Public ToRemove As List(Of String)
        Public ForceMFA As Boolean
        Public Class Modification
            Public Sub New(Site As String, IsAdmin As Boolean, Desktop As enumUserPerm, Depts As List(Of String), CrossRosterCheck As Boolean, CrossAvailCheck As Boolean)
                Me.Site = Site
                Me.IsAdmin = IsAdmin
                Me.Desktop = Desktop
                ' The field initializer on Depts runs before this line, so the caller's list
                ' replaces the initial empty one by reference. Passing Nothing leaves Depts as
                ' Nothing.
                Me.Depts = Depts
                Me.CrossRosterCheck = CrossRosterCheck
                Me.CrossAvailCheck = CrossAvailCheck
            End Sub
            Public Site As String
            Public CrossRosterCheck As Boolean
            Public CrossAvailCheck As Boolean
            Public IsAdmin As Boolean
            Public Desktop As enumUserPerm
            Public Depts As New List(Of String)
        End Class
    End Class

    Private Class PureAPIDetails
        ''' <summary>
        ''' SiteName and Error are not set here, so they stay Nothing and RetVal stays False until a
        ''' caller assigns them.
        ''' </summary>
        Sub New()
            RoutingServer = ""
            Items = New List(Of PureAPIDetail)
            PassthroughIPFromWebServer = ""
        End Sub
        Public PassthroughIPFromWebServer As String
        Public SiteName As String
        Public Items As List(Of PureAPIDetail)
        Public [Error] As String
        Public RetVal As Boolean
        Public RoutingServer As String
    End Class

    ''' <summary>
    ''' PureAPIDetail has no constructor, so all three strings are Nothing until assigned.
    ''' </summary>
    Public Class PureAPIDetail
        Public Site As String
        Public APIKey As String
        Public APISecret As String
    End Class
#End Region

End Module
End Namespace
