' Gates and records one-off fixes to a site's data on the Sportal server, using a function log
' keyed by SiteCode and FunctionId. Each fix method runs only when LastRunDate equals BaseDate,
' meaning no dated log row was found, and only when server changes are not disabled. After a run
' the method serialises a summary into ResStr and calls SendResults, which inserts a row into the
' functionrecord table. FixSportalReqIds rewrites request ids on the caller's leave collection by
' matching staff, role and date against server leave rows.
Namespace WelroDex.SportalFixup
Public Class clAudit
    Implements IDisposable

    Public FunctionId As String
    Public SiteCode As String
    ''' <summary>
    ''' Summary text written as the Results column by SendResults; the fix methods set it to their
    ''' JSON summary, or to "Error" if serialising fails.
    ''' </summary>
    Public ResStr As String
    Public ThisRunDate As Date
    ''' <summary>
    ''' Sentinel meaning "no recorded run": LastRunDate returns it when nothing is found, and both
    ''' fix methods compare against it.
    ''' </summary>
    Public BaseDate As Date
    Dim u As ebutils
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
    ''' <summary>
    ''' Fields are cleared first and then assigned from the parameters; ThisRunDate captures the
    ''' construction time.
    ''' </summary>
    Public Sub New(ByVal Sitecode As String, ByVal FunctionId As String)
        Me.FunctionId = ""
        Me.SiteCode = ""
        ResStr = ""
        ThisRunDate = Now
        BaseDate = #1/1/1900#
        u = New ebutils
        Me.SiteCode = Sitecode
        Me.FunctionId = FunctionId
    End Sub
    Public Function LastRunDate() As Date
        Dim oTbl As DataTable
        ' System engineers skip the query and get 1/1/1900, which equals the default BaseDate, so
        ' the gates in both fix methods let them through.
        If _comodFiles.Access.IsSystemEngineer = True Then
            Return #1/1/1900#
        Else
            oTbl = Get_SportalTable("select functiondate from [log].[dbo].[function] " &
                              "where sitecode = " & u.Squote(SiteCode) & " and functionid = " & u.Squote(FunctionId))
        End If
        If (oTbl Is Nothing = True) Then
            Return BaseDate
        Else
            ' An empty result or a null date falls through to BaseDate at the end; only the first
            ' row is read, so with several matching rows the server's row order decides.
            If oTbl.Rows.Count = 0 Then
            Else
                If IsDBNull(oTbl.Rows(0).Item("functiondate")) = True Then
                Else
                    Return CDate(oTbl.Rows(0).Item("functiondate"))
                End If
            End If
        End If
        Return BaseDate
    End Function
    ''' <summary>
    ''' Returns False only when the insert throws. Runtime records the system-engineer flag, not
    ''' ItWorked. Both flags are stored as the strings "True" or "False".
    ''' </summary>
    Public Function SendResults(ByVal ItWorked As Boolean) As Boolean
        Dim ret As Boolean
        Dim Computer As String
        Dim User As String
        Dim Runtime As String
        Dim StillWorks As String
        Computer = ""
        User = ""
        Runtime = "True"
        If _comodFiles.Access.IsSystemEngineer = False Then Runtime = "False"
        StillWorks = "True"
        If ItWorked = False Then StillWorks = "False"
        ' Machine and user names are best effort; if reading them fails they stay empty and the
        ' insert still goes ahead.
        Try
            Computer = My.Computer.Name
            User = My.User.Name
        Catch ex As Exception
        End Try
        Try
            Run_SportalSqlCmd("" & _
                         "Insert Into [log].[dbo].[functionrecord] " & _
                         "(" & _
                         "[SiteCode] " & _
                         ",[FunctionId] " & _
                         ",[Results] " & _
                         ",[Computer] " & _
                         ",[User] " & _
                         ",[RunTime] " & _
                         ",[StillWorks] " & _
                         ") " & _
                         "Values (" & u.Squote(SiteCode) & _
                         "," & u.Squote(u.EscapeSql(FunctionId)) & _
                         "," & u.Squote(u.EscapeSql(ResStr)) & _
                         "," & u.Squote(Computer) & _
                         "," & u.Squote(User) & _
                         "," & u.Squote(Runtime) & _
                         "," & u.Squote(StillWorks) & _
                         ")")
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Adds one audit line: staff, date, role of the first split, old id and new id. For example,
    ''' staff S01, role R, old id 17 and new id 42 give "S01 &lt;date&gt; R 17 swapped to 42". ReqA
    ''' is the snapshot taken before the change and ReqB is the live request, so the two ids differ.
    ''' </summary>
    Private Sub AddMissingMobile(ByVal StaffCode As String, ByVal ReqA As clLeave.clLeaveReq, ByVal ReqB As clLeave.clLeaveReq, ByRef Msg As List(Of String))
        Dim DateStr As String
        Dim oReqA As String
        Dim oREqB As String
        Dim MyMsg As String
        DateStr = ReqA.Date.ToString("dd MMM yyyy")
        oReqA = CStr(ReqA.ReqId)
        oREqB = CStr(ReqB.ReqId)
        MyMsg = StaffCode & " " & DateStr & " " & ReqA.Splits(0).Role
        MyMsg = MyMsg & " " & oReqA & " swapped to " & oREqB
        Msg.Add(MyMsg)
    End Sub
    ''' <summary>
    ''' Returns True only when at least one request id changed. Gate failures, an empty collection,
    ''' a null server date or an exception return False, and the exception path skips SendResults.
    ''' </summary>
    Public Function FixSportalReqIds(ByVal LeaveDates As clLeave) As Boolean
        Dim ret As Boolean
        Dim Changed As Boolean
        Dim DateStr As String
        Dim FirstDate As Date
        Dim ServerDate As Date
        Dim SwapCount As Long
        Dim MissingCount As Long
        Dim ZeroCount As Long
        Dim FFMS_LeaveColl As clUnSortedList(Of String, Object)
        Dim CopyFromLine As Integer
        Dim CopyFromReq As Integer
        Dim LineNo As Integer
        Dim ReqNo As Integer
        Dim SplitNo As Integer
        Dim CopyFromStaff As String
        Dim ReqDate As Date
        Dim CopySValues As clLeave.clLeaveReq
        Dim CopyCValues As clLeave.clLeaveReq
        Dim SplitRole As String
        Dim CopyLeaveColl As String
        Dim TMP() As DataRow
        Dim NewReqId As Long
        Dim IoTMP As Integer
        Dim Msgs As List(Of String)
        Dim SP_Leave As DataTable
        If SiteUsingPortal(SiteCode) = False Then
            ret = False
            Return ret
        End If
        If LastRunDate() <> BaseDate Then
            ret = False
            Return ret
        End If
        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer = True Then
            ret = False
            Return ret
        End If
        Changed = False
        DateStr = ""
        ' Both dates start far in the future, so any qualifying request date lowers FirstDate. If
        ' the view returns no rows, ServerDate keeps this value and no request qualifies.
        FirstDate = #1/1/2900#
        ServerDate = #1/1/2900#
        SwapCount = 0
        MissingCount = 0
        ZeroCount = 0
        If LeaveDates.Items.Count = 0 Then
            ret = False
            Return ret
        End If
        FFMS_LeaveColl = New clUnSortedList(Of String, Object)
        Msgs = New List(Of String)
        ' Key names do not match the counters: LinesFailedToSwap holds SwapCount (successful id
        ' changes), RequestsFailedSwap holds ZeroCount and LinesToCheck holds MissingCount. The
        ' final values are written at the end.
        FFMS_LeaveColl.Add("LinesFailedToSwap", SwapCount)
        FFMS_LeaveColl.Add("RequestsFailedSwap", ZeroCount)
        FFMS_LeaveColl.Add("LinesToCheck", MissingCount)
        FFMS_LeaveColl.Add("RequestsToCheck", New List(Of String))
        Try
            SP_Leave = Get_SportalTable("" & _
                            "select * from [jobs].[dbo].[newvwLeaveRequests] " & _
                            "where sitecode = " & u.Squote(SiteCode))
            If SP_Leave Is Nothing = False Then
                If SP_Leave.Rows.Count > 0 Then
                    ' The first column of the first row is taken as the earliest date to process;
                    ' a null there aborts with False.
                    If IsDBNull(SP_Leave.Rows(0)(0)) = True Then
                        ret = False
                        Return ret
                    End If
                    ServerDate = CDate(SP_Leave.Rows(0)(0))
                End If
            End If
            ' Finds the earliest request date on or after ServerDate. For example, requests on
            ' days 8, 12 and 15 with ServerDate on day 10 give FirstDate day 12.
            For CopyFromLine = 0 To LeaveDates.Items.Count - 1
                For CopyFromReq = 0 To LeaveDates.Items(CopyFromLine).LeaveReqs.Count - 1
                    If LeaveDates.Items(CopyFromLine).LeaveReqs(CopyFromReq).Date.Date >= ServerDate.Date Then
                        If LeaveDates.Items(CopyFromLine).LeaveReqs(CopyFromReq).Date.Date < FirstDate Then
                            FirstDate = LeaveDates.Items(CopyFromLine).LeaveReqs(CopyFromReq).Date.Date
                        End If
                    End If
                Next
            Next
            DateStr = Format(FirstDate, "dd-MMM-yyyy")
            ' Only server rows whose Leave Date equals FirstDate are fetched. A later request can
            ' therefore match only when one of those rows' Leave Date to End Date ranges covers
            ' it.
            SP_Leave = Get_SportalTable("select [Leave Date], [End Date], [StaffCode], [Role], [Request Id], [RequestText] " & _
                            "From [jobs].[dbo].[newvwLeaveRequests] " & _
                            "where sitecode = " & u.Squote(SiteCode) & _
                            " and [Leave Date] = " & u.Squote(DateStr))
            If SP_Leave Is Nothing = False Then
                If SP_Leave.Rows.Count > 0 Then
                    For LineNo = 0 To LeaveDates.Items.Count - 1
                        CopyFromStaff = LeaveDates.Items(LineNo).StaffCode
                        ' Sorts the caller's list in place by date.
                        LeaveDates.Items(LineNo).LeaveReqs.Sort(Function(ReqA, ReqB) ReqA.Date.CompareTo(ReqB.Date))
                        For ReqNo = 0 To LeaveDates.Items(LineNo).LeaveReqs.Count - 1
                            If LeaveDates.Items(LineNo).LeaveReqs(ReqNo).Date.Date < ServerDate.Date Then
                                ' Requests dated before ServerDate have their id cleared to 0
                                ' without being counted.
                                LeaveDates.Items(LineNo).LeaveReqs(ReqNo).ReqId = 0
                            Else
                                ReqDate = LeaveDates.Items(LineNo).LeaveReqs(ReqNo).Date.Date
                                ' The clone keeps the pre-change ReqId for the audit message;
                                ' CopyCValues is the same object that is modified below.
                                CopySValues = _comodMain.Clone(Of clLeave.clLeaveReq)(LeaveDates.Items(LineNo).LeaveReqs(ReqNo))
                                CopyCValues = LeaveDates.Items(LineNo).LeaveReqs(ReqNo)
                                For SplitNo = 0 To LeaveDates.Items(LineNo).LeaveReqs(ReqNo).Splits.Count - 1
                                    SplitRole = LeaveDates.Items(LineNo).LeaveReqs(ReqNo).Splits(SplitNo).Role
                                    CopyLeaveColl = "[StaffCode] = " & u.Squote(u.EscapeSql(CopyFromStaff))
                                    CopyLeaveColl = CopyLeaveColl & " and [Role] = " & u.Squote(SplitRole)
                                    TMP = SP_Leave.Select(CopyLeaveColl, "")
                                    ' No server row for this staff and role: the id is zeroed,
                                    ' MissingCount grows and the remaining splits are skipped.
                                    If TMP.Length = 0 Then
                                        LeaveDates.Items(LineNo).LeaveReqs(ReqNo).ReqId = 0
                                        MissingCount = MissingCount + 1
                                        Exit For
                                    End If
                                    NewReqId = 0
                                    ' The first row whose inclusive date range contains ReqDate
                                    ' wins; if no row matches, NewReqId stays 0.
                                    For IoTMP = 0 To TMP.Length - 1
                                        If ReqDate >= TMP(IoTMP)("Leave Date").Date Then
                                            If ReqDate <= TMP(IoTMP)("End Date").Date Then
                                                NewReqId = CLng(TMP(IoTMP)("Request Id"))
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' Equal ids mean nothing changes, and a pair of zeros is
                                    ' counted in ZeroCount. Otherwise the id is replaced, even
                                    ' with 0, and counted as a swap. With several splits, a later
                                    ' split can overwrite an earlier split's id, and each swap
                                    ' logs its own message.
                                    If LeaveDates.Items(LineNo).LeaveReqs(ReqNo).ReqId = NewReqId Then
                                        If LeaveDates.Items(LineNo).LeaveReqs(ReqNo).ReqId = 0 Then
                                            LeaveDates.Items(LineNo).LeaveReqs(ReqNo).ReqId = 0
                                            ZeroCount = ZeroCount + 1
                                        End If
                                    Else
                                        SwapCount = SwapCount + 1
                                        LeaveDates.Items(LineNo).LeaveReqs(ReqNo).ReqId = NewReqId
                                        Changed = True
                                        AddMissingMobile(CopyFromStaff, CopySValues, CopyCValues, Msgs)
                                    End If
                                Next
                            End If
                        Next
                    Next
                End If
            End If
            ' The message list replaces the empty placeholder only when something changed.
            If Changed = True Then
                FFMS_LeaveColl("RequestsToCheck") = Msgs
            End If
            FFMS_LeaveColl("LinesFailedToSwap") = SwapCount
            FFMS_LeaveColl("RequestsFailedSwap") = ZeroCount
            FFMS_LeaveColl("LinesToCheck") = MissingCount
            ' Presetting "Error" means a serialisation failure still leaves a defined ResStr.
            ResStr = "Error"
            Try
                ResStr = JSON_Serialise(FFMS_LeaveColl)
            Catch ex As Exception
                ResStr = "Error"
            End Try
        Catch ex As Exception
            ret = False
            Return ret
        End Try
        ' The outcome is always reported as worked, and the result of SendResults is ignored.
        SendResults(True)
        ret = Changed
        Return ret
    End Function
    ''' <summary>
    ''' Formats other than the two WAGELINK formats return True immediately. For those two formats,
    ''' the same gates as FixSportalReqIds return False, and every later path also returns False,
    ''' because WCStaff is never set to True.
    ''' </summary>
    Public Function UpdateEmailLastTS(ByRef Staff As clStaff,
                                      ByRef StaffExt As clStaffExt,
                                      ByRef StaffAPI As ObsaTo.Core.StaffList,
                                      ByVal PayrollFormat As enmPayrollFormat) As Boolean
        Dim ret As Boolean
        Dim WCStaff As Boolean
        Dim LastHour As Long
        Dim FFMS_LeaveColl As clUnSortedList(Of String, Object)
        Dim district As Long
        Dim StaffListA As ObsaTo.Core.StaffList
        Dim StaffListB As ObsaTo.Core.StaffList
        If PayrollFormat <> enmPayrollFormat.WAGELINK AndAlso
        PayrollFormat <> enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS Then
            ret = True
            Return ret
        End If
        If LastRunDate() <> BaseDate Then
            ret = False
            Return ret
        End If
        If WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer = True Then
            ret = False
            Return ret
        End If
        ' An empty staff list stops the method before any server read.
        If StaffAPI.Items.Count = 0 Then
            ret = False
            Return ret
        End If
        WCStaff = False
        LastHour = 0
        district = 0
        FFMS_LeaveColl = New clUnSortedList(Of String, Object)
        Try
            FFMS_LeaveColl.Add("LinesFailedToSwap", LastHour)
            FFMS_LeaveColl.Add("District", district)
            FFMS_LeaveColl.Add("RequestsToCheck", New List(Of String))
            StaffListA = Nothing
            StaffListB = Nothing
            ' An exception here is caught below and returns False without calling SendResults.
            ReadStaffAPI2_0(Nothing, SiteCode, SiteCode, StaffListA, StaffListB, True)
            WCStaff = False
            FFMS_LeaveColl("LinesFailedToSwap") = LastHour
            FFMS_LeaveColl("District") = district
            ResStr = "Error"
            Try
                ResStr = JSON_Serialise(FFMS_LeaveColl)
            Catch ex As Exception
                ResStr = "Error"
            End Try
        Catch ex As Exception
            ret = False
            Return ret
        End Try
        ' Reports the run as worked with zero LastHour and district values in the summary.
        SendResults(True)
        ret = WCStaff
        Return ret
    End Function
End Class
End Namespace
