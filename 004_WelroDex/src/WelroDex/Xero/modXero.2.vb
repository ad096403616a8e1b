' Helpers for a Xero payroll link. One routine fills the shared Records list from an API response.
' Another gathers tracking categories for department or role mappings, after choosing credentials
' and a company file and, when needed, checking the Xero version. Other routines format dates as
' epoch-millisecond strings, build an X509 certificate from string-table text, and keep requesting
' an OAuth token until no browser authorisation is needed. State shared with other module parts
' includes Records, ClientId, AccessToken, RefreshToken, PendingResponseKey and HasStoredToken,
' plus CheckedVersion and Version in the XeroJSON module.
Imports System.Web
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Security
Imports WelroDex.MessageBox
Imports WelroDex.XeroJSON.modXero
Imports WelroDex.WLP.modWLP

Namespace WelroDex.Xero
Partial Public Module modXero

#Region "API Calling Routines"

    Private Function LoadXeroCategories(ByVal CallingForm As Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef ErrorMessage As String) As Boolean
        Dim xmlNodes As XmlNodeList
        Dim strError As String

        strError = ""
        ' Records is replaced before the call, so a failed or aborted load leaves it empty or
        ' holding only the records read before the failure.
        Records = New List(Of SessionState)
        xmlNodes = Nothing

        If GetAPIResponse(CallingForm, PayrollFormat, LookupString(283078), xmlNodes, StringTable.StringTable.GetMessageText(283102), "", False, strError, False) Then
            For intLoop As Integer = 0 To xmlNodes.Count - 1
                Dim oRecord As New SessionState()

                ' strError is shared by every lookup, so a failed optional field can leave text in
                ' it that is only reported if a later step fails.
                DrillXMLValue(strError, oRecord.FirstBuffer, xmlNodes(intLoop).ChildNodes, LookupString(29224))
                DrillXMLValue(strError, oRecord.SecondBuffer, xmlNodes(intLoop).ChildNodes, LookupString(283200))
                DrillXMLValue(strError, oRecord.ThirdBuffer, xmlNodes(intLoop).ChildNodes, LookupString(283210))
                DrillXMLValue(strError, oRecord.FourthBuffer, xmlNodes(intLoop).ChildNodes, StringTable.StringTable.GetMessageText(283220))
                DrillXMLValue(strError, oRecord.FifthBuffer, xmlNodes(intLoop).ChildNodes, LookupString(283250))
                DrillXMLValue(strError, oRecord.SixthBuffer, xmlNodes(intLoop).ChildNodes, StringTable.StringTable.GetMessageText(283276))

                ' Only this field is mandatory: if it is missing, the load stops at once and
                ' ErrorMessage gets the accumulated error text.
                If Not DrillXMLValue(strError, oRecord.SeventhBuffer, xmlNodes(intLoop).ChildNodes, LookupString(283328)) Then
                    ErrorMessage = strError
                    Return False
                End If

                DrillXMLValue(strError, oRecord.EighthBuffer, xmlNodes(intLoop).ChildNodes, StringTable.StringTable.GetMessageText(283354))

                Dim strStatus As String = ""

                ' A status matching neither Active nor Expired, or an absent status, leaves
                ' CurrentState at whatever the new SessionState holds by default.
                If DrillXMLValue(strError, strStatus, xmlNodes(intLoop).ChildNodes, LookupString(178570)) Then
                    Select Case strStatus
                        Case CategoryFlag.Active.ToString()
                            oRecord.CurrentState = CategoryFlag.Active
                        Case CategoryFlag.Expired.ToString()
                            oRecord.CurrentState = CategoryFlag.Expired
                    End Select
                End If

                Records.Add(oRecord)
            Next

            ' ErrorMessage is only written on failure, so the caller's existing value survives a
            ' successful load.
            Return True
        End If

        ErrorMessage = strError
        Return False
    End Function

