' Each public function runs one link, unlink or token call on the API core held in
' _comodMain.BridaToAPIv2_0, and the work goes through _comodLockForm.DoProcess with the caller's
' form. The inputs travel into the worker lambda in an AuthRequest state object. The lambda builds
' a second, fresh AuthRequest and fills Succeeded, Message and any token fields through ByRef
' arguments to the core. The returned object is cast back: Nothing gives False, success copies the
' outputs into the caller's ByRef parameters, and failure shows the core's message unless errors
' are suppressed.
Option Explicit On

Imports ObsaTo
Imports WelroDex.MessageBox

Namespace WelroDex.OAuthUtilsv2_0
    Public Module modAPIOAuthv2_0

        ''' <summary>
        ''' Serves two roles in every call. The instance passed to DoProcess carries the inputs, and
        ''' the one the lambda returns carries the outputs. Input fields are never copied into the
        ''' output instance, so after DoProcess only Succeeded, Message and the token fields of the
        ''' result are meaningful.
        ''' </summary>
        Private Class AuthRequest
            Public SiteName As String
            Public Message As String
            Public Succeeded As Boolean
            Public AuthRequired As Boolean
            Public AuthURL As String
            Public AccessToken As String
            Public AccessID As String
            Public AccessSecret As String
            Public LegalName As String
            ''' <summary>
            ''' Starts as an empty string rather than Nothing. A result instance therefore holds a
            ''' non-Nothing tenant id unless the core's GetXeroToken call assigns another value.
            ''' </summary>
            Public OAuth2TenantId As String = ""
            ''' <summary>
            ''' Set from _comodMain.BridaToAPIv2_0 when the public function builds the state object.
            ''' The lambda then calls the core that was current at that moment instead of reading
            ''' the global itself.
            ''' </summary>
            Public ApiCore As ObsaTo.Core
            ''' <summary>
            ''' ForTesting and ForNewZealand are read only by GetIPayrollToken. Every other call
            ''' leaves them at False.
            ''' </summary>
            Public ForTesting As Boolean = False
            Public ForNewZealand As Boolean = False
        End Class

        ''' <summary>
        ''' Returns True only when the core reports success. A Nothing result from DoProcess or a
        ''' failed unlink returns False. ReEnableControlsOnSuccess and SuppressAllErrorMessages are
        ''' both forwarded to DoProcess, and SuppressAllErrorMessages also decides whether this
        ''' function shows its own message box.
        ''' </summary>
        Public Function UnlinkFromMYOB(ByVal Form As Form, ByVal SiteName As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ' ret.Message is passed ByRef, so any text the core writes lands in the result
                    ' object and can be shown after DoProcess returns.
                    ret.Succeeded = MyStateData.ApiCore.UnlinkFromMYOB(MyStateData.SiteName, ret.Message)

                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            ' DoProcess hands back an Object, which is cast to AuthRequest. When it is Nothing,
            ' the function returns False without any message box, even when
            ' SuppressAllErrorMessages is False. This check must come before result.Succeeded is
            ' read.
            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                Return True
            End If

            ' With suppression on, a failure is reported only through the False return. Otherwise
            ' the core's message is shown with the assembly name as the caption.
            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' Like UnlinkFromMYOB, but the state object also carries AuthURL and AccessID. The core
        ''' needs both to identify which connection to unlink.
        ''' </summary>
        Public Function UnlinkFromMYOBAdvanced(ByVal Form As Form, ByVal SiteName As String, ByVal AuthURL As String, ByVal AccessID As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ' The lambda reads all three inputs from MyStateData and never from the outer
                    ' parameters. This keeps the worker dependent only on the state object
                    ' DoProcess passes in.
                    ret.Succeeded = MyStateData.ApiCore.UnlinkFromMYOBAdvanced(MyStateData.SiteName, MyStateData.AuthURL, MyStateData.AccessID, ret.Message)

                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .AuthURL = AuthURL, .AccessID = AccessID, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' Same flow as UnlinkFromMYOB, but it calls the core's UnlinkFromXero. Only SiteName and
        ''' the core travel in the state object.
        ''' </summary>
        Public Function UnlinkFromXero(ByVal Form As Form, ByVal SiteName As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ret.Succeeded = MyStateData.ApiCore.UnlinkFromXero(MyStateData.SiteName, ret.Message)

                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' Same flow as UnlinkFromMYOB, but it calls the core's UnlinkFromReckon with SiteName
        ''' alone.
        ''' </summary>
        Public Function UnlinkFromReckon(ByVal Form As Form, ByVal SiteName As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ret.Succeeded = MyStateData.ApiCore.UnlinkFromReckon(MyStateData.SiteName, ret.Message)

                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' Same flow as UnlinkFromMYOB, but it calls the core's UnlinkFromIPayroll with SiteName
        ''' alone.
        ''' </summary>
        Public Function UnlinkFromIPayroll(ByVal Form As Form, ByVal SiteName As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ret.Succeeded = MyStateData.ApiCore.UnlinkFromIPayroll(MyStateData.SiteName, ret.Message)

                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' Fetches the Xero token details for SiteName. The six ByRef outputs are assigned only
        ''' when the call succeeds. On failure or a Nothing result, they keep whatever the caller
        ''' passed in. For example, a caller that preset outAccessToken to "" still sees "" after a
        ''' failed call.
        ''' </summary>
        Public Function GetXeroToken(ByVal Form As Form, ByVal SiteName As String, ByRef outAuthRequired As Boolean, ByRef outAuthURL As String, ByRef outAccessToken As String, ByRef outAccessTokenSecret As String, ByRef outLegalName As String, ByRef outOAuth2TenantId As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ' The core fills AuthRequired, AuthURL, AccessToken, AccessSecret, LegalName,
                    ' OAuth2TenantId and Message in that argument order. These are fields of ret
                    ' passed ByRef, so the writes go straight into the result object.
                    ret.Succeeded = MyStateData.ApiCore.GetXeroToken(MyStateData.SiteName, ret.AuthRequired, ret.AuthURL, ret.AccessToken, ret.AccessSecret, ret.LegalName, ret.OAuth2TenantId, ret.Message)

                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                ' Success and AuthRequired are separate flags. A True return can still come with
                ' outAuthRequired set to True, so callers must check both values.
                outAuthRequired = result.AuthRequired
                outAuthURL = result.AuthURL

                outAccessToken = result.AccessToken
                outAccessTokenSecret = result.AccessSecret

                outLegalName = result.LegalName
                ' Receives the empty-string default from the field initialiser unless the core's
                ' GetXeroToken writes a different value.
                outOAuth2TenantId = result.OAuth2TenantId

                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' Fetches the MYOB token for SiteName. It has only three outputs: AuthRequired, AuthURL
        ''' and AccessToken. These are copied to the ByRef parameters only on success, and failures
        ''' follow the same message rules as the other functions.
        ''' </summary>
        Public Function GetMYOBToken(ByVal Form As Form, ByVal SiteName As String, ByRef outAuthRequired As Boolean, ByRef outAuthURL As String, ByRef outAccessToken As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ret.Succeeded = MyStateData.ApiCore.GetMYOBToken(MyStateData.SiteName, ret.AuthRequired, ret.AuthURL, ret.AccessToken, ret.Message)

                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                ' Copies happen only inside this branch. A caller that ignores the False return
                ' would read its own unchanged variables, not partial results.
                outAuthRequired = result.AuthRequired
                outAuthURL = result.AuthURL
                outAccessToken = result.AccessToken

                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' Fetches the Reckon token for SiteName. Its state, outputs and failure handling match
        ''' GetMYOBToken, and only the core method called differs.
        ''' </summary>
        Public Function GetReckonToken(ByVal Form As Form, ByVal SiteName As String, ByRef outAuthRequired As Boolean, ByRef outAuthURL As String, ByRef outAccessToken As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ret.Succeeded = MyStateData.ApiCore.GetReckonToken(MyStateData.SiteName, ret.AuthRequired, ret.AuthURL, ret.AccessToken, ret.Message)

                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                outAuthRequired = result.AuthRequired
                outAuthURL = result.AuthURL
                outAccessToken = result.AccessToken

                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' The AuthURL parameter is an input carried in the state object, while outAuthURL is read
        ''' from the separate result instance. The returned URL is therefore whatever the core
        ''' wrote, and it may differ from the one passed in.
        ''' </summary>
        Public Function GetMYOBAdvancedToken(ByVal Form As Form, ByVal SiteName As String, ByVal AuthURL As String, ByVal AccessID As String, ByVal AccessSecret As String, ByRef outAuthRequired As Boolean, ByRef outAuthURL As String, ByRef outAccessToken As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ' AccessSecret is supplied to the core as an input here. It is not among the
                    ' outputs copied back to the caller.
                    ret.Succeeded = MyStateData.ApiCore.GetMYOBAdvancedToken(MyStateData.SiteName, MyStateData.AuthURL, MyStateData.AccessID, MyStateData.AccessSecret, ret.AuthRequired, ret.AuthURL, ret.AccessToken, ret.Message)
                    Return ret
                End Function, New AuthRequest With {.AuthURL = AuthURL, .AccessID = AccessID, .AccessSecret = AccessSecret, .SiteName = SiteName, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                outAuthRequired = result.AuthRequired
                outAuthURL = result.AuthURL
                outAccessToken = result.AccessToken

                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

        ''' <summary>
        ''' Fetches the iPayroll token. ForTesting and ForNewZealand ride in the state object and
        ''' are handed to the core unchanged. For example, passing True and False produces a core
        ''' call with those same two values after SiteName.
        ''' </summary>
        Public Function GetIPayrollToken(ByVal Form As Form, ByVal SiteName As String, ByVal ForTesting As Boolean, ByVal ForNewZealand As Boolean, ByRef outAuthRequired As Boolean, ByRef outAuthURL As String, ByRef outAccessToken As String, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim result As AuthRequest = DirectCast(_comodLockForm.DoProcess(Form,
                Function(updatePercentage As _comodLockForm.delUpdatePercentage, MyStateData As AuthRequest) As AuthRequest
                    Dim ret As New AuthRequest
                    ret.Succeeded = MyStateData.ApiCore.GetIPayrollToken(MyStateData.SiteName, MyStateData.ForTesting, MyStateData.ForNewZealand, ret.AuthRequired, ret.AuthURL, ret.AccessToken, ret.Message)
                    Return ret
                End Function, New AuthRequest With {.SiteName = SiteName, .ForTesting = ForTesting, .ForNewZealand = ForNewZealand, .ApiCore = _comodMain.BridaToAPIv2_0}, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AuthRequest)

            If result Is Nothing Then Return False

            If result.Succeeded = True Then
                ' As in the other token functions, the three outputs are assigned only here. A
                ' failed call leaves outAuthRequired, outAuthURL and outAccessToken untouched.
                outAuthRequired = result.AuthRequired
                outAuthURL = result.AuthURL
                outAccessToken = result.AccessToken

                Return True
            End If

            If SuppressAllErrorMessages = True Then Return False
            ' Reached only when DoProcess returned a result that reports failure and messages are
            ' not suppressed. The core's text is shown with the assembly name as the caption
            ' before returning False.
            modMessageBox.Show(Form, result.Message, My.Application.Info.AssemblyName)

            Return False

        End Function

    End Module
End Namespace
