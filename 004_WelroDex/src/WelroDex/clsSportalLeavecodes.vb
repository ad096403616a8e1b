' Holds one leave or accrual code per pay group and builds keyed sets of these codes from two
' sources. One source is the rows of the portal's LeaveCode table, queried through clsSportalAPI;
' the other is the roles, columns and accruals of the pay group in force now. Every builder
' returns a SortedList keyed "PayGroup|Code" and keeps only the first entry for a repeated key, so
' all sets share one key form. Entries built from local data carry LeaveCodesID -1 and Yes/No text
' flags set in code.
Imports System.Web.Script.Serialization
Imports System.Web
Namespace WelroDex
<Serializable> Public Class clsSportalLeavecodes
    ''' <summary>
    ''' This is the portal row id for codes read from the portal, and -1 for codes built locally.
    ''' </summary>
    Public LeaveCodesID As Int32
    Public SiteCode As String
    Public PayGroup As String
    Public LeaveCode As String
    Public CodeType As String
    Public LeaveCodeActive As String
    Public IsBookable As String
    Public ExcludeFromLeaveCap As String
    Public AutoApprovalBookingonWeekend As String
    Public AutoApprovalBookingonPubHol As String
    Public isViewable As String
    ''' <summary>
    ''' Holds the change time as text; local entries, and portal rows with a null value, take the
    ''' current time.
    ''' </summary>
    Public WhenChanged As String

    Public Shared Function GetLeaveOrAccrualCodesFromSportal(SiteCode As String, CodeType As String) As SortedList(Of String, clsSportalLeavecodes)
        Dim apiSportal As New clsSportalAPI(WhichSportalServer, True, 600000)
        Dim u As New Utils
        Dim _PubHols = PubHols
        Dim SportalLeaveCodes As DataTable
        Dim qsql As String = ""
        Dim DictListOfLeaveCodes As New SortedList(Of String, clsSportalLeavecodes)
        qsql = "SELECT *"
        qsql &= " FROM LeaveCode"
        ' Both values are quoted by u.Squote before being joined into the SQL text.
        qsql &= " WHERE CodeType = " & u.Squote(CodeType)
        qsql &= " AND SiteCode = " & u.Squote(SiteCode)
        Dim Response As Object = apiSportal.RunAPIQuery(qsql, clsSportalAPI_Base.eApiCallType.SQLQuery, clsSportalAPI_Base.eReturnAs.VbDatatable, 2)
        ' Only a DataTable result is read; any other returned object leaves the list empty.
        If TypeOf Response Is DataTable Then
            SportalLeaveCodes = Response
            For Each rw As DataRow In SportalLeaveCodes.Rows
                Dim tmpLeaveCodeInfo As New clsSportalLeavecodes
                tmpLeaveCodeInfo.CodeType = rw("CodeType")
                ' Values go straight into String fields, so a DBNull in any column other than
                ' WhenChanged raises a cast error rather than being skipped.
                tmpLeaveCodeInfo.IsBookable = rw(IsBookableFN)
                tmpLeaveCodeInfo.isViewable = rw("viewable")
                tmpLeaveCodeInfo.LeaveCode = rw("LeaveCode")
                tmpLeaveCodeInfo.LeaveCodeActive = rw("LeaveCodeActive")
                tmpLeaveCodeInfo.LeaveCodesID = rw("LeaveCodesID")
                tmpLeaveCodeInfo.PayGroup = rw("PayGroup")
                tmpLeaveCodeInfo.SiteCode = rw("SiteCode")
                tmpLeaveCodeInfo.ExcludeFromLeaveCap = rw(ExcludeFromLeaveCapFN)
                tmpLeaveCodeInfo.AutoApprovalBookingonWeekend = rw(AutoApprovalBookingonWeekendFN)
                tmpLeaveCodeInfo.AutoApprovalBookingonPubHol = rw(AutoApprovalBookingonPubHolFN)
                tmpLeaveCodeInfo.WhenChanged = If(Not IsDBNull(rw("WhenChanged")), rw("WhenChanged"), Now)
                ' For example, pay group "Staff" with code "AL" gives key "Staff|AL"; a later row
                ' with the same key is dropped.
                Dim k As String = tmpLeaveCodeInfo.PayGroup & "|" & tmpLeaveCodeInfo.LeaveCode
                If Not DictListOfLeaveCodes.Keys.Contains(k) Then
                    DictListOfLeaveCodes.Add(k, tmpLeaveCodeInfo)
                End If
            Next
        Else
            SportalLeaveCodes = Nothing
        End If
        Return DictListOfLeaveCodes
    End Function
    Public Shared Function GetLeaveRolesFromBridaTo(SiteCode As String) As SortedList(Of String, clsSportalLeavecodes)
        ' Uses the pay group in force at the current time whatever SiteCode is given; SiteCode is
        ' only copied into each entry.
        Dim pg As clGroups.clPayGroup = Groups.GetPayGroupAt(Now)
        Dim DictListOfLeaveCodes As New SortedList(Of String, clsSportalLeavecodes)
        For Each rl As clGroups.clRole In pg.Roles
            ' A role qualifies if it is either a leave role or bookable. It yields one entry per
            ' applicable group, marked bookable "Yes" only when AllowBook is set.
            If rl.IsLeave Or rl.AllowBook Then
                For Each g In rl.ApplicGroups
                    Dim tmpLeaveCodeInfo As New clsSportalLeavecodes
                    tmpLeaveCodeInfo.LeaveCodesID = -1
                    tmpLeaveCodeInfo.SiteCode = SiteCode
                    tmpLeaveCodeInfo.PayGroup = g
                    tmpLeaveCodeInfo.LeaveCode = rl.Name
                    tmpLeaveCodeInfo.CodeType = "Leave"
                    tmpLeaveCodeInfo.IsBookable = If(rl.AllowBook, "Yes", "No")
                    tmpLeaveCodeInfo.LeaveCodeActive = "Yes"
                    tmpLeaveCodeInfo.isViewable = "Yes"
                    tmpLeaveCodeInfo.WhenChanged = Now
                    If Not DictListOfLeaveCodes.Keys.Contains(g & "|" & rl.Name) Then
                        DictListOfLeaveCodes.Add(g & "|" & rl.Name, tmpLeaveCodeInfo)
                    End If

                Next
            End If
        Next
        ' Each group's leave columns are then added as non-bookable codes. A column whose key
        ' already came from a role is skipped, so the role entry wins.
        For Each g As clGroups.clGroup In pg.Groups
            Dim gp = g.Name
            For Each c As clGroups.clColumn In pg.Columns
                If pg.GroupUsesColumn(gp, c.Name, False) AndAlso c.IsLeave Then
                    Dim tmpLeaveCodeInfo As New clsSportalLeavecodes
                    tmpLeaveCodeInfo.LeaveCodesID = -1
                    tmpLeaveCodeInfo.SiteCode = SiteCode
                    tmpLeaveCodeInfo.PayGroup = gp
                    tmpLeaveCodeInfo.LeaveCode = c.Name
                    tmpLeaveCodeInfo.IsBookable = "No"
                    tmpLeaveCodeInfo.LeaveCodeActive = "Yes"
                    tmpLeaveCodeInfo.isViewable = "Yes"
                    tmpLeaveCodeInfo.CodeType = "Leave"
                    tmpLeaveCodeInfo.WhenChanged = Now
                    If Not DictListOfLeaveCodes.Keys.Contains(gp & "|" & c.Name) Then
                        DictListOfLeaveCodes.Add(gp & "|" & c.Name, tmpLeaveCodeInfo)
                    End If
                End If
            Next
        Next
        Return DictListOfLeaveCodes
    End Function

    Public Shared Function GetAccrualCodesFromBridaTo(SiteCode As String) As SortedList(Of String, clsSportalLeavecodes)
        Dim pg As clGroups.clPayGroup = Groups.GetPayGroupAt(Now)
        Dim DictListOfAccrualCodes As New SortedList(Of String, clsSportalLeavecodes)
        ' Builds one Accrual entry per accrual of each group. ExcludeFromLeaveCap and both
        ' auto-approval fields stay Nothing here, as they do in the role builder.
        For Each g As clGroups.clGroup In pg.Groups
            For Each ac As clGroups.clAccrual In g.Accruals
                Dim tmpLeaveCodeInfo As New clsSportalLeavecodes
                tmpLeaveCodeInfo.LeaveCodesID = -1
                tmpLeaveCodeInfo.SiteCode = SiteCode
                tmpLeaveCodeInfo.PayGroup = g.Name
                tmpLeaveCodeInfo.LeaveCode = ac.Name
                tmpLeaveCodeInfo.IsBookable = "No"
                tmpLeaveCodeInfo.CodeType = "Accrual"
                tmpLeaveCodeInfo.LeaveCodeActive = "Yes"
                tmpLeaveCodeInfo.isViewable = "Yes"
                tmpLeaveCodeInfo.WhenChanged = Now
                If Not DictListOfAccrualCodes.Keys.Contains(g.Name & "|" & ac.Name) Then
                    DictListOfAccrualCodes.Add(g.Name & "|" & ac.Name, tmpLeaveCodeInfo)
                End If
            Next
        Next
        Return DictListOfAccrualCodes
    End Function

    ' Columns of the portal's LeaveCode table read above; named like its other columns ("viewable"
    ' for isViewable, the field name otherwise).
    Private Const IsBookableFN As String = "bookable"
    Private Const ExcludeFromLeaveCapFN As String = "ExcludeFromLeaveCap"
    Private Const AutoApprovalBookingonWeekendFN As String = "AutoApprovalBookingonWeekend"
    Private Const AutoApprovalBookingonPubHolFN As String = "AutoApprovalBookingonPubHol"
End Class
End Namespace