#End Region

    Private Function FormatXeroDate(ByVal DateValue As Date) As String
        Dim strMilliseconds As String
        Dim tsSinceEpoch As TimeSpan
        ' Subtract ignores DateTimeKind, so a local date is measured as if it were UTC. For
        ' example, 2 January 1970 00:00 gives 86400000 milliseconds.
        tsSinceEpoch = DateValue.Subtract(New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc))

        ' Truncate drops the fraction toward zero, so 1.9 ms becomes 1 and pre-1970 dates give
        ' negative values.
        strMilliseconds = CStr(Math.Truncate(tsSinceEpoch.TotalMilliseconds))

        Return (LookupString(283386) & strMilliseconds & LookupString(283404))
    End Function
    ''' <summary>
    ''' Returns True without assigning outTrackCats when Xero is not in use or neither department
    ''' nor role mapping is on. The caller must not rely on outTrackCats being set in those cases.
    ''' </summary>
    Public Function GetTrackingCategoriesIfRequired(ByVal Form As Form, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal Store As String, ByRef outTrackCats As List(Of clsPayCat)) As Boolean
        Dim UserID As String
        Dim ValidRoster As String
        Dim Password As String
        Dim intStoresLoop As Integer
        Dim strCompanyFile As String
        Dim frmCredentials As frmPromptCred
        Dim oTrackCats As List(Of WelroDex.XeroJSON.modXero.clsPayCat)
        Dim intTrackCatsloop As Integer

        If UsingXero(RunningParallel) Then
            If Mappings.ByDepartment OrElse Mappings.ByRole Then
                outTrackCats = New List(Of clsPayCat)

                UserID = GetUserIDForPayrollSystem(Mappings)
                Password = GetPasswordForPayrollSystem(Mappings)

                ' Credentials entered in the prompt replace the ones stored in the mappings;
                ' cancelling the prompt aborts the whole call.
                If Mappings.PromptCred Then
                    'get the username and password for each store
                    frmCredentials = New frmPromptCred(PayrollFormat)
                    frmCredentials.ShowDialog(Form)

                    If frmCredentials.retCancelled Then
                        Return False
                    End If

                    UserID = frmCredentials.retUserID
                    Password = frmCredentials.retPassword
                End If

                ' With no company files, outTrackCats stays an empty new list and True is returned
                ' without any Xero call.
                If Mappings.CompanyFiles.Count > 0 Then
                    ' The first company file is the fallback when Store is blank or matches no
                    ' SiteName; otherwise the first matching SiteName wins.
                    strCompanyFile = Mappings.CompanyFiles(0).CompanyFile

                    If Store <> "" Then
                        For intStoresLoop = 0 To Mappings.CompanyFiles.Count - 1
                            If Mappings.CompanyFiles(intStoresLoop).SiteName = Store Then
                                strCompanyFile = Mappings.CompanyFiles(intStoresLoop).CompanyFile
                                Exit For
                            End If
                        Next
                    End If

                    ' The form stays disabled with a wait cursor until every exit path below
                    ' restores it; any new return inside this block must do the same.
                    Form.Enabled = False
                    Form.UseWaitCursor = True

                    ValidRoster = ""

                    ' Login details must be set before the version check and the category fetch,
                    ' since both run against this session.
                    SetXeroLoginDetails(Form, PayrollFormat, Store, UserID, Password, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, strCompanyFile)

                    'need to do check of version here, can't easily insert on all places ie. reports, payruns etc .. 23 Aug 2011
                    If WelroDex.XeroJSON.modXero.CheckedVersion = False Then
                        ' CheckedVersion makes the version check run at most once per session.
                        ' Version is read right after, so it needs to have been set by this or an
                        ' earlier check.
                        WelroDex.XeroJSON.modXero.CheckXeroVersion(Form, PayrollFormat, ValidRoster)
                    End If

                    If WelroDex.XeroJSON.modXero.Version = WelroDex.XeroJSON.modXero.enumXeroVersion.NZ Then
                        oTrackCats = New List(Of WelroDex.XeroJSON.modXero.clsPayCat)

                        ' For NZ, categories are fetched by the XeroJSON module into a temporary
                        ' list with False for the flag. The message is shown only if ValidRoster
                        ' has text.
                        If Not WelroDex.XeroJSON.modXero.GetTrackingCategoryAndPayItemDetails(Form, PayrollFormat, Store, UserID, Password, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, strCompanyFile, False, oTrackCats, New List(Of WelroDex.XeroJSON.modXero.clsPayCat), ValidRoster) Then
                            If ValidRoster <> "" Then
                                MessageBox.Show(Form, ValidRoster)
                            End If

                            Form.Enabled = True
                            Form.UseWaitCursor = False

                            Return False
                        End If

                        For intTrackCatsloop = 0 To oTrackCats.Count - 1
                            ' Each entry is copied as a new clsPayCat with the same Name, Type and
                            ' ID, so outTrackCats shares no instances with the temporary list.
                            outTrackCats.Add(New clsPayCat(oTrackCats(intTrackCatsloop).Name, oTrackCats(intTrackCatsloop).Type, oTrackCats(intTrackCatsloop).ID))
                        Next
                    Else
                        ' Other versions fill outTrackCats directly with True for the flag, and
                        ' the message is shown even when ValidRoster is empty.
                        If Not GetTrackingCategoryAndPayItemDetails(Form, PayrollFormat, Store, UserID, Password, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, strCompanyFile, True, outTrackCats, New List(Of clsPayCat), ValidRoster) Then
                            MessageBox.Show(Form, ValidRoster)

                            Form.Enabled = True
                            Form.UseWaitCursor = False

                            Return False
                        End If
                    End If
                End If

                Form.Enabled = True
                Form.UseWaitCursor = False
            End If
        End If

        Return True
    End Function


    Private Function LoadCertificate() As X509Certificate2
        Dim strCertificate As String

        strCertificate = StringTable.StringTable.GetMessageText(283424)

        strCertificate = strCertificate & LookupString(284854)

        strCertificate &= LookupString(286284)

        strCertificate &= StringTable.StringTable.GetMessageText(287714)

        ' The four string-table pieces are joined in this order and decoded as a single Base64
        ' block, so reordering them changes the certificate bytes.
        Return New X509Certificate2(System.Convert.FromBase64String(strCertificate))
    End Function


    Private Function EnsureXeroAuthorised(ByVal CallingForm As Form) As Boolean
        Dim strAuthoriseUrl As String
        Dim blnNeedsAuthorise As Boolean

        blnNeedsAuthorise = False
        strAuthoriseUrl = ""

        ' The loop repeats while blnNeedsAuthorise is still set after a token request, so each
        ' pass follows one browser authorisation.
        Do
            If Not WelroDex.OAuthUtilsv2_0.modAPIOAuthv2_0.GetXeroToken(CallingForm,
                                                                                 ClientId,
                                                                                 blnNeedsAuthorise,
                                                                                 strAuthoriseUrl,
                                                                                 AccessToken,
                                                                                 RefreshToken,
                                                                                 "",
                                                                                 PendingResponseKey, True, False) Then
                Return False
            End If

            If blnNeedsAuthorise Then
                ' Opens the authorisation address with the default shell handler. The OK/Cancel
                ' prompt then holds the loop until the user finishes in the browser.
                System.Diagnostics.Process.Start(strAuthoriseUrl)

                If MessageDialogs.MessageBoxCompat.ShowMessage(CallingForm, LookupString(288528), MsgBoxStyle.OkCancel, Nothing) = DialogResult.Cancel Then
                    Return False
                End If
            End If
        Loop While blnNeedsAuthorise

        ' HasStoredToken only records whether PendingResponseKey holds text after the final
        ' successful token request.
        HasStoredToken = PendingResponseKey <> ""

        Return True
    End Function
End Module
End Namespace
