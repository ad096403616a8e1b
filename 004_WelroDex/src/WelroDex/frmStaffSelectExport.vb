' Lets the user pick staff from a list view and export their onboarding details, either to a
' payroll system through its integration module or to a text file in a chosen folder. One of two
' populate methods fills lvwStaff and stores the site code, payroll format and mappings in fields.
' Each list item's Tag holds the staff Code, and every export routine looks that Code up in
' StaffToChange. btnExport_Click picks file output or one of four API routines from
' chkExportToFile and the global payroll format. Each routine fetches details per checked person,
' marks that person EXPORTED in StaffToChange and then saves StaffOrig and StaffToChange through
' WriteStaffAPI2_0.
Imports ObsaTo

Namespace WelroDex
Public Class frmStaffSelectExport
    ''' <summary>
    ''' Site key used to pick per-site settings (Flare(SiteIndex) or SiteInfo(SiteCode)). It is also
    ''' passed to company resolution, the detail fetch and the final save.
    ''' </summary>
    Private SiteCode As String = ""
    ''' <summary>
    ''' Set only by PopulateForNonAPI. None of the export routines read it.
    ''' </summary>
    Private Staff As clStaff
    ''' <summary>
    ''' Holds the clone made in PopulateForNonAPI rather than the caller's instance.
    ''' </summary>
    Private StaffExt As clStaffExt
    ''' <summary>
    ''' Set only by PopulateForAPI. Every export routine passes it, together with StaffToChange, to
    ''' WriteStaffAPI2_0.
    ''' </summary>
    Private StaffOrig As Core.StaffList
    ''' <summary>
    ''' The list that list-item Tags are resolved against. The export routines change its entries'
    ''' Onboarding status and, for the XERO branch, ExternalPayrollCode before it is saved.
    ''' </summary>
    Private StaffToChange As Core.StaffList
    ''' <summary>
    ''' Passed to the login and create calls of the payroll modules. btnExport_Click chooses the
    ''' routine from the separate global _comodFiles.GarviDex.PayrollFormat, not from this field.
    ''' </summary>
    Private PayrollFormat As modEnums.enmPayrollFormat
    ''' <summary>
    ''' Supplies credentials through the _comodMain getters, and flags such as PromptCred,
    ''' UseMYOBCloud and UseManualXeroAuth used by the API routines.
    ''' </summary>
    Private Mappings As clGlobalSettings.MyobSettings

    ''' <summary>
    ''' Builds the controls only. All fields stay at their defaults until PopulateForNonAPI or
    ''' PopulateForAPI is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Builds the controls first so lvwStaff exists, then fills the list from the clStaff
    ''' collection for the given site.
    ''' </summary>
    Public Sub New(PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, Staff As clStaff, StaffExt As clStaffExt, SiteCode As String)
        InitializeComponent()

        PopulateForNonAPI(PayrollFormat, Mappings, Staff, StaffExt, SiteCode)
    End Sub

    ''' <summary>
    ''' Fills lvwStaff from a clStaff collection with every non-terminated person whose onboarding
    ''' status at SiteCode is set and past AVAILABLE_FOR_ONBOARDING. A second column shows the
    ''' status, and rows already ONBOARDED start checked.
    ''' </summary>
    Public Sub PopulateForNonAPI(PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, Staff As clStaff, StaffExt As clStaffExt, SiteCode As String)
        Dim MaxIndex As Integer
        Dim SiteIndex As Integer
        Dim i As Integer
        Dim LVI As ListViewItem
        Dim EmpStatus As modEnums.enmOnboardingStatus

        Me.SiteCode = SiteCode
        Me.PayrollFormat = PayrollFormat
        Me.Mappings = Mappings
        Me.Staff = Staff
        ' Keeps a copy, so later changes to StaffExt made through this form do not reach the
        ' caller's object.
        Me.StaffExt = _comodMain.Clone(StaffExt)

        ' For an empty collection MaxIndex is -1, and the loop body never runs.
        MaxIndex = Staff.Count - 1

        For i = 0 To MaxIndex
            ' Terminated staff never appear in the list, so they cannot be checked for export.
            If Staff(i).IsTerminated Then Continue For

            ' Must run before Flare is indexed: it returns the position of this site's settings in
            ' Flare, which the next lines use.
            SiteIndex = Staff(i).CreateFlareSettingsIfNew(SiteCode)
            ' Comparing an enum with Nothing tests for its zero value, so people whose status was
            ' never set are left out.
            If Staff(i).Flare(SiteIndex).Onboarding = Nothing Then Continue For
            ' People who are only available for onboarding have nothing to export yet.
            If Staff(i).Flare(SiteIndex).Onboarding = modEnums.enmOnboardingStatus.AVAILABLE_FOR_ONBOARDING Then Continue For

            ' The name order follows LocOpts.ShowSurnameLast, negated, for the first argument. The
            ' visible text is only for display; lookups go through Tag.
            LVI = lvwStaff.Items.Add(Staff(i).FullName(Not _comodFiles.LocOpts.ShowSurnameLast, False, False, False))
            ' The export routines read this Code back from each checked item to find the person in
            ' StaffToChange.
            LVI.Tag = Staff(i).Code

            EmpStatus = Staff(i).Flare(SiteIndex).Onboarding
            ' A status outside these three cases still gets a row, but with no status column.
            Select Case EmpStatus
                Case Is = modEnums.enmOnboardingStatus.ONBOARDING
                    LVI.SubItems.Add(StringTable.StringTable.GetMessageText(243254))
                Case Is = modEnums.enmOnboardingStatus.ONBOARDED
                    LVI.SubItems.Add("Already Onboarded")
                    ' Onboarded people start checked, so a plain Export includes them unless the
                    ' user unticks them.
                    LVI.Checked = True
                Case Is = modEnums.enmOnboardingStatus.EXPORTED
                    LVI.SubItems.Add("Already Exported")
            End Select
        Next
    End Sub

    ''' <summary>
    ''' API counterpart of PopulateForNonAPI, reading Core.StaffList entries through
    ''' SiteInfo(SiteCode). It keeps both lists for the later save, and also requires a non-zero
    ''' FlareId, which the export routines use to fetch details.
    ''' </summary>
    Public Sub PopulateForAPI(PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffOrig As Core.StaffList, StaffToChange As Core.StaffList, SiteCode As String)
        Dim MaxIndex As Integer
        Dim i As Integer
        Dim LVI As ListViewItem
        Dim EmpStatus As Core.OnboardingStatus

        Me.SiteCode = SiteCode
        Me.PayrollFormat = PayrollFormat
        Me.Mappings = Mappings
        Me.StaffOrig = StaffOrig
        ' The same instance is looked up and edited by the export routines, so changes land in the
        ' caller's list.
        Me.StaffToChange = StaffToChange

        ' Counts StaffToChange, not StaffOrig, so the rows and the later lookups come from the
        ' same list.
        MaxIndex = StaffToChange.Items.Count - 1

        For i = 0 To MaxIndex
            ' A set TerminationDate excludes the person whatever the date's value.
            If StaffToChange.Items(i).TerminationDate.Set Then Continue For

            ' Nothing here is the enum's zero value, as in PopulateForNonAPI.
            If StaffToChange.Items(i).SiteInfo(SiteCode).Onboarding = Nothing Then Continue For
            If StaffToChange.Items(i).SiteInfo(SiteCode).Onboarding = Core.OnboardingStatus.AVAILABLE_FOR_ONBOARDING Then Continue For
            ' A zero FlareId would leave GetFlareOnboardingDetails with nothing to fetch, so such
            ' people are not offered.
            If StaffToChange.Items(i).SiteInfo(SiteCode).FlareId = 0 Then Continue For

            ' The fifth argument is True only when the global format is XERO_WEB_AUTH_ONCE or
            ' XERO_API. The bureau flag also comes from global settings, not from the
            ' PayrollFormat parameter.
            LVI = lvwStaff.Items.Add(StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(SiteCode, StaffToChange.Items(i), Not _comodFiles.LocOpts.ShowSurnameLast, False, _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XERO_API, _comodFiles.GarviDex.ThisLocationIsPayrollBureau, False, False, False, False))
            ' Code is the key later passed to modAPIStaffv2_0.IndexOf.
            LVI.Tag = StaffToChange.Items(i).Code

            EmpStatus = StaffToChange.Items(i).SiteInfo(SiteCode).Onboarding
            ' Mirrors the status column and pre-checking of PopulateForNonAPI, using
            ' Core.OnboardingStatus values.
            Select Case EmpStatus
                Case Is = Core.OnboardingStatus.ONBOARDING
                    LVI.SubItems.Add(StringTable.StringTable.GetMessageText(243254))
                Case Is = Core.OnboardingStatus.ONBOARDED
                    LVI.SubItems.Add("Already Onboarded")
                    LVI.Checked = True
                Case Is = Core.OnboardingStatus.EXPORTED
                    LVI.SubItems.Add("Already Exported")
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Sends the checked staff either to a file or to the payroll API of the globally configured
    ''' format. Only one path runs per click.
    ''' </summary>
    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Dim PayrollFormat As modEnums.enmPayrollFormat

        ' The file path runs when the user ticked chkExportToFile, or when the global format is
        ' not one of the seven API formats. For example, with MYOB_CLOUD and the box unticked, the
        ' condition is False and the MYOB routine runs; with any other format it is True even
        ' though Load hides the box.
        If chkExportToFile.Checked _
        OrElse Not (_comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XERO_API _
        OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE _
        OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MYOB_CLOUD _
        OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE _
        OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED _
        OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE _
        OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_ONE) Then
            ' Exit Sub keeps the API dispatch below from also running after a file export.
            DoEmployeeExportToFile()
            Exit Sub
        End If

        ' Shadows the field of the same name. Only this local drives the Select; the routines
        ' themselves pass the field to the modules.
        PayrollFormat = _comodFiles.GarviDex.PayrollFormat

        ' Each case pairs the one-time-auth variant with its plain format, so both reach the same
        ' routine. Formats outside these cases never get here because of the check above.
        Select Case PayrollFormat
            Case modEnums.enmPayrollFormat.XERO_API, modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                DoEmployeeExportXero_API_V2_1()
            Case modEnums.enmPayrollFormat.MYOB_CLOUD, modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                DoEmployeeExportMYOB_API_V2()
            Case modEnums.enmPayrollFormat.RECKON_ONE
                DoEmployeeExportReckon_One()
            Case modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                DoEmployeeExportReckon_Hosted()
        End Select
    End Sub

    ''' <summary>
    ''' Exports the checked staff through the MYOB module. It confirms with the user, logs in,
    ''' selects the company file, then creates one employee per checked person with fetched details.
    ''' It marks each fetched person EXPORTED, saves, and finally reports the created employee
    ''' codes.
    ''' </summary>
    Private Sub DoEmployeeExportMYOB_API_V2()
        Dim Msg As String
        Dim Email As String
        Dim MYOBEmailPassword As String
        Dim MYOBUserName As String
        Dim MYOBPassword As String
        Dim CompanyFileName As String
        Dim PromptCred As frmPromptCred
        Dim APIRet As String
        Dim MaxIndex As Integer
        Dim i As Integer
        Dim Found As Boolean
        Dim FlareEmployeeContactDetails As Core.FlareEmployeeContactDetails
        Dim FlareBankAccounts As List(Of Core.FlareEmployeeBankAccount)
        Dim FlareEmployeeTaxDetails As Core.FlareEmployeeTaxDetails
        Dim FlareEmployeeSuperDetails As Core.FlareEmployeeSuperDetails
        Dim hasStartDate As Boolean
        Dim StartDate As DateTime
        Dim sngPayRate As Single
        Dim APICall As Boolean
        Dim FlareId As String
        Dim EmpCode As String
        Dim FL_Index As Integer
        ' Becomes True when any CreateEmployee call fails. It only suppresses the closing success
        ' message and does not stop the loop.
        Dim Cancelled As Boolean

        Cancelled = False
        Msg = ""

        ' Any answer other than Yes ends the routine before credentials are read or anything
        ' changes.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(433706), MsgBoxStyle.YesNo, Nothing) <> DialogResult.Yes Then Exit Sub

        ' The email pair is used for the login call, and the user id and password pair for opening
        ' the company file.
        Email = _comodMain.GetMyMYOBEmailForPayrollSystem(Mappings)
        MYOBEmailPassword = _comodMain.GetMyMYOBPasswordForPayrollSystem(Mappings)
        MYOBUserName = _comodMain.GetUserIdForPayrollSystem(Mappings)
        MYOBPassword = _comodMain.GetPasswordForPayrollSystem(Mappings)

        ' When the mappings ask for it, the dialog's user id and password replace the stored pair.
        ' Cancelling it ends the routine with nothing saved.
        If Mappings.PromptCred Then
            PromptCred = New frmPromptCred(PayrollFormat)
            PromptCred.ShowDialog(Me)
            If PromptCred.retCancelled Then Exit Sub
            MYOBUserName = PromptCred.retUserID
            MYOBPassword = PromptCred.retPassword
        End If

        With Mappings
            ' The remote address argument is empty for cloud use and otherwise comes from
            ' RemoteIPAddress. The timeout settings are passed through as stored.
            Call MYOB.modMYOBAPI.SetLoginDetails(Me, PayrollFormat, Email, MYOBEmailPassword, .UseMYOBCloud, .UseManualXeroAuth, .EnableTimeout, .RequestTimeoutSeconds, If(.UseMYOBCloud, "", .RemoteIPAddress))
        End With

        ' Starts empty; TryResolveMyobCompany fills it. If resolution returns False, the whole
        ' export block is skipped and Cancelled stays False.
        CompanyFileName = ""
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, SiteCode, CompanyFileName, "", False, False, Nothing) Then
            APIRet = ""
            ' A failed company-file selection shows the text returned in APIRet and exits, so no
            ' staff status is changed or saved.
            If Not MYOB.modMYOBAPI.SelectCompanyFile(Me, PayrollFormat, CompanyFileName, MYOBUserName, MYOBPassword, APIRet, False) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, APIRet, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End If

            ' Only checked rows are exported. With none checked, the loop is skipped but the save
            ' and final message still run.
            MaxIndex = lvwStaff.CheckedItems.Count - 1
            For i = 0 To MaxIndex
                ' Every per-person value is reset each pass, so a failed lookup or fetch cannot
                ' reuse the previous person's details.
                Found = False
                FlareEmployeeContactDetails = Nothing
                FlareBankAccounts = Nothing
                FlareEmployeeTaxDetails = Nothing
                FlareEmployeeSuperDetails = Nothing
                hasStartDate = False
                StartDate = Nothing

                ' IndexOf returns -1 when the Tag's Code is not in StaffToChange, and Found then
                ' stays False.
                FL_Index = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(StaffToChange, CStr(lvwStaff.CheckedItems.Item(i).Tag), False)
                If FL_Index <> -1 Then
                    APICall = False
                    FlareId = ""

                    If _comodMain.BridaToAPIv2_0.GetFlareOnboardingDetails(_comodMain.UseFlareSandbox, SiteCode, StaffToChange.Items(FL_Index).SiteInfo(SiteCode).FlareId, APICall, FlareId, FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails, APIRet) Then
                        Found = True
                        ' The date must be both set and parseable. Otherwise CreateEmployee
                        ' receives Nothing in place of StartDate.
                        hasStartDate = StaffToChange.Items(FL_Index).StartDate.Set AndAlso IsDate(StaffToChange.Items(FL_Index).StartDate.Value)
                        StartDate = StaffToChange.Items(FL_Index).StartDate.Value
                        ' Converts through the string form. A rate of 25.5 becomes "25.5" and then
                        ' 25.5 as a Single, so parsing follows the current culture.
                        sngPayRate = CSng(StaffToChange.Items(FL_Index).BaseHourlyRate.ToString)
                        ' The status changes here, before CreateEmployee is attempted, so a person
                        ' whose creation fails is still saved as EXPORTED.
                        StaffToChange.Items(FL_Index).SiteInfo(SiteCode).Onboarding = Core.OnboardingStatus.EXPORTED
                    End If
                End If

                If Found Then
                    EmpCode = ""
                    ' The last but one argument is an empty string, and EmpCode receives the code
                    ' created by the module. A False return flags Cancelled, and the loop moves on
                    ' to the next person.
                    If Not MYOB.modMYOBAPI.CreateEmployee(Me, PayrollFormat, If(hasStartDate, StartDate, Nothing), sngPayRate, FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails, "", EmpCode, False) Then
                        Cancelled = True
                    End If

                    ' Codes are joined with separator text 4824. For two successes, A1 and B2, Msg
                    ' becomes A1, then the separator, then B2.
                    If EmpCode <> "" Then
                        If Msg <> "" Then Msg &= StringTable.StringTable.GetMessageText(4824)
                        Msg &= EmpCode
                    End If
                End If
            Next

            ' Saves after the loop whatever the per-person results were, writing the EXPORTED
            ' statuses set above.
            Call _comodSerialise.WriteStaffAPI2_0(Me, SiteCode, True, StaffOrig, StaffToChange, True, False)

            If Msg <> "" Then
                ' Shown only when at least one employee code came back.
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(433840) & Msg, MsgBoxStyle.OkOnly, Nothing)
            End If
        End If

        ' Cancelled is only raised by a failed create, so the message also appears when company
        ' resolution returned False.
        If Not Cancelled Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(434468), MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Exports the checked staff through the XERO module. The Xero login uses the company name
    ''' resolved by TryResolveMyobCompany. It stores each returned employee code in
    ''' ExternalPayrollCode and marks the person EXPORTED before saving.
    ''' </summary>
    Private Sub DoEmployeeExportXero_API_V2_1()
        Dim CompanyFileName As String
        Dim strPayCat As String
        Dim EmpCode As String
        Dim FL_Index As Integer
        Dim i As Integer
        Dim MaxIndex As Integer
        Dim Cancelled As Boolean
        Dim FlareEmployeeContactDetails As Core.FlareEmployeeContactDetails
        Dim FlareBankAccounts As List(Of Core.FlareEmployeeBankAccount)
        Dim FlareEmployeeTaxDetails As Core.FlareEmployeeTaxDetails
        Dim FlareEmployeeSuperDetails As Core.FlareEmployeeSuperDetails
        Dim APICall As Boolean
        Dim FlareId As String

        Dim StartDate As DateTime
        Dim hasStartDate As Boolean

        Cancelled = False

        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(434552), MsgBoxStyle.YesNo, Nothing) <> DialogResult.Yes Then Exit Sub

        CompanyFileName = ""
        ' CompanyFileName is filled here and becomes the last argument of
        ' Xero.modXero.SetLoginDetails. A False result skips the export and the save.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, SiteCode, CompanyFileName, "", False, False, Nothing) Then
            ' Fills the last argument slot of GetFlareOnboardingDetails, the slot the MYOB routine
            ' gives APIRet. Nothing else reads it afterwards.
            strPayCat = ""
            Call Xero.modXero.SetLoginDetails(Me, PayrollFormat, SiteCode, _comodMain.GetUserIdForPayrollSystem(Mappings), _comodMain.GetPasswordForPayrollSystem(Mappings), Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, CompanyFileName)

            MaxIndex = lvwStaff.CheckedItems.Count - 1
            For i = 0 To MaxIndex
                hasStartDate = False
                StartDate = Nothing

                FL_Index = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(StaffToChange, CStr(lvwStaff.CheckedItems.Item(i).Tag), False)
                ' A Code missing from StaffToChange skips the person silently.
                If FL_Index = -1 Then Continue For

                APICall = False
                FlareId = ""
                FlareEmployeeContactDetails = Nothing
                FlareBankAccounts = Nothing
                FlareEmployeeTaxDetails = Nothing
                FlareEmployeeSuperDetails = Nothing

                ' A failed fetch skips the person, so their status and payroll code stay
                ' unchanged.
                If Not _comodMain.BridaToAPIv2_0.GetFlareOnboardingDetails(_comodMain.UseFlareSandbox, SiteCode, StaffToChange.Items(FL_Index).SiteInfo(SiteCode).FlareId, APICall, FlareId, FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails, strPayCat) Then Continue For

                ' Same date rule as the MYOB routine: the date must be both set and parseable.
                hasStartDate = StaffToChange.Items(FL_Index).StartDate.Set AndAlso IsDate(StaffToChange.Items(FL_Index).StartDate.Value)
                StartDate = StaffToChange.Items(FL_Index).StartDate.Value

                ' Set before the create call, so a failed create still leaves the person EXPORTED.
                StaffToChange.Items(FL_Index).SiteInfo(SiteCode).Onboarding = Core.OnboardingStatus.EXPORTED

                EmpCode = ""
                ' Unlike the MYOB call, no pay rate is passed. A False return flags Cancelled and
                ' the loop continues.
                If Not Xero.modXero.CreateEmployee(Me, PayrollFormat, If(hasStartDate, StartDate, Nothing), FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails, EmpCode, False) Then
                    Cancelled = True
                End If

                ' Assigned whether or not the create succeeded. With no returned code, the stored
                ' value is the empty string set just before the call.
                StaffToChange.Items(FL_Index).ExternalPayrollCode = EmpCode
            Next

            ' Persists both the statuses and the payroll codes for the whole batch in one save.
            Call _comodSerialise.WriteStaffAPI2_0(Me, SiteCode, True, StaffOrig, StaffToChange, True, False)
        End If

        If Not Cancelled Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(434686), MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Exports the checked staff through Reckon_One.modReckon_One. The company info setup must
    ''' succeed before any person is processed. Each fetched person is marked EXPORTED and passed,
    ''' as the StaffToChange entry itself, to CreateEmployee.
    ''' </summary>
    Private Sub DoEmployeeExportReckon_One()
        Dim ReckonUserName As String
        Dim ReckonPassword As String
        Dim CompanyFileName As String
        Dim APIRet As String

        Dim FL_Index As Integer
        Dim i As Integer
        Dim MaxIndex As Integer
        Dim Cancelled As Boolean
        Dim FlareEmployeeContactDetails As Core.FlareEmployeeContactDetails
        Dim FlareBankAccounts As List(Of Core.FlareEmployeeBankAccount)
        Dim FlareEmployeeTaxDetails As Core.FlareEmployeeTaxDetails
        Dim FlareEmployeeSuperDetails As Core.FlareEmployeeSuperDetails
        Dim APICall As Boolean
        Dim FlareId As String

        Dim StartDate As DateTime
        Dim hasStartDate As Boolean

        Cancelled = False

        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(434770), MsgBoxStyle.YesNo, Nothing) <> DialogResult.Yes Then Exit Sub

        CompanyFileName = ""
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, SiteCode, CompanyFileName, "", False, False, Nothing) Then
            APIRet = ""
            ' This branch reads its login through the same email and password getters that the
            ' MYOB routine uses for its email login.
            ReckonUserName = _comodMain.GetMyMYOBEmailForPayrollSystem(Mappings)
            ReckonPassword = _comodMain.GetMyMYOBPasswordForPayrollSystem(Mappings)
            ' Any non-empty return ends the routine at once. Nothing is saved and no closing
            ' message is shown.
            APIRet = Reckon_One.modReckon_One.SetCompanyInfo(Me, ReckonUserName, ReckonPassword, CompanyFileName, Mappings.UseManualXeroAuth)
            If APIRet <> "" Then Exit Sub

            MaxIndex = lvwStaff.CheckedItems.Count - 1
            For i = 0 To MaxIndex
                FL_Index = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(StaffToChange, CStr(lvwStaff.CheckedItems.Item(i).Tag), False)
                ' Unmatched Codes are skipped, and so are people whose fetch fails two lines
                ' below.
                If FL_Index = -1 Then Continue For

                APICall = False
                FlareId = ""
                FlareEmployeeContactDetails = Nothing
                FlareBankAccounts = Nothing
                FlareEmployeeTaxDetails = Nothing
                FlareEmployeeSuperDetails = Nothing

                ' The fetch writes its last output into APIRet, overwriting the empty
                ' SetCompanyInfo result checked above.
                If Not _comodMain.BridaToAPIv2_0.GetFlareOnboardingDetails(_comodMain.UseFlareSandbox, SiteCode, StaffToChange.Items(FL_Index).SiteInfo(SiteCode).FlareId, APICall, FlareId, FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails, APIRet) Then Continue For

                hasStartDate = StaffToChange.Items(FL_Index).StartDate.Set AndAlso IsDate(StaffToChange.Items(FL_Index).StartDate.Value)
                StartDate = StaffToChange.Items(FL_Index).StartDate.Value

                ' Marked before CreateEmployee runs, as in the other API routines.
                StaffToChange.Items(FL_Index).SiteInfo(SiteCode).Onboarding = Core.OnboardingStatus.EXPORTED

                ' The module receives the whole staff entry plus the fetched details. A False
                ' return only flags Cancelled.
                If Not Reckon_One.modReckon_One.CreateEmployee(Me, SiteCode, StaffToChange.Items(FL_Index), FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails, "") Then
                    Cancelled = True
                End If
            Next

            ' Saves the batch whatever the individual create results were.
            Call _comodSerialise.WriteStaffAPI2_0(Me, SiteCode, True, StaffOrig, StaffToChange, True, False)
        End If

        If Not Cancelled Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(435010), MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Exports the checked staff through Payroll.Integration.ReckonApiBridge. Credentials are
    ''' loaded for the resolved company before the loop, then each fetched person is marked EXPORTED
    ''' and sent with SendEmployeeRecord.
    ''' </summary>
    Private Sub DoEmployeeExportReckon_Hosted()
        Dim CompanyFileName As String
        Dim strPayCat As String

        Dim FL_Index As Integer
        Dim i As Integer
        Dim MaxIndex As Integer
        Dim Cancelled As Boolean
        Dim FlareEmployeeContactDetails As Core.FlareEmployeeContactDetails
        Dim FlareBankAccounts As List(Of Core.FlareEmployeeBankAccount)
        Dim FlareEmployeeTaxDetails As Core.FlareEmployeeTaxDetails
        Dim FlareEmployeeSuperDetails As Core.FlareEmployeeSuperDetails
        Dim APICall As Boolean
        Dim FlareId As String

        Dim StartDate As DateTime
        Dim hasStartDate As Boolean

        Cancelled = False

        ' Uses the same confirmation text id, 434770, as the Reckon_One routine.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(434770), MsgBoxStyle.YesNo, Nothing) <> DialogResult.Yes Then Exit Sub

        CompanyFileName = ""
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, SiteCode, CompanyFileName, "", False, False, Nothing) Then
            strPayCat = ""
            ' Runs once before the loop, so every SendEmployeeRecord call uses the same loaded
            ' credentials.
            Call Global.Payroll.Integration.ReckonApiBridge.LoadPayrollCredentials(CompanyFileName, Mappings)

            MaxIndex = lvwStaff.CheckedItems.Count - 1
            For i = 0 To MaxIndex
                FL_Index = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(StaffToChange, CStr(lvwStaff.CheckedItems.Item(i).Tag), False)
                ' Unmatched Codes are skipped without a message.
                If FL_Index = -1 Then Continue For

                APICall = False
                FlareId = ""
                FlareEmployeeContactDetails = Nothing
                FlareBankAccounts = Nothing
                FlareEmployeeTaxDetails = Nothing
                FlareEmployeeSuperDetails = Nothing

                ' strPayCat takes the fetch's last output. A failed fetch skips the person and
                ' leaves their status unchanged.
                If Not _comodMain.BridaToAPIv2_0.GetFlareOnboardingDetails(_comodMain.UseFlareSandbox, SiteCode, StaffToChange.Items(FL_Index).SiteInfo(SiteCode).FlareId, APICall, FlareId, FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails, strPayCat) Then Continue For

                hasStartDate = StaffToChange.Items(FL_Index).StartDate.Set AndAlso IsDate(StaffToChange.Items(FL_Index).StartDate.Value)
                StartDate = StaffToChange.Items(FL_Index).StartDate.Value

                ' Set before sending, so a failed send still leaves the person saved as EXPORTED.
                StaffToChange.Items(FL_Index).SiteInfo(SiteCode).Onboarding = Core.OnboardingStatus.EXPORTED

                ' The field PayrollFormat, not the global one, tells the bridge which hosted
                ' variant to use.
                If Not Global.Payroll.Integration.ReckonApiBridge.SendEmployeeRecord(Me, PayrollFormat, SiteCode, StaffToChange.Items(FL_Index), FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails) Then
                    Cancelled = True
                End If
            Next

            ' Persists the batch after all sends.
            Call _comodSerialise.WriteStaffAPI2_0(Me, SiteCode, True, StaffOrig, StaffToChange, True, False)
        End If

        If Not Cancelled Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(434908), MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds one text row per checked, non-terminated person with a FlareId, using onboarding
    ''' details from GetFlareOnboardingDetails. It hides financial values the current user may not
    ''' see and marks each written person EXPORTED. It saves, then writes the text with a header to
    ''' a file in the chosen folder.
    ''' </summary>
    Private Sub DoEmployeeExportToFile()
        Dim FileText As String
        Dim Headers As String
        Dim MaxIndex As Integer
        Dim i As Integer
        Dim j As Integer
        Dim jj As Integer
        Dim FL_Index As Integer
        Dim ShowFinancials As Boolean
        Dim APICall As Boolean
        Dim FlareId As String
        Dim strPayCat As String
        Dim FlareEmployeeContactDetails As Core.FlareEmployeeContactDetails
        Dim FlareBankAccounts As List(Of Core.FlareEmployeeBankAccount)
        Dim FlareEmployeeTaxDetails As Core.FlareEmployeeTaxDetails
        Dim FlareEmployeeSuperDetails As Core.FlareEmployeeSuperDetails
        Dim Gender As String

        ' Nothing happens, not even the save, unless the user confirms a folder.
        If fbdMain.ShowDialog(Me) = DialogResult.OK Then
            ' The overlay is disposed when the Using block ends, after the file is written and
            ' before the closing message.
            Using Waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                FileText = ""
                ' The header text is put in front of the rows only after the loop ends.
                Headers = StringTable.StringTable.GetMessageText(435106)

                MaxIndex = lvwStaff.CheckedItems.Count - 1
                For i = 0 To MaxIndex
                    FL_Index = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(StaffToChange, CStr(lvwStaff.CheckedItems(i).Tag), False)
                    If FL_Index = -1 Then Continue For
                    ' People are checked here too for termination and a zero FlareId, so rows come
                    ' only from people whose details can be fetched.
                    If StaffToChange.Items(FL_Index).TerminationDate.Set Then Continue For
                    If StaffToChange.Items(FL_Index).SiteInfo(SiteCode).FlareId = 0 Then Continue For

                    ' Adds the row separator before every row except the first, so the text never
                    ' starts with one.
                    If FileText <> "" Then FileText = FileText & StringTable.StringTable.GetMessageText(4824)

                    ' Without SEE_FINANCIALS the result is always False. With it but without
                    ' SEE_ADMIN_FINANCIALS, it is False only for people marked
                    ' HideFromNonAdminUsers. Example: a user with SEE_FINANCIALS only, exporting a
                    ' hidden person, gets False.
                    ShowFinancials = True
                    If Not _comodFiles.Access.Allowed(enumUserPerm.SEE_FINANCIALS) Then
                        ShowFinancials = False
                    ElseIf Not _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                        If StaffToChange.Items(FL_Index).HideFromNonAdminUsers Then ShowFinancials = False
                    End If

                    APICall = False
                    FlareId = ""
                    strPayCat = ""
                    FlareEmployeeContactDetails = Nothing
                    FlareBankAccounts = Nothing
                    FlareEmployeeTaxDetails = Nothing
                    FlareEmployeeSuperDetails = Nothing

                    ' Each detail holder was reset to Nothing just above, so a failed fetch skips
                    ' the person without leaving stale data.
                    If Not _comodMain.BridaToAPIv2_0.GetFlareOnboardingDetails(_comodMain.UseFlareSandbox, SiteCode, StaffToChange.Items(FL_Index).SiteInfo(SiteCode).FlareId, APICall, FlareId, FlareEmployeeContactDetails, FlareBankAccounts, FlareEmployeeTaxDetails, FlareEmployeeSuperDetails, strPayCat) Then Continue For

                    ' Every cell is wrapped by message texts 7064 and 27042. The cells follow a
                    ' fixed order, and the later sections rely on it.
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & StaffToChange.Items(FL_Index).ExternalPayrollCode & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.title & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.firstName & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.middleName & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.lastName & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.preferredName & StringTable.StringTable.GetMessageText(27042)
                    ' The birth date goes through format string 131112 only when IsDate accepts
                    ' it; otherwise the cell is empty.
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & If(IsDate(FlareEmployeeContactDetails.dateOfBirth), FlareEmployeeContactDetails.dateOfBirth.ToString(StringTable.StringTable.GetMessageText(131112)), "") & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.email & StringTable.StringTable.GetMessageText(27042)
                    ' Rate formatted with string 438056, or replaced by text 17134 when
                    ' ShowFinancials is False.
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & If(ShowFinancials, StaffToChange.Items(FL_Index).BaseHourlyRate.ToString(StringTable.StringTable.GetMessageText(438056)), StringTable.StringTable.GetMessageText(17134)) & StringTable.StringTable.GetMessageText(27042)

                    ' Preset value that the Select below always replaces.
                    Gender = StringTable.StringTable.GetMessageText(275622)
                    Select Case FlareEmployeeContactDetails.gender
                        ' Two accepted gender texts map to each output value, and anything else
                        ' falls to text 438068.
                        Case StringTable.StringTable.GetMessageText(5324), StringTable.StringTable.GetMessageText(23732)
                            Gender = StringTable.StringTable.GetMessageText(275622)
                        Case StringTable.StringTable.GetMessageText(50742), StringTable.StringTable.GetMessageText(32774)
                            Gender = StringTable.StringTable.GetMessageText(275606)
                        Case Else
                            Gender = StringTable.StringTable.GetMessageText(438068)
                    End Select
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & Gender & StringTable.StringTable.GetMessageText(27042)

                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.mobilePhone & StringTable.StringTable.GetMessageText(27042)
                    ' The start date is written only when Set. Unlike the API routines, IsDate is
                    ' not checked.
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & If(StaffToChange.Items(FL_Index).StartDate.Set, StaffToChange.Items(FL_Index).StartDate.Value.ToString(StringTable.StringTable.GetMessageText(131112)), "") & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & StaffToChange.Items(FL_Index).PayGroup & StringTable.StringTable.GetMessageText(27042)
                    ' PayLevel is blanked, rather than replaced by placeholder text, when
                    ' financials are hidden.
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & If(ShowFinancials, StaffToChange.Items(FL_Index).PayLevel, "") & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.addressLine1 & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.addressLine2 & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.city & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.state & StringTable.StringTable.GetMessageText(27042)
                    FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeContactDetails.postalCode & StringTable.StringTable.GetMessageText(27042)

                    ' Only the first contact is written. With no contacts, none of these six cells
                    ' are added, so the cells that follow start earlier in the row.
                    If StaffToChange.Items(FL_Index).Contacts.Count > 0 Then
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & StaffToChange.Items(FL_Index).Contacts(0).Name & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & StaffToChange.Items(FL_Index).Contacts(0).Relation & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & StaffToChange.Items(FL_Index).Contacts(0).Address & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & StaffToChange.Items(FL_Index).Contacts(0).Mobile & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & StaffToChange.Items(FL_Index).Contacts(0).Phone & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & StaffToChange.Items(FL_Index).Contacts(0).Email & StringTable.StringTable.GetMessageText(27042)
                    End If

                    ' One group of five cells per bank account. A Nothing list gets the single
                    ' placeholder 134268 instead.
                    If FlareBankAccounts IsNot Nothing Then
                        For j = 0 To FlareBankAccounts.Count - 1
                            If ShowFinancials Then
                                FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareBankAccounts(j).bankAccountName & StringTable.StringTable.GetMessageText(27042)
                                FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareBankAccounts(j).bankAccountBsb & StringTable.StringTable.GetMessageText(27042)
                                FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareBankAccounts(j).bankAccountNumber & StringTable.StringTable.GetMessageText(27042)
                                FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareBankAccounts(j).fixedAmount.ToString() & StringTable.StringTable.GetMessageText(27042)
                                FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareBankAccounts(j).fixedPercentage.ToString() & StringTable.StringTable.GetMessageText(27042)
                            Else
                                ' When financials are hidden, each account becomes placeholder
                                ' 134268, so the number of groups still matches the number of
                                ' accounts.
                                FileText &= StringTable.StringTable.GetMessageText(134268)
                            End If
                        Next
                    Else
                        FileText = FileText & StringTable.StringTable.GetMessageText(134268)
                    End If

                    ' Tax fields are written in a fixed order, and placeholder 438110 stands in
                    ' when no tax details were fetched.
                    If FlareEmployeeTaxDetails IsNot Nothing Then
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.employmentBasis & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.tfn & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.increaseAmountWithheld.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.amountWithheldPercentage & StringTable.StringTable.GetMessageText(27042)
                        ' The variation percentage is written only when its flag is set; otherwise
                        ' text 5324 is written. The upward variation line below follows the same
                        ' rule.
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & If(FlareEmployeeTaxDetails.hasApprovedWithholdingVariationPercentage, FlareEmployeeTaxDetails.approvedWithholdingVariationPercentage.ToString(), StringTable.StringTable.GetMessageText(5324)) & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & If(FlareEmployeeTaxDetails.isUpwardVariationRequested, FlareEmployeeTaxDetails.upwardVariationTaxWithholdingAmount.ToString(), StringTable.StringTable.GetMessageText(5324)) & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.taxScaleCode & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.medicareLevyExemption & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.tfnExemptionCategory & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.taxOffsetEstimatedAmount.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.hasHELPDebt.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.hasSFSSDebt.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.hasSpouce.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.hasTradeSupportLoanDebt.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.isActor.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.isAustralianResidentForTaxPurposes.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.isEligibleToReceiveLeaveLoading.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.isForeignResident.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.isIncomeLessThanPrescribed.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.isSeniorsAndPensionersTaxOffsetClaimed.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.isTaxFreeThresholdClaimed.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.isWorkingHolidayMaker.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.numberOfDependantChildren.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.otherTaxOffsetEstimated.ToString() & StringTable.StringTable.GetMessageText(27042)
                        FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeTaxDetails.seniorsAndPensionersMaritalStatus.ToString() & StringTable.StringTable.GetMessageText(27042)
                    Else
                        FileText = FileText & StringTable.StringTable.GetMessageText(438110)
                    End If

                    ' Super details come last in the row. Without them, placeholder 134484 is
                    ' written.
                    If FlareEmployeeSuperDetails IsNot Nothing Then
                        ' Occupation and smoker are followed by text 21468 and are not wrapped by
                        ' 7064.
                        FileText = FileText & FlareEmployeeSuperDetails.occupation & StringTable.StringTable.GetMessageText(21468)
                        FileText = FileText & FlareEmployeeSuperDetails.smoker & StringTable.StringTable.GetMessageText(21468)
                        ' One group of cells per super record. An empty superRecords list adds
                        ' nothing after the smoker cell.
                        For jj = 0 To FlareEmployeeSuperDetails.superRecords.Count - 1
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).memberNumber & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).fundName & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).usi & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).fundAbn & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).fundType & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).calculationType & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).contributionType & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).contributionAmount.ToString() & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).electronicServiceAddress & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).isDefault.ToString() & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).linkedBankAccountName & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).linkedBankAccountBsb & StringTable.StringTable.GetMessageText(27042)
                            FileText = FileText & StringTable.StringTable.GetMessageText(7064) & FlareEmployeeSuperDetails.superRecords(jj).linkedBankAccountNumber & StringTable.StringTable.GetMessageText(7064)
                        Next
                    Else
                        FileText = FileText & StringTable.StringTable.GetMessageText(134484)
                    End If

                    ' Status changes only after the person's row is complete. People skipped above
                    ' keep their status.
                    StaffToChange.Items(FL_Index).SiteInfo(SiteCode).Onboarding = Core.OnboardingStatus.EXPORTED
                Next

                ' Saves before the file is written, so if WriteAllText throws, the EXPORTED
                ' statuses are already saved.
                Call _comodSerialise.WriteStaffAPI2_0(Me, SiteCode, True, StaffOrig, StaffToChange, True, False)

                ' The header goes first, followed by separator 4824 and the rows.
                FileText = Headers & StringTable.StringTable.GetMessageText(4824) & FileText
                ' Appends file name text 438164 to the chosen folder and overwrites any existing
                ' file. ASCII encoding turns any non-ASCII character into a question mark.
                My.Computer.FileSystem.WriteAllText(fbdMain.SelectedPath & StringTable.StringTable.GetMessageText(438164), FileText, False, System.Text.Encoding.ASCII)
            End Using

            ' Shows the same folder and file name combination that was written.
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(438208) & fbdMain.SelectedPath & StringTable.StringTable.GetMessageText(438164), MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Shows chkExportToFile only for the seven API formats that btnExport_Click can route to an
    ''' API routine. For all other formats the export always goes to a file.
    ''' </summary>
    Private Sub frmStaffSelectExport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Skips skinning and the global settings lookup while the form is being designed.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        chkExportToFile.Visible = _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XERO_API _
                OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE _
                OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MYOB_CLOUD _
                OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE _
                OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED _
                OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE _
                OrElse _comodFiles.GarviDex.PayrollFormat = modEnums.enmPayrollFormat.RECKON_ONE
    End Sub

    'Close form
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    'select/deselect all staff
    Private Sub chkSelect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSelectUnselectAll.CheckedChanged
        ' Applies the master box's state to every row. This overwrites individual choices,
        ' including the pre-checked ONBOARDED rows.
        Dim i, MaxIndex As Integer

        MaxIndex = lvwStaff.Items.Count - 1

        For i = 0 To MaxIndex
            lvwStaff.Items(i).Checked = chkSelectUnselectAll.Checked
        Next

    End Sub

End Class
End Namespace
