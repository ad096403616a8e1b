' Picks the payroll connector object for a configured payroll format, and works out which MYOB
' company file, job number and MYOB Advanced settings apply to a site. CreateDatabase maps the
' format enum to a new connector instance, with one runtime check on the session username for
' Ascender. TryResolveMyobCompany reads the global site and MYOB mode flags to choose one of three
' lookup strategies and returns its results through ByRef parameters. It reports failure as False
' and, unless called for a report, also as a message box owned by the passed form. On success it
' may write the resolved site to a shared global used for MYOB Advanced API authorisation.
Namespace DialogLauncher
Module PayrollDatabaseFactory

    ''' <summary>
    ''' Maps a payroll format to its connector. Several formats share one class: both Meridian
    ''' staff-code variants, both Taldetec variants, both Reckon Hosted variants, and the Xero and
    ''' MYOB pairs. Returns Nothing for formats without a connector and for unknown values.
    ''' </summary>
    Public Function CreateDatabase(ByVal Frm As Form, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat) As WelroDex.PayrollExporter.IAppInfo

        ' A new instance is built on every call, so callers get their own connector object rather
        ' than a shared one.
        Dim DB As WelroDex.PayrollExporter.IAppInfo
        ' A format added to the enum without a case here falls to Case Else, which shows an error
        ' message box instead of silently returning Nothing.
        Select Case PayrollFormat
            Case WelroDex.modEnums.enmPayrollFormat.MICROPAY_MERIDIAN, WelroDex.modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES
                DB = New WelroDex.clDB_Meridian

            Case WelroDex.modEnums.enmPayrollFormat.ADP
                DB = New WelroDex.PayrollDbAdapter

            Case WelroDex.modEnums.enmPayrollFormat.MYOB
                DB = New WelroDex.clDB_MYOB

            Case WelroDex.modEnums.enmPayrollFormat.MICROSOFT_NAV
                DB = New WelroDex.clDB_Microsoft_Nav

            Case WelroDex.modEnums.enmPayrollFormat.ACCENTIS
                DB = New WelroDex.clDB_Accentis

            Case WelroDex.modEnums.enmPayrollFormat.CLOCK_ON
                DB = New WelroDex.clDB_Clock_On

            Case WelroDex.modEnums.enmPayrollFormat.DATAPAY
                DB = New WelroDex.clDB_DataPay

            Case WelroDex.modEnums.enmPayrollFormat.QUICKBOOKS
                DB = New WelroDex.clDB_Quickbooks

            Case WelroDex.modEnums.enmPayrollFormat.SAASU
                DB = New WelroDex.clDB_Saasu

            Case WelroDex.modEnums.enmPayrollFormat.MYOB_EXO
                DB = New WelroDex.clDB_MYOB_EXO

            Case WelroDex.modEnums.enmPayrollFormat.PRECEDA
                DB = New WelroDex.clDB_Preceda

            Case WelroDex.modEnums.enmPayrollFormat.TALDETEC_CROSS_CHARGING, WelroDex.modEnums.enmPayrollFormat.TALDETEC
                DB = New WelroDex.clDB_Taldetec

            Case WelroDex.modEnums.enmPayrollFormat.IPAYROLL
                DB = New WelroDex.clDB_IPayroll

            Case WelroDex.modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                DB = New WelroDex.clDB_MYOB_Advanced_API

            Case WelroDex.modEnums.enmPayrollFormat.MYOB_ACE
                DB = New WelroDex.MyobAceDatabase

            Case WelroDex.modEnums.enmPayrollFormat.HR3_TEXT_FILE
                DB = New WelroDex.clDB_HR3_Text_File

            Case WelroDex.modEnums.enmPayrollFormat.HR3
                DB = New WelroDex.clDB_HR3

            Case WelroDex.modEnums.enmPayrollFormat.ATTACHE
                DB = New WelroDex.clDB_Attache()

            Case WelroDex.modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE
                DB = New WelroDex.clDB_Attache_Single_File

            Case WelroDex.modEnums.enmPayrollFormat.PAYTEK
                DB = New WelroDex.clDB_PayTek

            Case WelroDex.modEnums.enmPayrollFormat.INFINET_CLOUD
                DB = New WelroDex.clDB_Infinet_Cloud

            Case WelroDex.modEnums.enmPayrollFormat.REDCAT
                DB = New WelroDex.clDB_RedCat

            Case WelroDex.modEnums.enmPayrollFormat.MYOB_IMS
                DB = New WelroDex.clDB_MYOB_IMS

            Case WelroDex.modEnums.enmPayrollFormat.MYOB_TEXT_FILE
                DB = New WelroDex.clDB_MYOB_Text_File

            Case WelroDex.modEnums.enmPayrollFormat.RECKON
                DB = New WelroDex.clDB_Reckon

            Case WelroDex.modEnums.enmPayrollFormat.WAGEEASY
                DB = New WelroDex.clDB_WageEasy

            Case WelroDex.modEnums.enmPayrollFormat.ROCKFAST
                DB = New WelroDex.clDB_Rockfast

            Case WelroDex.modEnums.enmPayrollFormat.SMOOTHPAY
                DB = New WelroDex.clDB_SmoothPay

            Case WelroDex.modEnums.enmPayrollFormat.SYMPAC
                DB = New WelroDex.clDB_Sympac

            Case WelroDex.modEnums.enmPayrollFormat.NORVOTOR
                DB = New WelroDex.clDB_Norvotor

            Case WelroDex.modEnums.enmPayrollFormat.COMPANION_SOFTWARE
                DB = New WelroDex.clDB_Companion_CSV

            Case WelroDex.modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV
                DB = New WelroDex.clDB_Crystel_Payroll_CSV

            Case WelroDex.modEnums.enmPayrollFormat.PAY_SAUCE_CSV
                DB = New WelroDex.clDB_PaySauce_CSV

            Case WelroDex.modEnums.enmPayrollFormat.E_PAYDAY_CSV
                DB = New WelroDex.clDB_e_Pay_Day_CSV

            Case WelroDex.modEnums.enmPayrollFormat.E_PAYROLL_CSV
                DB = New WelroDex.clDB_E_Payroll

            Case WelroDex.modEnums.enmPayrollFormat.ADP_PAYFORCE
                DB = New WelroDex.clDB_ADP_PAYFORCE

            Case WelroDex.modEnums.enmPayrollFormat.ACCRIVIA
                DB = New WelroDex.clDB_Accrivia

            Case WelroDex.modEnums.enmPayrollFormat.RECKON_IIF_FILE
                DB = New WelroDex.clDB_Reckon_IIF_File

            Case WelroDex.modEnums.enmPayrollFormat.PAYS_ONLINE
                DB = New WelroDex.clDB_PaysOnline

            Case WelroDex.modEnums.enmPayrollFormat.EMPLOYMENT_INNOVATIONS
                DB = New WelroDex.clDB_EmploymentInnovations

            Case WelroDex.modEnums.enmPayrollFormat.RECKON_HOSTED, WelroDex.modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                DB = New WelroDex.clDB_Reckon_Hosted

            Case WelroDex.modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV
                DB = New WelroDex.clDB_MYOB_Advanced_CSV

            Case WelroDex.modEnums.enmPayrollFormat.VIEWPOINT
                DB = New WelroDex.clDB_Viewpoint

            Case WelroDex.modEnums.enmPayrollFormat.ASCENDER
                ' The FTP variant is chosen only when the session username equals this stored
                ' message text; any other user gets the standard Ascender connector.
                If WelroDex.Cloud.Session.modSession.Username = StringTable.StringTable.GetMessageText(135358) Then
                    DB = New WelroDex.clDB_Ascender_FTP
                Else
                    DB = New WelroDex.clDB_Ascender
                End If

            Case WelroDex.modEnums.enmPayrollFormat.PAY_PACK
                DB = New WelroDex.clDB_Pay_Pack

            Case WelroDex.modEnums.enmPayrollFormat.XERO_API, WelroDex.modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE
                DB = New WelroDex.clDB_Xero_Api

            Case WelroDex.modEnums.enmPayrollFormat.MYOB_CLOUD, WelroDex.modEnums.enmPayrollFormat.MYOB_WEB_AUTH_ONCE
                DB = New WelroDex.clDB_MYOB_Cloud

            Case WelroDex.modEnums.enmPayrollFormat.FLAREHR
                DB = New WelroDex.clDB_FlareHR

            Case WelroDex.modEnums.enmPayrollFormat.KEYPAY_TIMES
                DB = New WelroDex.clDB_KeyPayTimes

            Case WelroDex.modEnums.enmPayrollFormat.PAYPAC
                DB = New WelroDex.clDB_PAYPAC

            Case WelroDex.modEnums.enmPayrollFormat.SMARTLY
                DB = New WelroDex.clDB_SMARTLY


            Case WelroDex.modEnums.enmPayrollFormat.RECKON_ONE
                DB = New WelroDex.clDB_Reckon_One

            Case WelroDex.modEnums.enmPayrollFormat.SYBIZ
                DB = New WelroDex.clDB_Sybiz

            Case WelroDex.modEnums.enmPayrollFormat.KEYPAY
                DB = New WelroDex.clDB_KeyPay

            Case WelroDex.modEnums.enmPayrollFormat.LANDMARK
                DB = New WelroDex.clDB_Landmark

            Case WelroDex.modEnums.enmPayrollFormat.MICROPAY_DRALATOR
                DB = New WelroDex.clDB_DralaTor

            Case WelroDex.modEnums.enmPayrollFormat.PAY_FOCUS
                DB = New WelroDex.clDB_PayFocus

            ' These formats return Nothing on purpose and show no message, unlike unknown values,
            ' so callers must treat Nothing as "no connector" rather than as an error.
            Case WelroDex.modEnums.enmPayrollFormat.XML, WelroDex.modEnums.enmPayrollFormat.XML_DEPARTMENTS
                DB = Nothing

            Case WelroDex.modEnums.enmPayrollFormat.WAGELINK_DEPARTMENT_XMLS, WelroDex.modEnums.enmPayrollFormat.WAGELINK, WelroDex.modEnums.enmPayrollFormat.INTEGRATED_PAYROLL_SYSTEMS, WelroDex.modEnums.enmPayrollFormat.CSV_FILES, WelroDex.modEnums.enmPayrollFormat.TABS, WelroDex.modEnums.enmPayrollFormat.ATTACHE_BI, WelroDex.modEnums.enmPayrollFormat.MICROPAY_DALSALIO
                DB = Nothing

            Case WelroDex.modEnums.enmPayrollFormat.SAPPHIRE_ONE
                DB = New WelroDex.clDB_Sapphire_One

            ' The message includes both the enum name and its integer value. For a value that is
            ' not a defined member, ToString also yields the number, so the number appears twice.
            Case Else
                WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(248310) & PayrollFormat.ToString & StringTable.StringTable.GetMessageText(44902) & CInt(PayrollFormat) & StringTable.StringTable.GetMessageText(16844))
                DB = Nothing

        End Select
        ' Frm is used only as the owner of the error message box in Case Else.
        Return DB
    End Function

    ''' <summary>
    ''' Resolves the company file for Site by one of three strategies, picked by global flags in
    ''' order: by site, then by pay group batch, then a default lookup with fallbacks.
    ''' gblIsReportMYOB suppresses every message box but not the False result. On some failure paths
    ''' CompanyFile, JobNumber and SettingsMYOBAdvanced have already been overwritten before False
    ''' is returned, so callers should not read them after a failure.
    ''' </summary>
    Public Function TryResolveMyobCompany(ByVal Frm As Form, ByVal GlobalSettingsMYOB As WelroDex.clGlobalSettings.MyobSettings, ByVal Site As String, ByRef CompanyFile As String, Optional ByRef JobNumber As String = "", Optional ByVal gblIsReportMYOB As Boolean = False, Optional ByVal LoadOnly As Boolean = False, Optional ByRef SettingsMYOBAdvanced As WelroDex.clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing) As Boolean

        Dim Success As Boolean
        Dim SettingsMYOB As WelroDex.clGlobalSettings.MyobSettings
        Dim intSiteIndex As Integer
        Dim SiteIsOK As Boolean
        Dim strPayGroupBatch As String
        Dim m As Integer
        Dim intSite As Integer
        Dim intSiteCoFileIndex As Integer
        Dim intSiteFileIndex As Integer

        SettingsMYOB = GlobalSettingsMYOB
        ' Per-site mode requires an entry for this exact site; it gets no fallback to a default
        ' entry or to the username.
        If WelroDex._comodFiles.GarviDex.MYOBBySite Then
            ' An index of -1 means no company file entry is configured for this site, which is
            ' reported as a failure just below.
            intSiteCoFileIndex = SettingsMYOB.IndexOfCompanyFile(Site)
            If intSiteCoFileIndex <> -1 Then
                CompanyFile = SettingsMYOB.CompanyFiles(intSiteCoFileIndex).CompanyFile
                JobNumber = SettingsMYOB.CompanyFiles(intSiteCoFileIndex).JobNumber
                SettingsMYOBAdvanced = SettingsMYOB.CompanyFiles(intSiteCoFileIndex).MYOBAdvanced
                ' An entry that exists but has a blank company file counts as a failure, although
                ' the outputs have already been copied from it.
                If CompanyFile = "" Then
                    If Not gblIsReportMYOB Then
                        WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(127826) & WelroDex._comodFiles.GarviDex.GetFullSiteName(SettingsMYOB.CompanyFiles(intSiteCoFileIndex).SiteName) & StringTable.StringTable.GetMessageText(17374))
                    End If
                    Success = False
                    Return Success
                End If
            Else
                If Not gblIsReportMYOB Then
                    WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(248370))
                End If
                Success = False
                Return Success
            End If

        ElseIf WelroDex._comodFiles.GarviDex.UsePayGroupBatches AndAlso WelroDex._comodFiles.GarviDex.MYOBByBatch Then
            ' Batch mode first checks that Site is a known site, then scans the company file list
            ' for an entry belonging to the same pay group batch.
            intSite = WelroDex._comodFiles.GarviDex.Sites.IndexOf(Site)
            If intSite <> -1 Then
                SiteIsOK = False
                strPayGroupBatch = WelroDex._comodFiles.GarviDex.Sites(intSite).PayGroupBatch
                For m = 0 To SettingsMYOB.CompanyFiles.Count - 1
                    intSiteIndex = WelroDex._comodFiles.GarviDex.Sites.IndexOf(SettingsMYOB.CompanyFiles(m).SiteName)
                    ' A match needs the entry's site to be known, to share the batch of Site, and
                    ' to have the same site name as Site. So only an entry for Site itself can
                    ' match, and the first such entry ends the scan.
                    If intSiteIndex <> -1 AndAlso WelroDex._comodFiles.GarviDex.Sites(intSiteIndex).PayGroupBatch = strPayGroupBatch AndAlso WelroDex._comodFiles.GarviDex.Sites(intSiteIndex).SiteName = Site Then
                        CompanyFile = SettingsMYOB.CompanyFiles(m).CompanyFile
                        JobNumber = SettingsMYOB.CompanyFiles(m).JobNumber
                        SettingsMYOBAdvanced = SettingsMYOB.CompanyFiles(m).MYOBAdvanced
                        ' A matching entry with a non-empty company file succeeds. A matching
                        ' entry with an empty one fails at once, without trying later entries.
                        If CompanyFile <> "" Then
                            SiteIsOK = True
                            Exit For
                        End If
                        If Not gblIsReportMYOB Then
                            WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(127826) & WelroDex._comodFiles.GarviDex.GetFullSiteName(SettingsMYOB.CompanyFiles(m).SiteName) & StringTable.StringTable.GetMessageText(17374))
                        End If
                        Success = False
                        Return Success
                    End If
                Next
                ' SiteIsOK stays False when no entry matched at all; that case gets its own
                ' message naming the batch.
                If Not SiteIsOK Then
                    If Not gblIsReportMYOB Then
                        WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(143574) & strPayGroupBatch & StringTable.StringTable.GetMessageText(32296))
                    End If
                    Success = False
                    Return Success
                End If
            Else
                ' Site is not in the site list, so no batch can be determined.
                If Not gblIsReportMYOB Then
                    WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(143508) & Site & StringTable.StringTable.GetMessageText(32296))
                End If
                Success = False
                Return Success
            End If

        Else
            ' Default mode needs at least one company file entry, because entry 0 is used as the
            ' fallback further down.
            If SettingsMYOB.CompanyFiles.Count = 0 Then
                If Not gblIsReportMYOB Then
                    WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(143660))
                End If
                Success = False
                Return Success
            End If

            ' A blank first entry blocks resolution unless LoadOnly is set. With LoadOnly, the
            ' lookup continues and may return True with an empty CompanyFile.
            If SettingsMYOB.CompanyFiles(0).CompanyFile = "" AndAlso Not LoadOnly Then
                If Not gblIsReportMYOB Then
                    WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(127826) & WelroDex._comodFiles.GarviDex.GetFullSiteName(SettingsMYOB.CompanyFiles(0).SiteName) & StringTable.StringTable.GetMessageText(17374))
                End If
                Success = False
                Return Success
            End If

            ' The lookup tries, in order: Site itself; then the fixed entry named by message text
            ' 25274, unless the bureau flag is set; then, if Site was that fixed name, the session
            ' username.
            intSiteFileIndex = SettingsMYOB.IndexOfCompanyFile(Site)
            If intSiteFileIndex = -1 AndAlso Not WelroDex._comodFiles.GarviDex.CentralisedPayrollBureau Then
                intSiteFileIndex = SettingsMYOB.IndexOfCompanyFile(StringTable.StringTable.GetMessageText(25274))
            End If
            ' Site is ByVal, so replacing it with the username changes only the local copy. That
            ' copy is what gets stored in the global at the end.
            If intSiteFileIndex = -1 AndAlso Site = StringTable.StringTable.GetMessageText(25274) Then
                Site = WelroDex.Cloud.Session.modSession.Username
                intSiteFileIndex = SettingsMYOB.IndexOfCompanyFile(Site)
            End If
            ' An empty Site always resolves to the first entry, overriding any earlier lookup
            ' result.
            If Site = "" Then
                intSiteFileIndex = 0
            End If

            ' This message box passes a second text argument, unlike the other failure messages,
            ' and appends Site, which may by now be the username.
            If intSiteFileIndex = -1 Then
                If Not gblIsReportMYOB Then
                    WelroDex.MessageBox.modMessageBox.Show(Frm, StringTable.StringTable.GetMessageText(5122), StringTable.StringTable.GetMessageText(248468) & Site)
                End If
                Success = False
                Return Success
            Else
                ' Entry 0 or the matched entry supplies all three outputs together, so they always
                ' come from the same configured company file.
                CompanyFile = SettingsMYOB.CompanyFiles(intSiteFileIndex).CompanyFile
                JobNumber = SettingsMYOB.CompanyFiles(intSiteFileIndex).JobNumber
                SettingsMYOBAdvanced = SettingsMYOB.CompanyFiles(intSiteFileIndex).MYOBAdvanced
            End If
        End If

        ' Only the local reference is cleared; the settings object passed in by the caller is not
        ' affected.
        SettingsMYOB = Nothing
        ' Reached only on success. The resolved Site is recorded for later MYOB Advanced API
        ' authorisation only when the global payroll format is that API, whichever strategy
        ' resolved the company file.
        If WelroDex._comodFiles.GarviDex.PayrollFormat = WelroDex.modEnums.enmPayrollFormat.MYOB_ADVANCED_API Then
            WelroDex._comodMain.gsSiteNameToUseForAuthThroughAPI = Site
        End If
        ' True means the outputs were set from a matching entry. In default mode with LoadOnly,
        ' CompanyFile may still be empty.
        Success = True
        Return Success

    End Function
End Module
End Namespace
