' Wraps the ObsaTo.Core customised-award calls so callers can read or replace a site's awards and
' award batches through _comodLockForm.DoProcess. Each public function packs its arguments into a
' ReadRequest or WriteRequest. It then hands a private routine and that request to DoProcess and
' unpacks the object that comes back. The form overloads show failures in a message box unless
' told not to, while the WL overloads pass Nothing as the form and return the error text through
' outError. When DoProcess returns Nothing, every public function returns False without assigning
' its ByRef outputs.
Imports ObsaTo

Namespace WelroDex.CustomisedAwardsUtilsv2_0
Public Module modAPICustomisedAwardsv2_0


    ''' <summary>
    ''' Serves as both input (SiteName, ApiClient) and output (Awards or AwardBatches, Error,
    ''' Success). The read routines return a new instance, so the input fields are not carried over
    ''' into the result.
    ''' </summary>
    Private Class ReadRequest
        Public SiteName As String = ""
        Public _isBatch As Boolean = False

        'Returned values
        Public Awards As ObsaTo.Core.CustomisedAwards
        Public AwardBatches As ObsaTo.Core.CustomisedAwardBatches

        Public [Error] As String
        Public Success As Boolean

        Public ApiClient As ObsaTo.Core
    End Class

    ''' <summary>
    ''' The write routines set Success on the same instance they receive and return it, so the
    ''' caller gets its own request back with the outcome filled in.
    ''' </summary>
    Private Class WriteRequest
        Public SiteName As String
        Public CurrentAwards As ObsaTo.Core.CustomisedAwards
        Public Awards As ObsaTo.Core.CustomisedAwards
        Public CurrentAwardBatches As ObsaTo.Core.CustomisedAwardBatches
        Public AwardBatches As ObsaTo.Core.CustomisedAwardBatches
        Public SiteNames As System.Collections.Generic.List(Of String)

        'Returned values
        Public [Error] As String
        Public Success As Boolean

        Public ApiClient As ObsaTo.Core
    End Class


    ''' <summary>
    ''' Fills a fresh ReadRequest instead of the incoming one, so the result's SiteName is "" and
    ''' its ApiClient is Nothing. Callers read only Success, Awards and Error from it.
    ''' </summary>
    Private Function ReadAwardsRoutine(updatePercentage As _comodLockForm.delUpdatePercentage, request As ReadRequest) As ReadRequest
        Dim result As New ReadRequest
        result.Success = request.ApiClient.GetCustomisedAwards(request.SiteName, result.Awards, result.Error)
        Return result
    End Function

    ''' <summary>
    ''' Same shape as ReadAwardsRoutine, but the result carries AwardBatches, and the callers read
    ''' only that field on success.
    ''' </summary>
    Private Function ReadAwardBatchesRoutine(updatePercentage As _comodLockForm.delUpdatePercentage, request As ReadRequest) As ReadRequest
        Dim result As New ReadRequest
        result.Success = request.ApiClient.GetCustomisedAwardBatches(request.SiteName, result.AwardBatches, result.Error)
        Return result
    End Function

    Private Function WriteAwardsRoutine(updatePercentage As _comodLockForm.delUpdatePercentage, request As WriteRequest) As WriteRequest
        Dim newRequest As New WriteRequest
        ' The awards replace passes the SiteNames list along with SiteName, and the result of
        ' GetAuditDescription() goes first.
        request.Success = request.ApiClient.ReplaceCustomisedAwards(GetAuditDescription(), request.SiteName, request.SiteNames, request.Awards, request.Error)
        Return request
    End Function

    Private Function WriteAwardBatchesRoutine(updatePercentage As _comodLockForm.delUpdatePercentage, request As WriteRequest) As WriteRequest
        Dim newRequest As New WriteRequest
        ' Unlike the awards write, the batch replace is given no SiteNames list.
        request.Success = request.ApiClient.ReplaceCustomisedAwardBatches(GetAuditDescription(), request.SiteName, request.AwardBatches, request.Error)
        Return request
    End Function

    ''' <summary>
    ''' Example: if GetCustomisedAwards fails and SuppressAllErrorMessages is False, result.Error is
    ''' shown in a message box captioned with the assembly name and False is returned.
    ''' outCustomisedAwardGroups then keeps whatever the caller passed in.
    ''' </summary>
    Public Function Read(Form As System.Windows.Forms.Form, SiteName As String, ByRef outCustomisedAwardGroups As ObsaTo.Core.CustomisedAwards, Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim request As New ReadRequest
        request.SiteName = SiteName
        ' The form-based overloads always use the module's shared BridaToAPIv2_0 client. The
        ' overloads taking WL let the caller supply the client.
        request.ApiClient = BridaToAPIv2_0

        Dim result As ReadRequest = _comodLockForm.DoProcess(Form, AddressOf ReadAwardsRoutine, request, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        ' Checked before Success, because reading a field of a Nothing result would throw.
        If result Is Nothing = True Then
            Return False
        End If

        If result.Success = True Then
            outCustomisedAwardGroups = result.Awards
            Return True
        End If

        If SuppressAllErrorMessages = True Then
            Return False
        End If

        WelroDex.MessageBox.modMessageBox.Show(Form, result.Error, My.Application.Info.AssemblyName)
        Return False
    End Function

    ''' <summary>
    ''' Batch counterpart of the form Read. The out parameter holds CustomisedAwardBatches despite
    ''' its name.
    ''' </summary>
    Public Function ReadBatches(Form As System.Windows.Forms.Form, SiteName As String, ByRef outCustomisedAwardGroups As ObsaTo.Core.CustomisedAwardBatches, Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim request As New ReadRequest
        request.SiteName = SiteName
        request._isBatch = True
        request.ApiClient = BridaToAPIv2_0

        Dim result As ReadRequest = _comodLockForm.DoProcess(Form, AddressOf ReadAwardBatchesRoutine, request, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If result Is Nothing = True Then
            Return False
        End If

        If result.Success = True Then
            outCustomisedAwardGroups = result.AwardBatches
            Return True
        End If

        If SuppressAllErrorMessages = True Then
            Return False
        End If

        WelroDex.MessageBox.modMessageBox.Show(Form, result.Error, My.Application.Info.AssemblyName)
        Return False
    End Function

    Public Function Read(WL As ObsaTo.Core, siteName As String, ByRef outCustomisedAwards As ObsaTo.Core.CustomisedAwards, ByRef outError As String) As Boolean
        Dim request As New ReadRequest
        request.SiteName = siteName
        request.ApiClient = WL

        ' With no form, DoProcess gets Nothing, ReEnableControlsOnSuccess fixed to True and
        ' SuppressAllErrorMessages fixed to False. Failure text reaches the caller through
        ' outError rather than a message box here.
        Dim result As ReadRequest = _comodLockForm.DoProcess(Nothing, AddressOf ReadAwardsRoutine, request, "", "", False, True, False)

        If result Is Nothing = True Then
            Return False
        End If

        If result.Success = True Then
            outCustomisedAwards = result.Awards
            Return True
        End If

        ' outError is assigned only on an API failure. If DoProcess returns Nothing, the caller's
        ' value is left as it was, so callers should initialise it before the call.
        outError = result.Error
        Return False
    End Function

    Public Function ReadBatches(WL As ObsaTo.Core, SiteName As String, ByRef outCustomisedAwardBatches As ObsaTo.Core.CustomisedAwardBatches, ByRef outError As String) As Boolean
        Dim request As New ReadRequest
        request.SiteName = SiteName
        request._isBatch = True
        request.ApiClient = WL


        Dim result As ReadRequest = _comodLockForm.DoProcess(Nothing, AddressOf ReadAwardBatchesRoutine, request, "", "", False, True, False)

        If result Is Nothing = True Then
            Return False
        End If

        If result.Success = True Then
            outCustomisedAwardBatches = result.AwardBatches
            Return True
        End If

        outError = result.Error
        Return False
    End Function

    ''' <summary>
    ''' Returns True only when ReplaceCustomisedAwards reports success. CustomisedAwards and
    ''' SiteNames go to the API exactly as received.
    ''' </summary>
    Public Function Write(WL As ObsaTo.Core, SiteName As String, SiteNames As List(Of String), CustomisedAwards As ObsaTo.Core.CustomisedAwards, ByRef outError As String) As Boolean
        Dim request As New WriteRequest
        request.SiteName = SiteName
        request.SiteNames = SiteNames
        request.Awards = CustomisedAwards
        request.ApiClient = WL

        Dim result As WriteRequest = _comodLockForm.DoProcess(Nothing, AddressOf WriteAwardsRoutine, request, "", "", False, True, False)

        If result Is Nothing = True Then
            Return False
        End If

        If result.Success = True Then
            Return True
        End If

        outError = result.Error
        Return False
    End Function

    ''' <summary>
    ''' Mirrors Write for award batches. No site list is taken, and the batches are sent unchanged
    ''' to ReplaceCustomisedAwardBatches.
    ''' </summary>
    Public Function WriteBatches(WL As ObsaTo.Core, SiteName As String, CustomisedAwardBatches As ObsaTo.Core.CustomisedAwardBatches, ByRef outError As String) As Boolean
        Dim request As New WriteRequest
        request.SiteName = SiteName
        request.AwardBatches = CustomisedAwardBatches
        request.ApiClient = WL

        Dim result As WriteRequest = _comodLockForm.DoProcess(Nothing, AddressOf WriteAwardBatchesRoutine, request, "", "", False, True, False)

        If result Is Nothing = True Then
            Return False
        End If

        If result.Success = True Then
            Return True
        End If

        outError = result.Error
        Return False
    End Function

End Module
End Namespace
