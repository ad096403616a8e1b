' Runs leave reads and writes against an ObsaTo.Core API object through DoProcess, which gets a
' worker function and a state object. Each public Read, ReadStaffLeaveList or Write fills a
' request state with the site, dates or leave lists and the API to use. It then passes a Process*
' worker to DoProcess and reads back the state that the worker returns. A Nothing result counts as
' failure. The Form overloads show errors in a message box, while the API overloads return the
' text through outError. Two further helpers reshape a LeaveList for printing and filter one
' employee's leave to a date range.
Imports WelroDex._comodLockForm
Imports WelroDex.MessageBox.modMessageBox
Imports ObsaTo.Core
Imports System.ServiceModel

Namespace WelroDex.LeaveUtilsv2_0
Module modAPILeavev2_0

    ''' <summary>
    ''' Serves as both the request (Parm) and the reply (Result) for the two read workers; GetLeave
    ''' fills OrigLeave and LeaveToChange, while GetStaffLeave uses StartDate and EndDate and fills
    ''' StaffLeave.
    ''' </summary>
    Private Class LeaveReadState
        Public SiteName As String
        Public OrigLeave As ObsaTo.Core.LeaveList
        Public LeaveToChange As ObsaTo.Core.LeaveList
        Public StaffLeave As ObsaTo.Core.StaffLeaveList
        Public StartDate As DateTime
        Public EndDate As DateTime
        Public ErrorMessage As String
        Public Success As Boolean
        Public API As ObsaTo.Core
    End Class

    Private Class LeaveWriteState
        Public SiteName As String
        Public OrigLeave As ObsaTo.Core.LeaveList
        Public ChangedLeave As ObsaTo.Core.LeaveList
        Public ErrorMessage As String
        ''' <summary>
        ''' Created with the state so ProcessWrite can hand it straight to UpdateLeave; it carries
        ''' per-item messages that Write reports even when Success is True.
        ''' </summary>
        Public Errors As New List(Of String)
        Public Success As Boolean
        Public API As ObsaTo.Core
    End Class

    ''' <summary>
    ''' Builds a fresh state rather than reusing Parm; the API writes OrigLeave, LeaveToChange and
    ''' ErrorMessage directly into its fields through ByRef arguments.
    ''' </summary>
    Private Function ProcessRead(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Parm As LeaveReadState) As LeaveReadState

        Dim Result As LeaveReadState

        Result = New LeaveReadState
        Result.Success = Parm.API.GetLeave(Parm.SiteName, Result.OrigLeave, Result.LeaveToChange, Result.ErrorMessage)
        Return Result

    End Function

    Private Function ProcessReadStaffLeave(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Parm As LeaveReadState) As LeaveReadState

        Dim Result As LeaveReadState

        Result = New LeaveReadState
        Result.Success = Parm.API.GetStaffLeave(Parm.SiteName, Parm.StartDate, Parm.EndDate, Result.StaffLeave, Result.ErrorMessage)
        Return Result

    End Function

    ''' <summary>
    ''' Copies the input lists onto the reply because the API-based Write hands Result.OrigLeave and
    ''' Result.ChangedLeave back to its ByRef arguments.
    ''' </summary>
    Private Function ProcessWrite(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Parm As LeaveWriteState) As LeaveWriteState

        Dim Result As LeaveWriteState

        Result = New LeaveWriteState
        Result.Success = Parm.API.UpdateLeave(_comodMain.GetAuditDescription(), Parm.SiteName, Parm.OrigLeave, Parm.ChangedLeave, Result.Errors, Result.ErrorMessage)
        Result.OrigLeave = Parm.OrigLeave
        Result.ChangedLeave = Parm.ChangedLeave
        Return Result

    End Function

    ''' <summary>
    ''' Flattens a LeaveList into a clLeave with one Entry per LeaveItem, each holding a single
    ''' LeaveReq, so a staff member with three leave dates appears as three entries with the same
    ''' StaffCode.
    ''' </summary>
    Public Function ConvertToclLeaveForPrinting(ByVal Leave As ObsaTo.Core.LeaveList) As clLeave

        Dim ReturnClLeave As New clLeave
        Dim IndxSplit As Integer
        Dim LeaveEntry As clLeave.Entry
        Dim LeaveReq As clLeave.clLeaveReq
        Dim I As Integer
        Dim J As Integer

        ' A Nothing list gives an empty clLeave instead of an error.
        If Leave Is Nothing Then
            Return ReturnClLeave
        End If

        For I = 0 To Leave.Items.Count - 1
            For J = 0 To Leave.Items(I).Items.Count - 1
                Dim LeaveItem As LeaveItem = Leave.Items(I).Items(J)
                LeaveEntry = New clLeave.Entry
                LeaveEntry.StaffCode = Leave.Items(I).StaffId

                LeaveReq = New clLeave.clLeaveReq
                LeaveReq.Date = LeaveItem.Date
                LeaveReq.ReqId = LeaveItem.PortalReqId

                For IndxSplit = 0 To LeaveItem.Splits.Count - 1
                    Dim LeaveSplit As LeaveSplit
                    LeaveSplit = LeaveItem.Splits(IndxSplit)

                    Dim Split As New clLeave.clSplit

                    Split.Department = LeaveSplit.Department
                    Split.Role = LeaveSplit.Role
                    ' Only hour and minute survive the conversion, e.g. a span of 09:30 to 17:00
                    ' becomes clPeriod(9, 30, 17, 0); seconds and the date part are dropped.
                    Split.Span = New clPeriod(LeaveSplit.Span.StartTime.Hour, LeaveSplit.Span.StartTime.Minute, _
                                              LeaveSplit.Span.EndTime.Hour, LeaveSplit.Span.EndTime.Minute)
                    LeaveReq.Splits.Add(Split)
                Next
                LeaveEntry.LeaveReqs.Add(LeaveReq)
                ReturnClLeave.Items.Add(LeaveEntry)
            Next
        Next

        Return ReturnClLeave


    End Function

    ''' <summary>
    ''' Returns a LeaveListItem for StaffCode holding that person's leave items dated from FromDate
    ''' to ToDate inclusive; with no match or an early FromDate the item comes back empty but still
    ''' carries StaffCode.
    ''' </summary>
    Public Function LeaveItemsForEmployeeForDates(ByVal SiteLeaveList As ObsaTo.Core.LeaveList, _
                                                  ByVal StaffCode As String, ByVal FromDate As DateTime, ByVal ToDate As DateTime) As ObsaTo.Core.LeaveListItem


        Dim IndxEmployee As Integer
        Dim IndxDate As Integer
        Dim LeaveListItem As ObsaTo.Core.LeaveListItem
        Dim CurrentLiveListItem As ObsaTo.Core.LeaveListItem
        Dim ReturnLeaveListItem As New ObsaTo.Core.LeaveListItem

        ReturnLeaveListItem.StaffId = StaffCode

        ' A FromDate on or before 1/1/1900 is treated as unset and skips the search entirely.
        If FromDate > #1/1/1900# Then
            For IndxEmployee = 0 To SiteLeaveList.Items.Count - 1
                CurrentLiveListItem = SiteLeaveList.Items.Item(IndxEmployee)
                If CurrentLiveListItem.StaffId = StaffCode Then
                    ReturnLeaveListItem.StaffId = CurrentLiveListItem.StaffId
                    ' The sort is applied to the APIClone result, not directly to the entry inside
                    ' SiteLeaveList.
                    LeaveListItem = ObsaTo.Core.APIClone(CurrentLiveListItem)
                    ' Sorting newest first lets the loop stop at the first item before FromDate,
                    ' because every later item is older still.
                    LeaveListItem.Items.Sort(
                    Function(x As ObsaTo.Core.LeaveItem, y As ObsaTo.Core.LeaveItem)
                        Return y.Date.CompareTo(x.Date)
                    End Function)
                    For IndxDate = 0 To LeaveListItem.Items.Count - 1
                        Dim LeaveItem As LeaveItem = LeaveListItem.Items(IndxDate)
                        Dim DiffTime As TimeSpan = LeaveItem.Date - FromDate
                        ' TimeSpan.Days truncates toward zero, so an item less than a whole day
                        ' before FromDate gives 0 and is not cut off, e.g. an item at 12:00 on 9
                        ' Jan against a FromDate of 00:00 on 10 Jan.
                        If DiffTime.Days < 0 Then
                            Exit For
                        End If
                        DiffTime = LeaveItem.Date - FromDate
                        If DiffTime.Days >= 0 Then
                            ' Items after ToDate are skipped, but the loop continues because older
                            ' items further on may still fall in range.
                            DiffTime = ToDate - LeaveItem.Date
                            If DiffTime.Days >= 0 Then
                                ReturnLeaveListItem.Items.Add(ObsaTo.Core.APIClone(LeaveItem))
                            End If
                        End If
                    Next
                    ' Only the first entry with a matching StaffId is used.
                    Exit For
                End If
            Next
        End If
        Return ReturnLeaveListItem


    End Function

    ''' <summary>
    ''' A Nothing result from DoProcess returns False with no message of its own. On any failure
    ''' outOrigLeave and outLeaveToChange keep whatever the caller passed in.
    ''' </summary>
    Public Function Read(ByVal Form As Windows.Forms.Form, ByVal SiteName As String, ByRef outOrigLeave As LeaveList, ByRef outLeaveToChange As LeaveList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim Result As LeaveReadState
        Dim Parm As New LeaveReadState

        Parm.SiteName = SiteName
        Parm.API = _comodMain.BridaToAPIv2_0

        Result = DoProcess(Form, AddressOf ProcessRead, Parm, "", "", False, _
                                 ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        If Result Is Nothing Then
            Return False
        End If
        If Result.Success Then
            outOrigLeave = Result.OrigLeave
            outLeaveToChange = Result.LeaveToChange
            Return True
        End If
        ' SuppressAllErrorMessages is also handed to DoProcess, so one flag silences messages from
        ' both layers.
        If Not SuppressAllErrorMessages Then
            MessageBox.modMessageBox.Show(Form, Result.ErrorMessage, My.Application.Info.AssemblyName)
        End If
        Return False

    End Function
    ''' <summary>
    ''' A hard failure shows ErrorMessage and returns False. Per-item Errors are shown as one
    ''' message while the call still returns True.
    ''' </summary>
    Public Function Write(ByVal Form As Windows.Forms.Form, ByVal SiteName As String, ByVal OrigLeave As LeaveList, ByVal ChangedLeave As LeaveList, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim Result As LeaveWriteState
        Dim Parm As New LeaveWriteState
        Dim ErrMessage As String
        Dim I As Integer
        Dim MaxDispErrors As Integer

        Parm.SiteName = SiteName
        Parm.OrigLeave = OrigLeave
        Parm.ChangedLeave = ChangedLeave
        Parm.API = _comodMain.BridaToAPIv2_0

        Result = DoProcess(Form, AddressOf ProcessWrite, Parm, _
                                  "", "", False, ReEnableControlsOnSuccess, False)
        If Result Is Nothing Then Return False
        If Not Result.Success Then
            MessageBox.modMessageBox.Show(Form, Result.ErrorMessage, _
                                             My.Application.Info.AssemblyName)
            Return False
        End If

        If Result.Errors.Count > 0 Then
            ErrMessage = ""

            ' The loop runs to Count - 1, so every error is shown; e.g. errors "A" and "B" join to
            ' "A" CRLF "B", with no leading line break.
            MaxDispErrors = Result.Errors.Count - 1

            For I = 0 To MaxDispErrors
                ErrMessage = ErrMessage & If(ErrMessage = "", "", vbCrLf) & Result.Errors(I)
            Next
            MessageBox.modMessageBox.Show(Form, ErrMessage, My.Application.Info.AssemblyName)
        End If
        Return True


    End Function
    ''' <summary>
    ''' Same flow as the Form-based Read but with no form passed to DoProcess. outError is set only
    ''' when the API reports failure, not when DoProcess returns Nothing.
    ''' </summary>
    Public Function Read(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByRef outOrigLeave As LeaveList, ByRef outLeaveToChange As LeaveList, ByRef outError As String) As Boolean

        Dim Result As LeaveReadState
        Dim Parm As New LeaveReadState

        Parm.SiteName = SiteName

        Parm.API = BridaToAPIv2_0

        Result = DoProcess(Nothing, AddressOf ProcessRead, Parm, "", "", False, True, False)
        If Result Is Nothing Then
            Return False
        End If
        If Result.Success Then
            outOrigLeave = Result.OrigLeave
            outLeaveToChange = Result.LeaveToChange
            Return True
        End If
        outError = Result.ErrorMessage
        Return False

    End Function
    ''' <summary>
    ''' Reuses LeaveReadState, supplying the date range and taking the result from StaffLeave;
    ''' outLeaveToChange is left unchanged on failure.
    ''' </summary>
    Public Function ReadStaffLeaveList(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, _
                                ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByRef outLeaveToChange As StaffLeaveList, ByRef outError As String) As Boolean

        Dim Result As LeaveReadState
        Dim Parm As New LeaveReadState

        Parm.SiteName = SiteName
        Parm.API = BridaToAPIv2_0
        Parm.StartDate = StartDate
        Parm.EndDate = EndDate

        Result = DoProcess(Nothing, AddressOf ProcessReadStaffLeave, Parm, "", "", False, True, False)
        If Result Is Nothing Then
            Return False
        End If
        If Result.Success Then
            outLeaveToChange = Result.StaffLeave
            Return True
        End If
        outError = Result.ErrorMessage
        Return False


    End Function

    ''' <summary>
    ''' Returns True even when Errors is not empty; outError then holds the joined messages, so
    ''' callers need to check outError after a True result as well.
    ''' </summary>
    Public Function Write(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByRef OrigLeave As LeaveList, ByRef ChangedLeave As LeaveList, ByRef outError As String) As Boolean

        Dim Result As LeaveWriteState
        Dim Parm As New LeaveWriteState
        Dim I As Integer
        Dim MaxDispErrors As Integer
        Dim ErrMessage As String

        Parm.SiteName = SiteName
        Parm.OrigLeave = OrigLeave
        Parm.ChangedLeave = ChangedLeave
        Parm.API = BridaToAPIv2_0

        Result = DoProcess(Nothing, AddressOf ProcessWrite, Parm, "", "", False, True, False)
        If Result Is Nothing Then
            Return False
        End If
        If Not Result.Success Then
            outError = Result.ErrorMessage
            Return False
        End If
        If Result.Errors.Count > 0 Then
            ErrMessage = ""

            MaxDispErrors = Result.Errors.Count - 1

            For I = 0 To MaxDispErrors
                ErrMessage = ErrMessage & If(ErrMessage = "", "", vbCrLf) & Result.Errors(I)
            Next
            outError = ErrMessage
        End If
        ' These are the references ProcessWrite copied from Parm, which came from the caller's own
        ' arguments.
        OrigLeave = Result.OrigLeave
        ChangedLeave = Result.ChangedLeave
        Return True
    End Function

End Module
End Namespace
