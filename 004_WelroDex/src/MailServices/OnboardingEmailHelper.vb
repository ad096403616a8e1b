' Builds onboarding HTML email bodies by loading an onboarding configuration and replacing brace
' tokens with staff, site and contact values, and finds staff or onboarding records by email
' address. The welcome and payroll builders load the configuration by reference. The payroll
' builder also calls ReplaceEmailTokens in its section-cutting mode, and inserts the resulting
' staff-information block into its own template. Most builders take the site name from the
' GarviDex site list: by code when more than one site exists, otherwise from the first site. The
' email lookups walk a local staff collection or an API staff list and skip terminated staff,
' while LoadOnboardingStaff reads stored onboarding records for an owner from the database.
Namespace MailServices
Module OnboardingEmailHelper
    ''' <summary>
    ''' Returns the full site name for a code. With one site, the code is ignored and that site's
    ''' name is returned, so single-site setups never depend on the code being valid.
    ''' </summary>
    Public Function ResolveSiteName(ByVal SiteCode As String) As String
        Dim SiteName As String = ""
        If WelroDex._comodFiles.GarviDex.Sites.Count > 1 Then
            SiteName = WelroDex._comodFiles.GarviDex.GetFullSiteName(SiteCode)
        Else
            SiteName = WelroDex._comodFiles.GarviDex.Sites(0).FullSiteName
        End If
        Return SiteName
    End Function

    ''' <summary>
    ''' Fills the site welcome template from the configuration for OnboardRef. Returns an empty
    ''' string when no configuration loads, so callers must treat empty as "nothing to send".
    ''' </summary>
    Public Function BuildWelcomeEmail(ByVal OnboardRef As String, ByVal StaffDets As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo) As String
        Dim PinCode As String, WelcomeHtml As String
        Dim StartDateString As String, SiteFullName As String
        Dim OnBoarding As WelroDex.Staff_OnBoarding.OnBoardingConfig
        OnBoarding = OnBoardingSupport.SportalHelpers.LoadOnBoardingConfig(OnboardRef)
        If OnBoarding Is Nothing = False Then
            WelcomeHtml = OnBoarding.Site_Welcome_email_HTML
            StartDateString = ""
            ' New Date is the default Date value, so a start date that was never set leaves the
            ' token empty. A set date is written as weekday name, two-digit day, full month name
            ' and four-digit year.
            If StaffDets.StartDate <> New Date Then StartDateString = Format(StaffDets.StartDate.Date, "dddd dd MMMM yyyy")

            SiteFullName = ""
            If WelroDex._comodFiles.GarviDex.Sites.Count > 1 Then
                SiteFullName = WelroDex._comodFiles.GarviDex.GetFullSiteName(OnBoarding.SiteCode)
            Else
                SiteFullName = WelroDex._comodFiles.GarviDex.Sites(0).FullSiteName
            End If

            ' Names and PIN are HTML-encoded because they come from staff input. Site, contact and
            ' company values later in this method are inserted as stored.
            WelcomeHtml = WelcomeHtml.Replace("{EMPLOYEE_FNAME}", System.Net.WebUtility.HtmlEncode(StaffDets.FirstName))
            WelcomeHtml = WelcomeHtml.Replace("{EMPLOYEE_LNAME}", System.Net.WebUtility.HtmlEncode(StaffDets.Surname))
            PinCode = System.Net.WebUtility.HtmlEncode(StaffDets.PinCode)
            WelcomeHtml = WelcomeHtml.Replace("{newstaffPinNo}", PinCode)
            'And contact info
            Dim ContactDetails As String
            ' The contact block is an opening text, one wrapped section per site contact, then one
            ' closing text. With zero contacts it is just the opening and closing texts.
            ContactDetails = StringTable.StringTable.GetMessageText(461210)
            For i = 0 To OnBoarding.Site_Contacts.Count - 1
                ContactDetails = ContactDetails & StringTable.StringTable.GetMessageText(33274)
                ContactDetails = ContactDetails & StringTable.StringTable.GetMessageText(461246) & OnBoarding.Site_Contacts(i).Contactname & StringTable.StringTable.GetMessageText(461288)
                ' Each optional line appears only when its field is non-empty. For example, a
                ' contact with only a mobile gets the name line plus one mobile line, while a
                ' contact with phone and email but no mobile gets the name line plus two lines.
                If OnBoarding.Site_Contacts(i).ContactMobile <> "" Then
                    ContactDetails = ContactDetails & StringTable.StringTable.GetMessageText(461310) & OnBoarding.Site_Contacts(i).ContactMobile & "<BR/>"
                End If
                If OnBoarding.Site_Contacts(i).ContactPhoneNumber <> "" Then
                    ContactDetails = ContactDetails & "OnBoarding_Lang.Labels_109 : " & OnBoarding.Site_Contacts(i).ContactPhoneNumber & "<BR/>"
                End If
                If OnBoarding.Site_Contacts(i).ContactEmail <> "" Then
                    ContactDetails = ContactDetails & "OnBoarding_Lang.Labels_110 : " & OnBoarding.Site_Contacts(i).ContactEmail & "<BR/>"
                End If
                ContactDetails = ContactDetails & StringTable.StringTable.GetMessageText(33298)
                ContactDetails = ContactDetails & StringTable.StringTable.GetMessageText(33312)
            Next
            ' The same closing text 33326 also ends the client-prompts block in
            ' ReplaceEmailTokens.
            ContactDetails = ContactDetails & StringTable.StringTable.GetMessageText(33326)

            ' Replacement order matters: tokens replaced after this line are also expanded inside
            ' the inserted contact text. For example, a contact field containing {newstaffsite}
            ' would be turned into the site name.
            WelcomeHtml = WelcomeHtml.Replace("{OnBoarding_Contact_Details}", ContactDetails)
            WelcomeHtml = WelcomeHtml.Replace("{newstaffsite}", SiteFullName)
            WelcomeHtml = WelcomeHtml.Replace("{NewStaffStartDateOn}", StartDateString)
            WelcomeHtml = WelcomeHtml.Replace("{COMPANY_NAME}", OnBoardingSupport.SportalHelpers.AwhSettingText)
            Return WelcomeHtml
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Produces a one-line notice naming the site, resolving the name the same way as
    ''' ResolveSiteName.
    ''' </summary>
    Public Function BuildSiteNotice(ByVal SiteCode As String) As String
        Dim SiteName As String = ""
        If WelroDex._comodFiles.GarviDex.Sites.Count > 1 Then
            SiteName = WelroDex._comodFiles.GarviDex.GetFullSiteName(SiteCode)
        Else
            SiteName = WelroDex._comodFiles.GarviDex.Sites(0).FullSiteName
        End If
        Return "This email is for " & SiteName

    End Function

    ''' <summary>
    ''' Fills the centralised payroll template for OnboardRef and returns an empty string when no
    ''' configuration loads. ParentForm is only passed on to ReplaceEmailTokens, for its message
    ''' dialog.
    ''' </summary>
    Public Function BuildPayrollEmail(ByVal ParentForm As Form, ByVal OnboardRef As String, ByVal StaffDets As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo) As String
        Dim OnBoarding_Replace As String = ""
        Dim OnBoarding As WelroDex.Staff_OnBoarding.OnBoardingConfig = OnBoardingSupport.SportalHelpers.LoadOnBoardingConfig(OnboardRef)
        If OnBoarding Is Nothing = False Then
            Dim PayrollEmailHtml As String = OnBoarding.Centralised_Payroll_Email_HTML
            Dim SiteFullName As String = ""
            Dim StartDateString As String = ""
            ' For a Date, Nothing is the default value, so this has the same test as New Date in
            ' BuildWelcomeEmail.
            If StaffDets.StartDate <> Nothing Then
                StartDateString = StaffDets.StartDate.ToString("dddd dd MMMM yyyy")
            End If
            If WelroDex._comodFiles.GarviDex.Sites.Count > 1 Then
                SiteFullName = WelroDex._comodFiles.GarviDex.GetFullSiteName(OnBoarding.SiteCode)
            Else
                SiteFullName = WelroDex._comodFiles.GarviDex.Sites(0).FullSiteName
            End If
            Dim CP_nam As String = OnBoarding.Centralised_Payroll_Contact.Contactname
            ' First name and surname are joined with a dot and encoded as one value.
            Dim STaff_nam As String = System.Net.WebUtility.HtmlEncode(StaffDets.FirstName & "." & StaffDets.Surname)
            Dim CP_stname As String = SiteFullName
            ' CheckN True makes ReplaceEmailTokens return only the marked section of its filled
            ' template. The configuration is passed in, so it is not reloaded there.
            Dim STaff_Det As String = ReplaceEmailTokens(ParentForm, OnBoarding, StaffDets, True, "")
            ' Takes the email of the first site contact, so the configuration is expected to hold
            ' at least one site contact.
            Dim Site_Contact_nam As String = OnBoarding.Site_Contacts(0).ContactEmail
            ' The chained Replace calls run left to right. STAFF_INFO is inserted before
            ' {CP_CONTACT_EMAIL} is replaced, so that token is also filled inside the staff block.
            OnBoarding_Replace = PayrollEmailHtml.Replace("{CP_CONTACT_NAME}", CP_nam).Replace("{STAFF_NAME}", STaff_nam).Replace("{newstaffsite}", CP_stname).Replace("{STAFF_INFO}", STaff_Det).Replace("{CP_CONTACT_EMAIL}", Site_Contact_nam)
        End If
        Return OnBoarding_Replace
    End Function

    ''' <summary>
    ''' Fills the staff-details template from the YbSettingText setting, not from the configuration,
    ''' with every known token for one staff member. CheckNO overrides the reference used for the
    ''' configuration and the site lookup. CheckN cuts the result down to a marked section.
    ''' </summary>
    Public Function ReplaceEmailTokens(ByVal ParentForm As Form, ByVal OnBoarding As WelroDex.Staff_OnBoarding.OnBoardingConfig, ByVal StaffDets As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo, Optional ByVal CheckN As Boolean = False, Optional ByVal CheckNO As String = "") As String
        Dim RetrievedMatchingStaffMember As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo = Nothing
        Dim OnBoarding_Replace As String
        Dim OnBoardingRef As String = ""

        ' An empty CheckNO falls back to the Sportal site code. That reference is used both to
        ' load a missing configuration and to find the site name below.
        If CheckNO <> "" Then
            OnBoardingRef = CheckNO
        Else
            OnBoardingRef = WelroDex.modSportal.SiteCodeForSportal()
        End If
        If OnBoarding Is Nothing Then
            OnBoarding = OnBoardingSupport.SportalHelpers.LoadOnBoardingConfig(OnBoardingRef)
        End If
        ' Without a configuration the user sees a dialog on ParentForm, and the caller receives an
        ' empty string.
        If OnBoarding Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, "Erroneous Call for site information", MsgBoxStyle.OkOnly, Nothing)
            Return ""
        End If

        OnBoarding_Replace = OnBoardingSupport.SportalHelpers.YbSettingText
        Dim TempFolder As String = System.IO.Path.GetTempPath()
        RetrievedMatchingStaffMember = StaffDets

        Dim SiteFullName As String = ""
        ' The site is found by its position in the site list for the reference; when the reference
        ' is not in the list, the first site's name is used.
        Dim IndexOfSiteForcode As Integer = WelroDex._comodFiles.GarviDex.Sites.IndexOf(OnBoardingRef)
        If IndexOfSiteForcode >= 0 Then
            SiteFullName = WelroDex._comodFiles.GarviDex.Sites(IndexOfSiteForcode).FullSiteName
        Else
            SiteFullName = WelroDex._comodFiles.GarviDex.Sites(0).FullSiteName
        End If

        ' Every true/false field below uses the same pair of message texts, 23304 for true and
        ' 23166 for false. Here, non-payroll staff get 23304.
        If RetrievedMatchingStaffMember.NonPayrollStaff Then
            OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462066), StringTable.StringTable.GetMessageText(23304))
        Else
            OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462066), StringTable.StringTable.GetMessageText(23166))
        End If
        OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_SITE_FROM_PIN}", SiteFullName)
        OnBoarding_Replace = OnBoarding_Replace.Replace("{EMPLOYEE_FNAME}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.FirstName))
        OnBoarding_Replace = OnBoarding_Replace.Replace("{EMPLOYEE_LNAME}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.Surname))
        OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_ADDRESS}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.Address))
        ' A default DOB is shown as message text 245772 instead of a formatted date. A set DOB
        ' uses the format string held in message text 17108.
        If RetrievedMatchingStaffMember.DOB <> Nothing Then
            OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_DOB}", RetrievedMatchingStaffMember.DOB.ToString(StringTable.StringTable.GetMessageText(17108)))
        Else
            OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_DOB}", StringTable.StringTable.GetMessageText(245772))
        End If
        OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_EMAIL}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.EmployeeEmail))
        OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_MOBILE}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.MobileNumber))
        OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_HOMEPHONE}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.HomePhNumber))
        ' An unset start date clears the token. A set one uses the format string in message text
        ' 88970, which can differ from the fixed format in BuildWelcomeEmail.
        If RetrievedMatchingStaffMember.StartDate = Nothing Then
            OnBoarding_Replace = OnBoarding_Replace.Replace("{NewStaffStartDateOn}", "")
        Else
            OnBoarding_Replace = OnBoarding_Replace.Replace("{NewStaffStartDateOn}", RetrievedMatchingStaffMember.StartDate.ToString(StringTable.StringTable.GetMessageText(88970)))
        End If
        OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_PAY_GROUP}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.PayGroup))

        ' Without an emergency contact, all five emergency tokens are still replaced with empty
        ' text, so no raw placeholders remain in the output.
        If RetrievedMatchingStaffMember.NOKContactInfo Is Nothing = False Then
            OnBoarding_Replace = OnBoarding_Replace.Replace("{EMERG_CONTACT_NAME}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.NOKContactInfo.Contactname))
            OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462248), System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.NOKContactInfo.ContactAddress))
            OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462276), System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.NOKContactInfo.ContactMobile))
            OnBoarding_Replace = OnBoarding_Replace.Replace("{EMERG_Contact_Number}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.NOKContactInfo.ContactPhoneNumber))
            OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_RELATIONSHIP_TO_CONTACT}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.NOKContactInfo.ContactRelationship))
        Else
            OnBoarding_Replace = OnBoarding_Replace.Replace("{EMERG_CONTACT_NAME}", "")
            OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462248), "")
            OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462276), "")
            OnBoarding_Replace = OnBoarding_Replace.Replace("{EMERG_Contact_Number}", "")
            OnBoarding_Replace = OnBoarding_Replace.Replace("{STAFF_RELATIONSHIP_TO_CONTACT}", "")
        End If

        OnBoarding_Replace = OnBoarding_Replace.Replace("{BSB}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.Bank1_BSB))
        OnBoarding_Replace = OnBoarding_Replace.Replace("{BANK_ACCOUNT}", System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.Bank1_AccountNumber))
        OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462392), System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.Bank2_BSB))
        OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462408), System.Net.WebUtility.HtmlEncode(RetrievedMatchingStaffMember.Bank2_AccountNumber))
        OnBoarding_Replace = OnBoarding_Replace.Replace("{TFN/SFNSTATUS}", If(RetrievedMatchingStaffMember.HasTFN, StringTable.StringTable.GetMessageText(23304), StringTable.StringTable.GetMessageText(23166)))
        OnBoarding_Replace = OnBoarding_Replace.Replace(StringTable.StringTable.GetMessageText(462444), If(RetrievedMatchingStaffMember.HasSFN, StringTable.StringTable.GetMessageText(23304), StringTable.StringTable.GetMessageText(23166)))

        ' The declaration counts as supplied only when an attachment object exists and it names a
        ' stored file. A missing attachment and an empty file name both give 23166.
        If RetrievedMatchingStaffMember.TFNDeclarationAttachment IsNot Nothing AndAlso RetrievedMatchingStaffMember.TFNDeclarationAttachment.FileStoreFile <> "" Then
            OnBoarding_Replace = OnBoarding_Replace.Replace("{TFN_ACCOUNT}", StringTable.StringTable.GetMessageText(23304))
        Else
            OnBoarding_Replace = OnBoarding_Replace.Replace("{TFN_ACCOUNT}", StringTable.StringTable.GetMessageText(23166))
        End If
        If RetrievedMatchingStaffMember.SFNDeclarationAttachment IsNot Nothing AndAlso RetrievedMatchingStaffMember.SFNDeclarationAttachment.FileStoreFile <> "" Then
            OnBoarding_Replace = OnBoarding_Replace.Replace("{SFN_ACCOUNT}", StringTable.StringTable.GetMessageText(23304))
        Else
            OnBoarding_Replace = OnBoarding_Replace.Replace("{SFN_ACCOUNT}", StringTable.StringTable.GetMessageText(23166))
        End If

        Dim PromptsReplacement As String
        ' When prompts are enabled, the block is a header text, then for each section a heading
        ' with its ID filled in, then one table row per enabled prompt. Prompt text is inserted as
        ' stored; the employee's answer is HTML-encoded. Disabled prompts remove the token
        ' entirely.
        If OnBoarding.ClientPromptsEnabled Then
            PromptsReplacement = StringTable.StringTable.GetMessageText(462520)
            For Each SectionID As String In RetrievedMatchingStaffMember.Employee_Client_Prompts.SectionIDS()
                PromptsReplacement = PromptsReplacement & StringTable.StringTable.GetMessageText(462538).Replace(StringTable.StringTable.GetMessageText(462650), SectionID)
                For Each UserPromptItem As WelroDex.Staff_OnBoarding.UserPrompt In RetrievedMatchingStaffMember.Employee_Client_Prompts.Item(SectionID).UserPrompts.Values
                    If UserPromptItem.PromptEnabled Then
                        PromptsReplacement = PromptsReplacement & "<tr><td>{Prompt}</td><td>:</td><td>{Answer}</td></tr>".Replace("{Prompt}", UserPromptItem.Prompt).Replace("{Answer}", System.Net.WebUtility.HtmlEncode(UserPromptItem.EmployeeResponse))
                    End If
                Next
            Next
            PromptsReplacement = PromptsReplacement & StringTable.StringTable.GetMessageText(33326)
            OnBoarding_Replace = OnBoarding_Replace.Replace("{Client_Prompts}", PromptsReplacement)
        Else
            OnBoarding_Replace = OnBoarding_Replace.Replace("{Client_Prompts}", "")
        End If

        Dim CurrentStatus As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus = StaffDets.OnBoardingStatus
        RetrievedMatchingStaffMember = Nothing

        ' Markers are searched case-sensitively in an upper-case copy, so the marker texts must be
        ' upper case to match. The positions found are then applied to the original text.
        If CheckN Then
            Dim UpperText As String = OnBoarding_Replace.ToUpper
            ' InStr is 1-based, so StartPos is the first character after the start marker and
            ' EndPos is the first character after the end marker. For example, with
            ' three-character markers found at 5 and 12, StartPos is 8 and EndPos is 15. Mid then
            ' takes 7 characters: the content plus the end marker, but not the start marker.
            Dim StartPos As Integer = InStr(UpperText, StringTable.StringTable.GetMessageText(463170), CompareMethod.Binary) + Len(StringTable.StringTable.GetMessageText(463170))
            Dim EndPos As Integer = InStr(UpperText, StringTable.StringTable.GetMessageText(463186), CompareMethod.Binary) + Len(StringTable.StringTable.GetMessageText(463186))
            OnBoarding_Replace = Mid(OnBoarding_Replace, StartPos, EndPos - StartPos)
        End If

        Return OnBoarding_Replace
    End Function

    ''' <summary>
    ''' Raises an exception on every call and ignores all three arguments.
    ''' </summary>
    Public Sub RaiseUnsupportedTemplate(ByVal ParentForm As Form, ByVal OnboardRef As String, ByVal StaffDets As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo)
        Throw New Exception("Unauthorised Access attempt to Conroller")
    End Sub

    ''' <summary>
    ''' Reports whether any non-terminated staff member has the given email, compared
    ''' case-insensitively. The local Staff collection takes precedence, and ApiStaff is checked
    ''' only when Staff is Nothing. Returns False when both are Nothing.
    ''' </summary>
    Public Function HasMatchingEmail(ByVal EmailAddress As String, ByVal Staff As WelroDex.clStaff, ByVal ApiStaff As ObsaTo.Core.StaffList) As Boolean
        Dim Found As Boolean = False
        If Staff Is Nothing = False Then
            For i = 0 To Staff.Count - 1
                If Staff(i).TermDateSet = False Then
                    ' A set central override email replaces the entry's regular email for
                    ' matching, so the regular email is not checked for that entry.
                    If Staff(i).CentralOverrideEmailSet Then
                        If EmailAddress.ToLower = Staff(i).CentralOverrideEmailValue.ToLower Then
                            Found = True
                            Return Found
                        End If
                    Else
                        ' Entries with no regular email are skipped rather than compared, so an
                        ' empty EmailAddress cannot match them here.
                        If RosterRules2.StaffRosterHelpers.GetEntryEmail(Staff(i)) <> "" Then
                            If EmailAddress.ToLower = RosterRules2.StaffRosterHelpers.GetEntryEmail(Staff(i)).ToLower Then
                                Found = True
                                Return Found
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf ApiStaff Is Nothing = False Then
            For i = 0 To ApiStaff.Items.Count - 1
                ' API entries are compared on their Email field only, with no override handling.
                If ApiStaff.Items(i).TerminationDate.Set = False Then
                    If EmailAddress.ToLower = ApiStaff.Items(i).Email.ToLower Then
                        Found = True
                        Return Found
                    End If
                End If
            Next
        End If
        Return Found
    End Function

    ''' <summary>
    ''' Returns the first non-terminated entry whose email matches, or Nothing. Unlike
    ''' HasMatchingEmail, the local Staff collection is searched only when ApiStaff is Nothing. When
    ''' both are given, the API list wins.
    ''' </summary>
    Public Function FindMatchingEntry(ByVal EmailAddress As String, ByVal Staff As WelroDex.clStaff, ByVal ApiStaff As ObsaTo.Core.StaffList) As WelroDex.clStaff.Entry
        Dim MatchedEntry As WelroDex.clStaff.Entry = Nothing
        If Staff Is Nothing = False And ApiStaff Is Nothing Then
            For i = 0 To Staff.Count - 1
                If Staff(i).TermDateSet = False Then
                    If Staff(i).CentralOverrideEmailSet Then
                        If EmailAddress.ToLower = Staff(i).CentralOverrideEmailValue.ToLower Then
                            MatchedEntry = Staff(i)
                            Exit For
                        End If
                    Else
                        If RosterRules2.StaffRosterHelpers.GetEntryEmail(Staff(i)) <> "" Then
                            If EmailAddress.ToLower = RosterRules2.StaffRosterHelpers.GetEntryEmail(Staff(i)).ToLower Then
                                MatchedEntry = Staff(i)
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        ElseIf ApiStaff Is Nothing = False Then
            ' The API list is first converted to a staff collection, so both branches apply the
            ' same override-then-regular-email rule.
            Dim ConvertedStaff As WelroDex.clStaff = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(ApiStaff)
            For i = 0 To ConvertedStaff.Count - 1
                If ConvertedStaff(i).TermDateSet = False Then
                    If ConvertedStaff(i).CentralOverrideEmailSet Then
                        If EmailAddress.ToLower = ConvertedStaff(i).CentralOverrideEmailValue.ToLower Then
                            MatchedEntry = ConvertedStaff(i)
                            Exit For
                        End If
                    Else
                        If RosterRules2.StaffRosterHelpers.GetEntryEmail(ConvertedStaff(i)) <> "" Then
                            If EmailAddress.ToLower = RosterRules2.StaffRosterHelpers.GetEntryEmail(ConvertedStaff(i)).ToLower Then
                                MatchedEntry = ConvertedStaff(i)
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return MatchedEntry
    End Function

    ''' <summary>
    ''' Loads stored onboarding records for an owner, optionally limited to the given statuses. An
    ''' empty status list applies no status filter and returns every record for the owner.
    ''' </summary>
    Public Function LoadOnboardingStaff(ByVal sOwner As String, ByVal StaffCode As List(Of WelroDex.Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus)) As List(Of WelroDex.Staff_OnBoarding.OnBoardingStaffInfo)
        Dim y As New List(Of WelroDex.Staff_OnBoarding.OnBoardingStaffInfo)
        Try
            Dim Util As New WelroDex.Utils()
            Dim StaffToGet As New List(Of String)
            For i = 0 To StaffCode.Count - 1
                ' Statuses are stored as their integer values, so each enum value is converted to
                ' its number before the selection list is built.
                StaffToGet.Add(CInt(StaffCode(i)).ToString)
            Next
            Dim sSel As String = ""
            If StaffToGet.Count > 0 Then
                ' MakeSel builds the list that follows "in" in the query. Line breaks are removed
                ' so the list stays on one line of SQL.
                sSel = Util.MakeSel(StaffToGet).Replace(vbCrLf, "")
            End If

            Dim sSql As String = "select * from SE_STAFF_ON_BOARDING"
            sSql = sSql & " where OwnerCode = " & Util.Squote(sOwner)
            If sSel <> "" Then
                sSql = sSql & " and OnBoardingStatus in " & sSel
            End If
            Dim dt As DataTable = WelroDex.modSportal.Get_SportalTable(sSql)
            For Each row As Object In dt.Rows
                ' Each row's OnBoardingCode column holds scrambled XML. It is unscrambled, then
                ' deserialized into a staff record.
                Dim OnBoardingStaff As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo = WelroDex.GenericXmlSerializer.DeserializeObject(Of WelroDex.Staff_OnBoarding.OnBoardingStaffInfo)(WelroDex.modSportal_SharedClasses.UnScrambleDataStr(CStr(row("OnBoardingCode"))))
                ' A record is dropped only when all three are true: it is marked not to send to
                ' centralised payroll, centralised payroll is enabled, and this location is the
                ' payroll bureau.
                If OnBoardingStaff.DoNotSendToCentralisedPayroll = False OrElse WelroDex._comodFiles.GarviDex.CentralisedPayrollBureau = False OrElse WelroDex._comodFiles.GarviDex.ThisLocationIsPayrollBureau = False Then
                    y.Add(OnBoardingStaff)
                End If
            Next
        Catch ex As Exception

        End Try

        Return y


    End Function

    ''' <summary>
    ''' Returns the first record whose email matches after trimming and lower-casing both sides.
    ''' </summary>
    Public Function FindOnboardingStaffByEmail(ByVal empemail As String, ByVal staffonboard As List(Of WelroDex.Staff_OnBoarding.OnBoardingStaffInfo), ByVal DNtocentralisedpayroll As Boolean) As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo
        Dim SOInfo As WelroDex.Staff_OnBoarding.OnBoardingStaffInfo
        For i = 0 To staffonboard.Count - 1
            If staffonboard(i).EmployeeEmail.ToLower.Trim.Equals(empemail.ToLower.Trim) Then
                ' When the first match is flagged not to send to centralised payroll and
                ' DNtocentralisedpayroll is True, Nothing is returned immediately and later
                ' records are not checked. For example, with records [A flagged, B not flagged]
                ' sharing one email and the argument True, the result is Nothing even though B
                ' would qualify.
                If staffonboard(i).DoNotSendToCentralisedPayroll Then
                    If DNtocentralisedpayroll Then SOInfo = Nothing : Return SOInfo
                End If
                SOInfo = staffonboard(i) : Return SOInfo
            End If
        Next
        SOInfo = Nothing
        Return SOInfo
    End Function
End Module
End Namespace
