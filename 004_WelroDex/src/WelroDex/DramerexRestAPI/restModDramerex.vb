Imports ObsaTo.Core

Namespace WelroDex.SportalRestAPI

Module restModSportal

    'Asks for the combined WageLoch details for a site code (pay details, user settings, pay groups, holidays and mappings as requested).
    'The returning object is a restBridaToCombinedResult serialised back across the pipe to us (the site), or Nothing.
    Public Function GetBridaToCombined(SiteCode As String, getGarvidex As Boolean, getPaydetails As Boolean, getusersettings As Boolean, getpaygroups As Boolean, getpubhols As Boolean, getlochols As Boolean, getMappings As Boolean) As restBridaToCombinedResult
        Dim ResObj As Object

        ' Any reply that is not a restBridaToCombinedResult, including an error object, comes
        ' back as Nothing, so callers cannot tell a failed call from a missing result.
        ResObj = RemoteRequests.RequestHelper.ExecuteRestCommand(New restCommand(restCMDType.GetBridaToCombined, JSON_Serialise(New restBridaToCombinedRequest(SiteCode, getGarvidex, getPaydetails, getusersettings, getpaygroups, getpubhols, getlochols, getMappings))), "", "", 120)
        If TypeOf (ResObj) Is restBridaToCombinedResult Then
            Return ResObj
        Else
            Return Nothing
        End If

    End Function

    'Gets the staff list for a site.
    Public Function GetStaffList(ForSitecode As String, ByRef retStaff As StaffList) As Boolean
        Dim CmdRes As Object
        CmdRes = RemoteRequests.RequestHelper.ExecuteRestCommand(New restCommand(restCMDType.GetStaffList, ForSitecode), "", "", 120)
        ' Any other reply sets retStaff to Nothing and returns False.
        If TypeOf (CmdRes) Is StaffList Then
            retStaff = CmdRes
            Return True
        End If
        retStaff = Nothing
        Return False
    End Function

    'Asks Dramerex to add, update or disable the staff of this site. ResStr receives the reply text.
    Public Function Send_UpdateStaffForSportal(ForSiteCode As String, ByRef ResStr As String) As Boolean
        Dim CmdRes As Object
        CmdRes = RemoteRequests.RequestHelper.ExecuteRestCommand(New restCommand(restCMDType.SportalStaffUpdate, ForSiteCode), "", "", 120)
        ' A string reply is stored in ResStr and the function still returns True. A Boolean reply
        ' is returned as is, and ResStr is left unchanged.
        If TypeOf (CmdRes) Is String Then
            ResStr = CmdRes
        ElseIf TypeOf CmdRes Is Boolean Then
            Return CmdRes
        Else
            ' Other replies are read late bound through SendState and TopStatusText, which needs
            ' Option Strict Off. Only HttpStatusCode.OK counts as success.
            If CmdRes.SendState = Net.HttpStatusCode.OK Then
                ResStr = CStr(CmdRes.TopStatusText)
                Return True
            Else
                ResStr = CStr(CmdRes.TopStatusText)
                Return False
            End If
        End If

        Return True
    End Function


    'Sends the details of one staff member of this site to Dramerex. ResStr receives the reply text.
    Public Function Send_UpdateIndividualStaffForSportal(ForSiteCode As String, StaffItem As StaffListItem, ByRef ResStr As String) As Boolean
        Dim CmdRes As Object

        ' The site code and the serialised staff item are joined into one command parameter, with
        ' the text of message 33444 between them.
        CmdRes = RemoteRequests.RequestHelper.ExecuteRestCommand(New restCommand(restCMDType.SportalIndividualStaffUpdate, ForSiteCode & StringResources2.StringTable.GetMessageText(33444) & JSONSerialise(StaffItem)), "", "", 120)

        If TypeOf CmdRes Is String Then
            ResStr = CmdRes
        ElseIf TypeOf CmdRes Is Boolean Then
            Return CmdRes
        Else
            If CmdRes.SendState = Net.HttpStatusCode.OK Then
                ResStr = CStr(CmdRes.TopStatusText)
                Return True
            Else
                ResStr = CStr(CmdRes.TopStatusText)
                Return False
            End If
        End If

        Return True
    End Function


    Public Function Get_SportalTable(SqlT As String) As DataTable
        Dim CmdRes As Object
        CmdRes = RemoteRequests.RequestHelper.ExecuteRestCommand(New restCommand(restCMDType.SqlDatatable, SqlT), "", "", 120)
        If TypeOf CmdRes Is DataTable Then
            Return CmdRes
        End If
        Return Nothing

    End Function

    'Runs a SQL command at Dramerex, trying up to 5 times while the reply is neither a string nor a Boolean.
    Public Function Run_SportalSqlCmd(SqlT As String) As String
        Dim CmdObj As restCommand
        Dim CmdRes As Object
        Dim ResStr As String
        CmdObj = New restCommand(restCMDType.SqlCommand, SqlT)

        Dim ErrCount As Integer = 0
        Do
            CmdRes = RemoteRequests.RequestHelper.ExecuteRestCommand(CmdObj, "", "", 120)
            ' Only a string or a Boolean ends the retries early. A Boolean comes back as the text
            ' "True" or "False".
            If TypeOf CmdRes Is String Then Return CStr(CmdRes)
            If TypeOf CmdRes Is Boolean Then Return CStr(CmdRes)
            ' This allows at most 5 attempts in total, with no delay between them.
            ErrCount += 1
        Loop While ErrCount < 5

        ' After five misses the last reply's ToString is returned, or "" if it was Nothing. No
        ' exception is raised.
        If CmdRes IsNot Nothing Then
            ResStr = CmdRes.ToString
        Else
            ResStr = ""
        End If
        CmdRes = ResStr
        Return CStr(CmdRes)

    End Function

End Module
End Namespace
