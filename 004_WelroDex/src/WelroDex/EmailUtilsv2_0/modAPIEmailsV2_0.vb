Namespace WelroDex.EmailUtilsv2_0


''' <summary>
''' Emailing module: interfaces to BridaToAPI v2+ for managed emailing.
''' </summary>
Public Module modAPIEmailsv2_0
    ''' <summary>
    ''' Data item to send over the parameterised Send process.
    ''' </summary>
    ''' <remarks></remarks>
    Private Class Details

        Public SiteName As String
        Public Email As ObsaTo.Core.EmailMessage
        Public ErrorMessage As String
        Public Success As Boolean
        Public Api As ObsaTo.Core
        Public UnsubscribeGroupId As Long = 0

    End Class
    ''' <summary>
    ''' Send a BridaToAPI message with the given API (execute the API).
    ''' </summary>
    ''' <param name="BridaToAPIv2_0">Executing API.</param>
    ''' <param name="SiteName">BridaTo site to send to.</param>
    ''' <param name="Email">Email to send.</param>
    ''' <param name="outError">(Out)error result.</param>
    ''' <param name="UnsubscribeGroupId">For unsubscription-enabled annoucements, the group-list id to unsubscribe from,
    ''' 0 for no unsubscrbe support.</param>
    ''' <returns>Whether or not the send operation succeeded, an email cannot be sent for whatever reason.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function Send(ByVal BridaToAPIv2_0 As ObsaTo.Core,
                         ByVal SiteName As String,
                         ByVal Email As ObsaTo.Core.EmailMessage,
                         ByRef outError As String, Optional ByVal UnsubscribeGroupId As Long = 0) As Boolean

        Dim Details As New Details()
        Details.UnsubscribeGroupId = UnsubscribeGroupId


        Dim IsOk As Boolean
        Details.SiteName = SiteName


        Details.Email = Email


        Details.Api = BridaToAPIv2_0
        ' DoProcess runs the private Send overload with Details and hands back what it returns.
        Dim LDets As Details = _comodLockForm.DoProcess(Nothing, AddressOf Send, Details, "", "", False, True, False)

        ' A Nothing result returns False and leaves outError unchanged.
        If LDets Is Nothing Then
            IsOk = False
            GoTo subReturn
        Else


            If LDets.Success = True Then
                Return True
            End If
        End If


        ' Only reached when the send reported failure.
        outError = LDets.ErrorMessage

        Return False
subReturn:

        Return IsOk
    End Function
    ''' <summary>
    ''' Performs a Send over the set of emails, stopping at the first that fails.
    ''' </summary>
    Public Function Send(ByVal BridaToAPIv2_0 As ObsaTo.Core,
                         ByVal SiteName As String,
                         ByVal Emails As List(Of ObsaTo.Core.EmailMessage),
                         ByRef outError As String, Optional ByVal UnsubscribeGroupId As Long = 0) As Boolean
        Dim stMaxI As Integer
        stMaxI = Emails.Count - 1
        Dim i As Integer

        For i = 0 To stMaxI
            If Send(BridaToAPIv2_0, SiteName, Emails(i), outError, UnsubscribeGroupId) = False Then
                Return False

            End If
        Next
        Return True
    End Function
    '''<summary>
    ''' Sends the email through the API.
    ''' </summary>
    Private Function Send(ByVal Updt As _comodLockForm.delUpdatePercentage, ByVal Details As Details) As Details
        Dim Result As New Details()
        With Details.Email
            ' A group id of zero keeps whatever UnsubscribeGroupId the message already carries.
            If Details.UnsubscribeGroupId = 0 Then
                GoTo subNoUnsubscribeNote

            End If
            .UnsubscribeGroupId = Details.UnsubscribeGroupId


subNoUnsubscribeNote:

            ' The sender address is always forced to string table entry 6004.
            If .From <> Global.StringTable.StringTable.GetMessageText(6004) Then
                .From = Global.StringTable.StringTable.GetMessageText(6004)
            End If

            Dim Footer As String
            Footer = Global.StringTable.StringTable.GetMessageText(6054)
            Footer &= Global.StringTable.StringTable.GetMessageText(6192)
            Footer &= Global.StringTable.StringTable.GetMessageText(6334)
            Footer &= Global.StringTable.StringTable.GetMessageText(6394)
            Footer &= Global.StringTable.StringTable.GetMessageText(6670)
            ' The footer is appended on every call, so a message passed through twice gets it
            ' twice.
            .HTMLBody &= Footer


        End With

        Dim Res As ObsaTo.Core.Result(Of ObsaTo.Core.EmailMessage) = Nothing
        ' Only the success flag and error text are kept; the Res returned by SendEmail is not
        ' used.
        Result.Success = Details.Api.SendEmail(Details.SiteName, Details.Email, Res, Result.ErrorMessage)

        Return Result

    End Function
End Module
End Namespace
