' Reads and writes a site's LocHols sets through the Core API, with each call run by
' _comodLockForm.DoProcess. The public Read and Write pack their inputs into a private ReadState
' or WriteState, hand it to GetLocHolsProcess or UpdateLocHolsProcess, and copy the returned state
' into their ByRef arguments. The Form overloads take the API from _comodMain and report errors in
' message boxes, prompting for a retry when the refresh after a write fails. The Core overloads
' take the API as an argument, pass Nothing as the form and return error text through outError.
Imports ObsaTo
Imports WelroDex.MessageBox

Namespace WelroDex.LocHolsUtilsv2_0
Public Module modAPILocHolsv2_0
    ''' <summary>
    ''' Carries the site code and API into the read step, and carries the two LocHols sets, error
    ''' text and success flag back out.
    ''' </summary>
    Private Class ReadState
        Public SiteCode As String
        Public OrigLocHols As Core.PubHols
        Public ChangedLocHols As Core.PubHols
        Public ErrorMessage As String
        Public Success As Boolean
        Public BridaTo As Core
    End Class

    Private Function GetLocHolsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Values As ReadState) As ReadState
        Dim Result As New ReadState
        ' The two sets and the error text are read from Result's fields afterwards, so GetLocHols
        ' must return them through those arguments.
        Result.Success = Values.BridaTo.GetLocHols(Values.SiteCode, Result.OrigLocHols, Result.ChangedLocHols, Result.ErrorMessage)
        Return Result
    End Function

    Public Function Read(ByVal Form As Form, ByVal SiteCode As String, ByRef outOrigLocHols As Core.PubHols, ByRef outLocHolsToChange As Core.PubHols, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim cReadValues As New ReadState
        cReadValues.SiteCode = SiteCode
        cReadValues.BridaTo = _comodMain.BridaToAPIv2_0

        Dim GotInfo As ReadState = _comodLockForm.DoProcess(Form, AddressOf GetLocHolsProcess, cReadValues, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        ' A Nothing result from DoProcess ends the read with False and no message of its own.
        If GotInfo Is Nothing Then
            Return False
        ElseIf GotInfo.Success Then
            outOrigLocHols = GotInfo.OrigLocHols
            outLocHolsToChange = GotInfo.ChangedLocHols
            Return True
        End If

        ' An unsuccessful read shows GotInfo.ErrorMessage only when the caller has not suppressed
        ' errors.
        If Not SuppressAllErrorMessages Then
            modMessageBox.Show(Form, GotInfo.ErrorMessage, My.Application.Info.AssemblyName)
        End If

        Return False
    End Function

    Public Function Write(ByVal Form As Form, ByVal SiteName As String, ByVal RefreshLocalCopies As Boolean, ByRef OrigLocHols As Core.PubHols, ByRef ChangedLocHols As Core.PubHols, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
        Dim cWriteValues As New WriteState
        cWriteValues.SiteName = SiteName
        cWriteValues.OrigLocHols = OrigLocHols
        cWriteValues.ChangedLocHols = ChangedLocHols
        cWriteValues.Api = _comodMain.BridaToAPIv2_0
        ' RefreshLocalCopies decides whether UpdateLocHols is asked to refresh the caller's local
        ' copies after writing.
        cWriteValues.RefreshStatus = New Core.LocalCopyRefresh(RefreshLocalCopies)

        Dim UpdateInfo As WriteState = _comodLockForm.DoProcess(Form, AddressOf UpdateLocHolsProcess, cWriteValues, "", "", False, ReEnableControlsOnSuccess, False)
        If UpdateInfo Is Nothing Then
            Return False

        ElseIf UpdateInfo.HasFailures Then
            ' The RefreshLocalCopies check comes first because the result's RefreshStatus is only
            ' set when the refresh was requested.
            If RefreshLocalCopies Then
                If UpdateInfo.RefreshStatus.RefreshFailed Then
                    If _comodLockForm.PromptForRetry(Form, UpdateInfo.RefreshStatus.FailReason) Then
                        ' After the user agrees to retry, Read is repeated until it succeeds or
                        ' the user declines a further prompt. A successful Read replaces both
                        ' ByRef sets.
                        Do Until Read(Form, SiteName, OrigLocHols, ChangedLocHols, ReEnableControlsOnSuccess, False)
                            If Not _comodLockForm.PromptForRetry(Form, Global.StringTable.StringTable.GetMessageText(6718)) Then
                                Exit Do
                            End If
                        Loop
                    End If
                Else
                    ' On a successful refresh, the sets returned by the update step replace the
                    ' caller's copies.
                    OrigLocHols = UpdateInfo.OrigLocHols
                    ChangedLocHols = UpdateInfo.ChangedLocHols
                End If
            End If

            UpdateInfo.HasFailures = True
            If UpdateInfo.FailedItems.Count > 0 Then
                Dim FailedList As String = ""
                For i As Integer = 0 To UpdateInfo.FailedItems.Count - 1
                    ' The separator from message 4824 goes only between entries, so items X, Y and
                    ' Z give X, separator, Y, separator, Z.
                    FailedList = FailedList & If(FailedList = "", "", Global.StringTable.StringTable.GetMessageText(4824)) & UpdateInfo.FailedItems(i)
                Next
                modMessageBox.Show(Form, FailedList, My.Application.Info.AssemblyName)
            End If
            Return True
        End If

        ' A False result from UpdateLocHols shows its error text and reports failure.
        modMessageBox.Show(Form, UpdateInfo.ErrorMessage, My.Application.Info.AssemblyName)
        Return False
    End Function

    Private Function UpdateLocHolsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Values As WriteState) As WriteState
        Dim Result As New WriteState
        Result.HasFailures = Values.Api.UpdateLocHols(_comodMain.GetAuditDescription(), Values.SiteName, Values.OrigLocHols, Values.ChangedLocHols, Values.RefreshStatus, Result.FailedItems, Result.ErrorMessage)
        ' The refresh outcome is read from Values.RefreshStatus after the call. It and both sets
        ' are copied into Result so the caller sees whatever UpdateLocHols left in them.
        If Values.RefreshStatus.DoRefresh Then
            Result.RefreshStatus = New Core.LocalCopyRefresh(True)
            Result.OrigLocHols = Values.OrigLocHols
            Result.ChangedLocHols = Values.ChangedLocHols
            Result.RefreshStatus.RefreshFailed = Values.RefreshStatus.RefreshFailed
            Result.RefreshStatus.FailReason = Values.RefreshStatus.FailReason
        End If
        Return Result
    End Function

    Private Class WriteState
        Public SiteName As String
        Public OrigLocHols As Core.PubHols
        Public ChangedLocHols As Core.PubHols
        Public RefreshStatus As Core.LocalCopyRefresh
        Public ErrorMessage As String
        ''' <summary>
        ''' Created empty so UpdateLocHols can add the names of failed items, and so Count is always
        ''' safe to read.
        ''' </summary>
        Public FailedItems As New List(Of String)
        Public HasFailures As Boolean
        Public Api As Core
    End Class

    ''' <summary>
    ''' Has no form and shows no message. On failure the error goes to outError, which stays
    ''' untouched on success.
    ''' </summary>
    Public Function Read(ByVal WL As Core, ByVal SiteCode As String, ByRef outOrigLocHols As Core.PubHols, ByRef outLocHolsToChange As Core.PubHols, ByRef outError As String) As Boolean
        Dim cReadVals As New ReadState
        cReadVals.SiteCode = SiteCode
        cReadVals.BridaTo = WL
        Dim GotInfo As ReadState = _comodLockForm.DoProcess(Nothing, AddressOf GetLocHolsProcess, cReadVals, "", "", False, True, False)
        If GotInfo Is Nothing Then
            Return False
        ElseIf GotInfo.Success Then
            outOrigLocHols = GotInfo.OrigLocHols
            outLocHolsToChange = GotInfo.ChangedLocHols
            Return True
        End If
        outError = GotInfo.ErrorMessage
        Return False
    End Function

    Public Function Write(ByVal WL As Core, ByVal SiteName As String, ByRef OrigLocHols As Core.PubHols, ByRef ChangedLocHols As Core.PubHols, ByRef outError As String) As Boolean
        Dim cWriteVals As New WriteState
        cWriteVals.SiteName = SiteName
        cWriteVals.OrigLocHols = OrigLocHols
        cWriteVals.ChangedLocHols = ChangedLocHols
        cWriteVals.Api = WL
        ' This overload always asks for the local copies to be refreshed.
        cWriteVals.RefreshStatus = New Core.LocalCopyRefresh(True)

        Dim UpdateInfo As WriteState = _comodLockForm.DoProcess(Nothing, AddressOf UpdateLocHolsProcess, cWriteVals, "", "", False, True, False)
        If UpdateInfo Is Nothing Then
            Return False
        ElseIf UpdateInfo.HasFailures Then
            Dim RefreshError As String = ""
            If UpdateInfo.RefreshStatus.RefreshFailed Then
                ' A failed refresh gets a single re-read with no prompt. If that also fails,
                ' message 6820 is put in front of the read error.
                If Not Read(WL, SiteName, OrigLocHols, ChangedLocHols, RefreshError) Then
                    RefreshError = Global.StringTable.StringTable.GetMessageText(6820) & RefreshError
                    outError = RefreshError
                End If
            Else
                OrigLocHols = UpdateInfo.OrigLocHols
                ChangedLocHols = UpdateInfo.ChangedLocHols
            End If
            If UpdateInfo.FailedItems.Count > 0 Then
                Dim FailedList As String = ""
                For i As Integer = 0 To UpdateInfo.FailedItems.Count - 1
                    FailedList = FailedList & If(FailedList = "", "", Global.StringTable.StringTable.GetMessageText(4824)) & UpdateInfo.FailedItems(i)
                Next
                ' The refresh error, if any, comes first, then a newline, then the joined failed
                ' items. With no failed items, outError holds only the refresh error.
                outError = RefreshError & If(RefreshError = "", "", Environment.NewLine) & FailedList
            End If
            Return True
        End If
        ' Only the False path from UpdateLocHols sets outError to the update's own error text.
        outError = UpdateInfo.ErrorMessage
        Return False
    End Function

End Module
End Namespace
