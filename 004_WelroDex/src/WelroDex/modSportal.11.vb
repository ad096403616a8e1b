Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session
Imports WelroDex.clsSportalAPI
Imports System.Data.SqlClient
Imports WelroDex.Cloud.Data.Sql
Imports WelroDex.clsBridatoWebAPI
Imports WelroDex.clsBridaToServerResponse
Imports WelroDex.clsBridaToServerResponses

Namespace WelroDex
Partial Public Module modSportal

    '=====================================================================================================================
    ' the sportal will then send back a list of ID's when it has updated its database
    '=====================================================================================================================

    '=====================================================================================================================
    '=====================================================================================================================


#Region "===========================   SEND DATA TO SPORTAL  ==========================================================================================================="

    Public Function Send_AccrualCodesToSportal(ParentForm As Form, ByVal SiteCode As String, ByVal DisableChangesToDataOnServer As Boolean) As Boolean
        '===================================================================================================================================================
        ' this will:
        ' send the definitions of all Accrual codes in bridato to the sportal so that the leave types can be synched
        '  any Accrual codes that are on the sportal but are no longer in bridato are sent back as not active and not bookable
        '===================================================================================================================================================
        Dim AccrualCodes As SortedList(Of String, clsSportalLeavecodes)  ' Leave/Accrual Code as key with leave definition as data
        Dim SportalAccrualCodes As SortedList(Of String, clsSportalLeavecodes) ' Leave/Accrual Code as key with leave definition as data
        Dim WLAccrualCodeName As String
        Dim SportalAccrualCodeIndex As Integer

        ' When changes are disabled and not overridden, nothing is read or sent and True comes
        ' back, so callers treat a skipped sync as a success.
        If DisableChangesToDataOnServer And Not OverrideDisableChangesToDataOnServer Then
            Send_AccrualCodesToSportal = True
            Exit Function
        End If
        AccrualCodes = New SortedList(Of String, clsSportalLeavecodes) ' Get List as normal code

        AccrualCodes = clsSportalLeavecodes.GetAccrualCodesFromBridaTo(SiteCode)  ' gets a list of the Accrual in bridato and puts them into a list of clsLeavecodes

        SportalAccrualCodes = clsSportalLeavecodes.GetLeaveOrAccrualCodesFromSportal(SiteCode, "Accrual")  ' gets a list of the Accrual codes from sportal and puts them into a list of clsLeavecodes

        ' ----------------------------------------------------------------------------------------------------------------------------------------
        ' send all the Accrual codes we have in bridato
        If Not Send_LeaveOrAccrualCodesToSportal(ParentForm, AccrualCodes, modSession.DisableChangesToDataOnServer) Then
            Send_AccrualCodesToSportal = False
            Exit Function
        End If
        ' ----------------------------------------------------------------------------------------------------------------------------------------

        If SportalAccrualCodes.Keys.Count > 0 Then ' We have sportal records
            ' go through each of the Accrual codes in bridato in turn and take them off the sportal list, so only the ones that are not in bridato are left
            For Each WLAccrualCodeName In AccrualCodes.Keys
                ' Each code is matched by key only. Removing every match from the sportal list
                ' leaves only the codes that exist on the sportal but no longer exist in bridato.
                SportalAccrualCodeIndex = SportalAccrualCodes.Keys.IndexOf(WLAccrualCodeName) ' if this Accrual Code is not on sportal, this will return a -1
                If SportalAccrualCodeIndex >= 0 Then
                    SportalAccrualCodes.RemoveAt(SportalAccrualCodeIndex)
                End If
            Next

            ' ------------------------------------------------------------------------
            ' WARNING
            ' the codes left are no longer in bridato, so we set them as NOT ACTIVE and NOT BOOKABLE on the sportal
            For Each Accrual As clsSportalLeavecodes In SportalAccrualCodes.Values
                ' These flags are set as the text "False", not as Boolean values.
                Accrual.LeaveCodeActive = "False"
                Accrual.IsBookable = "False"
            Next
            '------------------------------------------------------------------------

            If SportalAccrualCodes.Count > 0 Then
                ' Only the sportal-only codes are re-sent, now marked inactive. Codes that still
                ' exist in bridato were already sent above.
                Send_LeaveOrAccrualCodesToSportal(ParentForm, SportalAccrualCodes, modSession.DisableChangesToDataOnServer)
            End If
        End If

        ' The overall result comes from RunBatchCommands, which runs after both sends have queued
        ' their batch IDs.
        Send_AccrualCodesToSportal = RunBatchCommands()

    End Function

    ''' <summary>
    ''' Send the roles linked with accruals to sportal
    ''' </summary>
    ''' <param name="SiteCode"></param>
    ''' <param name="Depts"></param>
    ''' <returns></returns>
    Public Function Send_LinkedRolesToSportal(ByVal SiteCode As String, ByVal Depts As clDepartments) As Boolean

        Dim util As New Utils
        Dim LinkedRoleDefs As clUnSortedList(Of String, List(Of String))
        ' key = department name - data = list of the roles linked to that department
        Dim SQLBatchStart As String
        Dim SQLCmds As String
        Dim SQLValueTemplate As String
        Dim SQLValues As List(Of String)
        Dim SQLBatch As String
        Dim SQLCmd As String
        Dim RoleListVal As String
        Dim HRString As String
        Dim DupLink As Long
        Dim RoleIndex As Integer
        Dim ValueIndex As Integer

        Try
            LinkedRoleDefs = New clUnSortedList(Of String, List(Of String))
            For Each department As clGarviDexSettings.clDepartment In Depts.Items
                If Not department.LinkedRoles Is Nothing Then
                    If department.LinkedRoles.Count > 0 Then
                        ' The first department with a given name wins. Later departments with the
                        ' same name are skipped, and their roles are not sent. Departments with no
                        ' role list or an empty one are also left out.
                        If Not LinkedRoleDefs.ContainsKey(department.Name) Then
                            LinkedRoleDefs.Add(department.Name, department.LinkedRoles)
                        End If
                    End If
                End If
            Next

            SQLBatchStart = CStr(LookupString(78340))
            SQLBatchStart &= StringTable.StringTable.GetMessageText(78404)
            SQLCmds = StringTable.StringTable.GetMessageText(78462)
            SQLCmds &= CStr(LookupString(78528))
            SQLCmds &= CStr(LookupString(78558))
            SQLCmds &= CStr(LookupString(78590))
            SQLCmds &= CStr(LookupString(78610))
            SQLCmds &= CStr(LookupString(78644))
            SQLCmds &= StringTable.StringTable.GetMessageText(78680)
            SQLCmds &= CStr(LookupString(78712))
            SQLValueTemplate = CStr(LookupString(78748))
            SQLValues = New List(Of String)

            ' One value row is built for each department and role pair. For example, two
            ' departments with 3 and 2 roles give 5 rows.
            For DupLink = 0 To LinkedRoleDefs.Count() - 1
                HRString = LinkedRoleDefs.Keys(CInt(DupLink))
                For RoleIndex = 0 To LinkedRoleDefs(HRString).Count - 1
                    SQLCmd = SQLValueTemplate
                    RoleListVal = LinkedRoleDefs(HRString)(RoleIndex)
                    ' Department and role text is escaped and then quoted before it replaces the
                    ' placeholder in the row template.
                    SQLCmd = SQLCmd.Replace(CStr(LookupString(78858)), util.Squote(util.EscapeSql(HRString)))
                    SQLCmd = SQLCmd.Replace(CStr(LookupString(78884)), util.Squote(util.EscapeSql(RoleListVal)))
                    SQLValues.Add(SQLCmd)
                Next
            Next

            SQLBatch = SQLBatchStart
            ' With no linked roles, only the batch start is sent, with its placeholders filled in.
            If LinkedRoleDefs.Count() > 0 Then
                SQLBatch &= SQLCmds
                For ValueIndex = 0 To SQLValues.Count - 1
                    ' This prefix goes in once, before the first row only.
                    If ValueIndex = 0 Then
                        SQLBatch &= StringTable.StringTable.GetMessageText(78898)
                    End If
                    SQLBatch &= SQLValues(ValueIndex)
                    ' A separator goes between rows but not after the last one. For example, 3
                    ' rows get 2 separators.
                    If ValueIndex >= 0 AndAlso ValueIndex < SQLValues.Count - 1 Then
                        SQLBatch &= CStr(LookupString(16830))
                    End If
                    SQLBatch &= CStr(LookupString(12150))
                Next
            End If

            ' Site, user and time placeholders are replaced across the whole assembled batch, so
            ' they apply in the start, the commands and every row.
            SQLBatch = SQLBatch.Replace(CStr(LookupString(44198)), util.Squote(util.EscapeSql(SiteCode)))
            SQLBatch = SQLBatch.Replace(CStr(LookupString(78918)), util.Squote(util.EscapeSql(CStr(GetUserName3(_comodFiles.Access)))))
            ' The timestamp text uses the format held in the string table.
            SQLBatch = SQLBatch.Replace(CStr(LookupString(78932)), util.Squote(Now.ToString(StringTable.StringTable.GetMessageText(16910))))
            Call Run_SportalSqlCmd(SQLBatch)

        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Send Roles And Corresponding Linked Leave and Accrual Codes To Sportal
    ''' </summary>
    ''' <param name="ParentForm"></param>
    ''' <param name="SiteCode"></param>
    ''' <param name="DisableChangesToDataOnServer"></param>
    ''' <returns></returns>
    Public Function Send_LeaveRolesToSportal(ParentForm As Form, ByVal SiteCode As String, ByVal DisableChangesToDataOnServer As Boolean) As Boolean
        '-------------------------------------------------------------------------------------------------------------------------------------------------------------
        ' this will:
        ' send the definitions of all leave roles in bridato to the sportal so that the leave roles can be synched
        '  any leave roles that are on the sportal but are no longer in bridato are sent back as not bookable and not active
        '-------------------------------------------------------------------------------------------------------------------------------------------------------------

        Dim LeaveRoles As SortedList(Of String, clsSportalLeavecodes)  ' Leave role as key with leave definition as data
        Dim SportalLeaveRoles As SortedList(Of String, clsSportalLeavecodes) ' Leave role as key with leave role definition as data
        Dim WLLeaveRoleAccrualCodeLink As String
        Dim SportalLeaveRoleIndex As Integer

        If DisableChangesToDataOnServer And Not OverrideDisableChangesToDataOnServer Then
            Send_LeaveRolesToSportal = True
            Exit Function
        End If

        ' get a list of the leave roles  codes in bridato  (Sorted by name) and 
        ' get a list of all the leave roles codes for that site that are in sportal, also sorted by name 
        LeaveRoles = New SortedList(Of String, clsSportalLeavecodes)
        LeaveRoles = clsSportalLeavecodes.GetLeaveRolesFromBridaTo(SiteCode)  ' gets a list of the leaverole in bridato and puts them into a list of clsLeavecodes
        ' Leave roles are fetched from the sportal under "Legacy", while accrual codes use
        ' "Accrual".
        SportalLeaveRoles = clsSportalLeavecodes.GetLeaveOrAccrualCodesFromSportal(SiteCode, "Legacy")  ' gets a list of the leaverole codes from sportal and puts them into a list of clsLeavecodes

        ' ----------------------------------------------------------------------------------------------------------------------------------------
        ' upload all the leave roles we have in bridato
        If Not Send_LeaveOrAccrualCodesToSportal(ParentForm, LeaveRoles, modSession.DisableChangesToDataOnServer) Then
            Send_LeaveRolesToSportal = False
            Exit Function
        End If
        ' ----------------------------------------------------------------------------------------------------------------------------------------

        If SportalLeaveRoles.Keys.Count > 0 Then ' We have sportal records
            ' go through each of the leave role codes in bridato in turn and take them off the sportal list, so only the ones that are not in bridato are left
            For Each WLLeaveRoleAccrualCodeLink In LeaveRoles.Keys
                ' As with accrual codes, only roles missing from bridato stay in this list after
                ' the loop.
                SportalLeaveRoleIndex = SportalLeaveRoles.Keys.IndexOf(WLLeaveRoleAccrualCodeLink) ' if this leave role is not on sportal, this will return a -1
                If SportalLeaveRoleIndex >= 0 Then
                    SportalLeaveRoles.RemoveAt(SportalLeaveRoleIndex)
                End If
            Next

            ' ------------------------------------------------------------------------
            ' WARNING
            ' the roles left are no longer in bridato, so we set them as NOT BOOKABLE and NOT ACTIVE on the sportal
            For Each LeaveType As clsSportalLeavecodes In SportalLeaveRoles.Values
                ' Both flags are cleared so that the role can neither be booked nor shown as
                ' active.
                LeaveType.IsBookable = "False"
                LeaveType.LeaveCodeActive = "False"
            Next
            '------------------------------------------------------------------------

            If SportalLeaveRoles.Count > 0 Then
                Send_LeaveOrAccrualCodesToSportal(ParentForm, SportalLeaveRoles, modSession.DisableChangesToDataOnServer)
            End If
        End If

        ' The result of this function comes from ProcessBatchCommands after the queued sends.
        Send_LeaveRolesToSportal = ProcessBatchCommands()

    End Function

    Public Function Send_LeaveOrAccrualCodesToSportal(ParentForm As Form, ByVal AccrualOrRoleList As SortedList(Of String, clsSportalLeavecodes),
            ByVal DisableChangesToDataOnServer As Boolean) As Boolean
        Dim sportalAPI As clsSportalAPI
        Dim DataIsBeingBatchedOnSportal As Boolean
        Dim ReturnedResults As Object

        If DisableChangesToDataOnServer And Not OverrideDisableChangesToDataOnServer Then
            Return True
        End If
        ' The timeout is 10 * 60 * 1000 = 600,000, which is ten minutes if it is counted in
        ' milliseconds.
        sportalAPI = New clsSportalAPI(WhichSportalServer, GenerateLoggedMessages:=True, ConnectionTimeOut:=10 * 60 * 1000)
        ' Batching is always on here, so every update is queued on the sportal rather than applied
        ' on its own.
        DataIsBeingBatchedOnSportal = True
        ReturnedResults = ""

        'Returns a list of the ID's that sportal has updated the database with
        For Each LeaveType As clsSportalLeavecodes In AccrualOrRoleList.Values
            ReturnedResults = sportalAPI.UpdateLeaveCodesOnSportal(ParentForm, LeaveType, DataIsBeingBatchedOnSportal)
            If DataIsBeingBatchedOnSportal Then
                ' Only String results are queued as batch IDs; any other result type is dropped.
                ' EndPointBatchList is declared without New in this module, so it must already be
                ' created before this runs.
                If ReturnedResults.GetType.Name = "String" Then
                    EndPointBatchList.Add(ReturnedResults)
                End If
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Update Leave Request Status
    ''' </summary>
    ''' <param name="ParentForm"></param>
    ''' <param name="ReqId"></param>
    ''' <param name="NewStatus"></param>
    ''' <param name="Comments"></param>
    ''' <param name="ApprovalComments"></param>
    ''' <param name="BatchThis"></param>
    ''' <param name="DisableChangesToDataOnServer"></param>
    ''' <returns></returns>
    Public Function Send_UpdateLeaveRequestStatus(ParentForm As Form, ReqId As Integer, ByVal NewStatus As String, ByVal Comments As String, ByVal ApprovalComments As String,
            ByVal BatchThis As Boolean, ByVal DisableChangesToDataOnServer As Boolean) As Boolean
        Dim util As New Utils
        Dim ReturnedResults As Object

        If DisableChangesToDataOnServer And Not OverrideDisableChangesToDataOnServer Then
            Return True
        End If
        ' A request ID of 0 is treated as nothing to send and reports success.
        If ReqId = 0 Then
            Return True
            ' just a belt and braces check - should never happen
        End If
        ' The request ID is sent as text, and the current user name is passed with the decision.
        ReturnedResults = ExecuteLeaveRequestAction(New clsSportalAPI(GetSportalServer(), GenerateLoggedMessages:=True, ConnectionTimeOut:=10 * 60 * 1000), ParentForm, CStr(ReqId), GetUserName3(_comodFiles.Access), NewStatus, Comments, ApprovalComments, BatchThis)
        If BatchThis Then
            ' A batched call that returns a String has its ID queued and reports success at once.
            If ReturnedResults.GetType.Name = "String" Then
                EndPointBatchList.Add(ReturnedResults)
                Return True
            End If
        End If

        ' Every other result goes through CBool. A result that cannot convert to Boolean, such as
        ' a non-numeric string from a non-batched call, raises an exception here.
        Return CBool(ReturnedResults)

    End Function

#End Region

End Module
End Namespace
