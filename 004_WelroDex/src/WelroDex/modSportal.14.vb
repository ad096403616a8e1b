' Answers site questions for the portal and sends mail on a site's behalf. The flag checks go
' through SiteUsingPortal or LoadSiteInfo and then read the shared SportalSiteRec, so each result
' depends on that record having been loaded for the site asked about. Site and user codes come
' from the session user name or from _comodFiles.Access. Mail goes out in one of two ways: as an
' encoded API query through clsSportalAPI, or through clsEmailSend, which AuditToEmail uses to
' send site audit messages.
Namespace WelroDex
Partial Public Module modSportal

    Public Function SportalUsingAvailability() As Boolean

        ' The site checked is the session's own, from the parameterless CurrentSiteCode.
        ' Availability also needs the site to be live, and both flags must equal "Y".
        If Not SiteUsingPortal(CurrentSiteCode) Then
            Return False
        End If

        Return SportalSiteRec.AvailabilityEnabled = "Y" And SportalSiteRec.SiteIsLive = "Y"

    End Function

    Public Function SitePortalIsLive(ByVal SiteCode As String) As Boolean

        ' A site that is not using the portal is never reported as live, whatever its SiteIsLive
        ' flag holds.
        If Not SiteUsingPortal(SiteCode) Then
            Return False
        End If

        Return SportalSiteRec.SiteIsLive = "Y"

    End Function

    Public Function SiteUsingPortal(ByVal SiteCode As String) As Boolean

        Try
            LoadSiteInfo(SiteCode, Nothing)
        Catch ex As Exception
            ' When loading fails, the answer falls back to the GarviDex.UsePortal setting instead
            ' of the site's SiteEnabled flag.
            Return _comodFiles.GarviDex.UsePortal
        End Try

        ' SportalSiteRec is read only after LoadSiteInfo has run for the code passed, so this
        ' order of steps matters.
        Return SportalSiteRec.SiteEnabled = "Y"

    End Function

    Public Function SiteUsingHosted(ByVal SiteCode As String) As Boolean

        LoadSiteInfo(SiteCode, Nothing)

        Return SportalSiteRec.SiteUsingHosting = "Y"

    End Function

    Public Function CurrentUserCode() As String

        ' With no Access object, the session user name stands in for the user code.
        If _comodFiles.Access Is Nothing Then
            Return Cloud.Session.modSession.Username
        End If

        Return _comodFiles.Access.Username

    End Function

    Public Function CurrentSiteCode(ByVal Sitename As String) As String

        ' Matches on Name and returns that entry's Username. The first match wins, and an unknown
        ' name gives "".
        For i = 0 To _comodFiles.Access.Sites.Count - 1
            If _comodFiles.Access.Sites(i).Name = Sitename Then
                Return _comodFiles.Access.Sites(i).Username
            End If
        Next

        Return ""

    End Function

    Public Function SiteCodeForSportal() As String

        Return WelroDex.Cloud.Session.modSession.Username

    End Function

    Public Sub Send_Emails_ViaSportal(ByVal EmailTo As String, _
                                      ByVal EmailFrom As String, _
                                      ByVal EmailSubject As String, _
                                      ByVal EmailBody As String, _
                                      ByVal DisableChangesToDataOnServer As Boolean)

        ' When a caller asks not to change server data, no email is sent unless
        ' OverrideDisableChangesToDataOnServer is set.
        If (DisableChangesToDataOnServer = True) And (OverrideDisableChangesToDataOnServer = False) Then
            Return
        End If

        Dim ReturnedValue As Object = vbNullString

        Dim MyAPI As New clsSportalAPI(WhichSportalServer, True)

        Dim myCall As String = "action?object=basics&called_from_editor=Yes&switch_to_garvidex=Yes&process_psuedo_root=Yes&method=email_send&load_types=Addressee&pass_type=url%3Dscript%2Fwages.pl"
        ' The call type follows a Chr(254) delimiter, which keeps it apart from the query text.
        myCall = myCall + Chr(254) + clsSportalAPI_Base.eApiCallType.Method.ToString

        ' Each field is URL-encoded, so characters such as & or = in the addresses, subject or
        ' body cannot split the query.
        myCall = myCall & "&de_name=" & modSportalAPI_44.URLEncode(" ")
        myCall = myCall & "&de_parentid=" & modSportalAPI_44.URLEncode("1")
        myCall = myCall & "&de_fullname=" & modSportalAPI_44.URLEncode("1")
        myCall = myCall & "&de_addressees=" & modSportalAPI_44.URLEncode(EmailTo)
        myCall = myCall & "&de_sender=" & modSportalAPI_44.URLEncode(EmailFrom)
        myCall = myCall & "&de_subject=" & modSportalAPI_44.URLEncode(EmailSubject)
        myCall = myCall & "&de_body=" & modSportalAPI_44.URLEncode(EmailBody)

        ' Adds a stamp of day, month, two-digit year, hour and minute: ten digits that change once
        ' a minute.
        myCall = myCall & "&acentcodenoumspsn=" & Now.ToString("ddMMyyHHmm")

        ' A String or Byte() reply ends the loop; any other reply ends the send. Byte replies are
        ' decoded as UTF-8, so ReturnedValue leaves the loop as a String.
        Do
            ReturnedValue = MyAPI.RunAPIQuery(myCall)

        Select Case True

            Case TypeOf (ReturnedValue) Is String
                Exit Do

            Case TypeOf (ReturnedValue) Is System.Byte()
                ReturnedValue = System.Text.Encoding.UTF8.GetString(ReturnedValue)
                Exit Do

            Case Else
                Return

        End Select
        Loop

        If ReturnedValue Is Nothing Then
            Stop
        End If

        If ReturnedValue.GetType Is GetType(System.Byte()) Then
            ReturnedValue = System.Text.Encoding.UTF8.GetString(ReturnedValue)
        End If

    End Sub

    Public Sub AuditToEmail(ByVal comment As String, Optional ByVal forceAuditForSiteCode As String = "")

        Dim Recents As New List(Of String)

        ' Without a site code, nothing is sent.
        If forceAuditForSiteCode = "" Then
            Return
        End If

        Recents.Add(forceAuditForSiteCode)

        If Recents.Count > 0 Then
            For Each R In Recents
                ' The code is trimmed and then prefixed, so " 42 " becomes "MS42".
                Dim MSCode As String = "MS" & R.Trim
                ' The subject is plain text naming the site.
                Dim CallID = "BridaTo Cloud Roster - Site " & MSCode
                ' Sent to AuditEmailTo with the comment as the body, no attachments and no CC or
                ' BCC.
                Send_EmailsAndAttachments(AuditEmailTo, "noreply@rostermail.example", CallID, comment, New List(Of String), "", "")
            Next
            Return
        End If

    End Sub

    Public Sub Send_EmailsAndAttachments(ByVal EmailTo As String, _
                                         ByVal EmailFrom As String, _
                                         ByVal EmailSubject As String, _
                                         ByVal EmailBody As String, _
                                         ByVal Attachments As List(Of String), _
                                         Optional ByVal CCTo As String = "", _
                                         Optional ByVal BCCTo As String = "")

        ' All fields are copied onto one clsEmailSend before SendEmail runs.
        Dim Mail As New clsEmailSend
        With Mail
            .emailAttachments = Attachments
            .toEmail = EmailTo
            .subject = EmailSubject
            .emailBody = EmailBody
            .ccEmail = CCTo
            .bccEmail = BCCTo
            .fromEmail = EmailFrom
        End With

        Mail.SendEmail()

    End Sub

    ''' <summary>The code of the site signed in to: the session's user name.</summary>
    Public Function CurrentSiteCode() As String
        ' Gives the same value as SiteCodeForSportal. Unlike the overload that takes a site name,
        ' it never reads Access.Sites.
        Return SiteCodeForSportal()
    End Function
End Module
End Namespace
