Namespace WelroDex.SportalRestAPI
Module restModSportal_SQLDBUpdates_From_Classes

    ''' <summary>
    ''' This wraps one object action for the DramerexObjectFromSQL command. It holds the action, the
    ''' object type, and the object's JSON after StringToFromB64. DBAction defaults to Edit.
    ''' </summary>
    <Serializable>
    Public Class SportalDBObjectActions
        Public DBAction As eDBActions = eDBActions.Edit
        Public WhichObject As eSportalObjectTypes
        Public JSONofObject As String = ""

        Public Sub New()
        End Sub
        Public Sub New(Action As eDBActions, ForObject As eSportalObjectTypes, JSON As String)
            DBAction = Action
            WhichObject = ForObject
            JSONofObject = JSON
        End Sub
    End Class
    Public Enum eDBActions
        Read = 0
        Edit = 1
        Delete = 2
    End Enum

    Public Enum eSportalObjectTypes
        SiteStaffLink = 0
    End Enum

    'This function is used by the SQLDB sync class.  It will write a JSON string of a cls_v2_SiteStaffLink object to the customers (on prem) DB Datasync object SiteStaffLink matching the LinkedSiteCode and StaffCode
    Public Function WriteSiteStaffLink(SiteStaffLinkObject As cls_v2_SiteStaffLink)
        Dim DBUtils As Utils = New Utils
        If SiteStaffLinkObject Is Nothing Then
            Return False
        End If
        If SiteStaffLinkObject.LinkedSiteCode = "" Then
            Throw New Exception(StringResources2.StringTable.GetMessageText(114462))
        End If
        If SiteStaffLinkObject.StaffCodeForSite = "" Then
            Throw New Exception(StringResources2.StringTable.GetMessageText(114462))
        End If

        ' The JSON goes through StringToFromB64 with the text of message 30740. ReadSiteStaffLink
        ' does the same, so both must change together.
        Dim WriteSiteStaffLinkJSONObj As String = DBUtils.StringToFromB64(JSON_Serialise(SiteStaffLinkObject), StringResources2.StringTable.GetMessageText(30740))
        Dim JSONRequest As String = JSON_Serialise(New SportalDBObjectActions(eDBActions.Edit, eSportalObjectTypes.SiteStaffLink, WriteSiteStaffLinkJSONObj))

        Dim CmdObj As restCommand = New restCommand(restCMDType.SportalObjectFromSQL, JSONRequest)
        Dim Result As Object

        Try
            'Send request upto the cloud via the comms pipe
            Result = RemoteRequests.RequestHelper.ExecuteRestCommand(CmdObj, "", "", 120)
        Catch ex As Exception
            Result = Nothing
        End Try

        Return Result
    End Function


    'This function is used by the SQLDB sync class.  It will Read a JSON string of a cls_v2_SiteStaffLink object from the customers (on prem) DB Datasync object SiteStaffLink matching the LinkedSiteCode and StaffCode
    Public Function ReadSiteStaffLink(ForSiteCode As String, ForstaffCode As String) As cls_v2_SiteStaffLink
        ' Only the two codes are set before sending. The other fields keep these constructor
        ' values.
        Dim SiteStaffLinkObject As cls_v2_SiteStaffLink = New cls_v2_SiteStaffLink(Nothing, "", "", False)

        Dim ReadSiteStaffLinkJSONObj As String
        Dim DramerexDBObjectActcls As SportalDBObjectActions

        Dim DBUtils As Utils = New Utils
        SiteStaffLinkObject.LinkedSiteCode = ForSiteCode
        SiteStaffLinkObject.StaffCodeForSite = ForstaffCode
        ReadSiteStaffLinkJSONObj = DBUtils.StringToFromB64(JSON_Serialise(SiteStaffLinkObject), StringResources2.StringTable.GetMessageText(30740))

        DramerexDBObjectActcls = New SportalDBObjectActions(eDBActions.Read, eSportalObjectTypes.SiteStaffLink, ReadSiteStaffLinkJSONObj)
        Dim JSONRequest As String = JSON_Serialise(DramerexDBObjectActcls)

        'Create a new restcommand for DramerexFromSql
        Dim CmdObj As restCommand = New restCommand(restCMDType.SportalObjectFromSQL, JSONRequest)

        ' The reply is cast implicitly to cls_v2_SiteStaffLink. A reply of another type throws
        ' here and is caught, so any failure returns Nothing.
        Try
            'Send request upto the cloud via the comms pipe
            SiteStaffLinkObject = RemoteRequests.RequestHelper.ExecuteRestCommand(CmdObj, "", "", 120)
        Catch ex As Exception
            SiteStaffLinkObject = Nothing
        End Try

        'return the updated object
        Return SiteStaffLinkObject
    End Function


End Module
End Namespace
