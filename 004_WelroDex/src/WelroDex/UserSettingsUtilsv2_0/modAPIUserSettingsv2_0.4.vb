' Builds a new clGlobalSettings from an ObsaTo.Core UserSettings and Mappings pair. The work
' happens in two passes inside one function. The first pass copies flags and nested sections
' (roster, the database/accounting block and the POS interface) from UserSettings. Along the way
' it converts enum values with CType and splits each Set/Value pair into a separate enable flag
' and value. The second pass walks each keyed collection in Mappings and appends one new settings
' object per entry to the matching list on the result, which is returned only after both passes
' finish.
Namespace WelroDex.UserSettingsUtilsv2_0
    Partial Public Module modAPIUserSettingsv2_0

        ''' <summary>
        ''' UsingXero is read in one place only: it picks which pair of rate-handling flags the
        ''' RateTreatment value is translated into. Every other field is copied the same way
        ''' whichever value it has.
        ''' </summary>
        Public Function ConvertToclGlobalSettingsForPrinting(ByVal UserSettings As ObsaTo.Core.UserSettings, _
                                                       ByVal Mappings As ObsaTo.Core.Mappings, _
                                                       ByVal UsingXero As Boolean) As clGlobalSettings
            ' The lists on out are only appended to below, never cleared, so they hold whatever
            ' clGlobalSettings creates them with followed by the converted entries in source
            ' order.
            Dim out As New clGlobalSettings
            With UserSettings
                out.DollarsOnTSSummary = .DollarsOnTSSummary
                out.HrsAndCodesOnTSSummary = .HrsAndCodesOnTSSummary
                out.MinimumHoursOnTSSummary = .MinimumHoursOnTSSummary
                out.PayGroupOnTSSummary = .PayGroupOnTSSummary
                out.JobCostByRole = .JobCostByRole

                'ROSTER
                With .Roster
                    out.Roster.AllowRosterUntilCloseOrRequired = .UseCloseOrReqd
                    out.Roster.AlwaysPrintAllStaff = .Print.AlwaysPrintAllStaff
                    ' CType converts by underlying numeric value, so enmBreakPrinting must keep
                    ' the same numbering as the source Breaks value; the same holds for the Sort,
                    ' Publish and WholeDayLeaveAction conversions further down.
                    out.Roster.BreakPrint = CType(.Print.Breaks, modEnums.enmBreakPrinting)
                    out.Roster.CustomDeptOrder = .CustomDeptOrder
                    ' Header, Footer, FooterPerEmp, EmailRosterChanges and EnableDefaultPHRole are
                    ' Set/Value pairs. Each one is split into an on/off flag plus its text, and
                    ' the text is copied even when Set is False.
                    out.Roster.CustomHeader = .Print.Header.Set
                    out.Roster.CustomHeaderText = .Print.Header.Value
                    out.Roster.DayByDayDetailed = .Print.DayByDayDetailed
                    out.Roster.DoNotPrintUnassignedShiftsOnRoster = .Print.NoPrintUnassignedShifts
                    out.Roster.EnableAlertForMaxSplitHours = .EnableAlertForMaxSplitHours
                    out.Roster.EnableAlertForMaxDeptHours = .EnableAlertForMaxDeptHours
                    out.Roster.EnableBudgetDollarCheck = .EnableBudgetDollarCheck
                    out.Roster.EnableBudgetDollarCheckByDepartment = .EnableBudgetDollarCheckByDept
                    out.Roster.EnableManualTime = .EnableManualTime
                    out.Roster.EnableSearchingContextMenu = .UseSearchContextMenu
                    out.Roster.ExtendNotes = .ExtendNotes
                    out.Roster.MaxSplitMinutes = .MaxSplitMinutes
                    out.Roster.NoSalaryCost = .NoSalaryCost
                    out.Roster.PercentageBudgetLoading = .PcntBudgetLoading
                    out.Roster.PrintAllDepartmentsIfShiftMatches = .Print.AllDeptsIfShiftMatches
                    out.Roster.PrintBreaksInsteadOfDepts = .Print.BreaksInsteadOfDepts
                    out.Roster.PrintDailyCount = .Print.DailyCount
                    out.Roster.PrintRosterByDay = .Print.RosterByDay
                    out.Roster.PrintTextAtBottom = .Print.Footer.Set
                    out.Roster.OnlyPrintDaysWithShifts = .Print.OnlyPrintDaysWithShifts
                    out.Roster.SepNotesByDept = .SepNotesByDept
                    out.Roster.SortPrintedRoster = CType(.Print.Sort, modEnums.enmRosterSortOptions)
                    out.Roster.SpreadAmountAcrossBudgets = .SpreadAmtAcrossBudgets
                    out.Roster.TextToPrintAtBottom = .Print.Footer.Value
                    out.Roster.UseDailyNotes = .UseDailyNotes
                    out.Roster.UseGradient = .UseGradient
                    out.Roster.WholeDay_Leave_Request_RosterLeaveAction = CType(.WholeDayLeaveAction, clGlobalSettings.clRoster.eLeaveBehaviourIntoRoster)
                    out.Roster.EmailOnRosterChanges = .EmailRosterChanges.Set
                    out.Roster.RosterChangeEmails = .EmailRosterChanges.Value
                    out.Roster.EnableRosterByEmployeeFooter = .Print.FooterPerEmp.Set
                    out.Roster.RosterByEmployeeFooterText = .Print.FooterPerEmp.Value
                    out.Roster.UseQualifications = .UseQuals
                    out.Roster.MultiDepts = .MultiDepts
                    out.Roster.Publish = CType(.Publish, modEnums.enmRosterPublishOptions)
                    out.Roster.AllowDailyNote = .AllowDailyNotes
                    out.Roster.EnableDefaultPHRole = .EnableDefaultPHRole.Set
                    out.Roster.DefaultPHRole = .EnableDefaultPHRole.Value
                End With

                ' The result is always flagged as set up, whatever the input values were.
                out.SetupComplete = True

                'MYOB
                With .DB
                    ' The sense is inverted here: AllocTSToStartOfPeriod = True gives AllocTSToDay
                    ' = False, and False gives True.
                    out.MYOB.AllocTSToDay = Not .AllocTSToStartOfPeriod
                    out.MYOB.EmpJobCost = .EmpJobCost
                    out.MYOB.EnableSuppliers = .EnableSuppliers
                    out.MYOB.ByDepartment = .ByDept
                    out.MYOB.ByRole = .ByRole
                    ' A raw JobMapping of 0 becomes RoleAsClassOrProject and DeptAsClassOrProject
                    ' carries across. Any other value matches neither case, so out.MYOB.JobMapping
                    ' keeps whatever value clGlobalSettings gave it.
                    Select Case .JobMapping
                        Case 0
                            out.MYOB.JobMapping = modEnums.enmJobMapping.RoleAsClassOrProject
                        Case ObsaTo.Core.DBJobMapping.DeptAsClassOrProject
                            out.MYOB.JobMapping = modEnums.enmJobMapping.DeptAsClassOrProject
                    End Select
                    out.MYOB.CreateXeroEntriesIndividually = .CreateTSIndividually
                    out.MYOB.DefaultJobCode = .DefaultJobCode

                    ' The two branches write different flags. With UsingXero = True, CHECK_ONLY
                    ' gives UpdateRatesInXero = False and OnlyCheckHourlyRates = True. With
                    ' UsingXero = False, the same value gives DoNotUpdateHourlyRates = True and
                    ' OnlyCheckHourlyRates = True. An unlisted RateTreatment sets neither flag.
                    If UsingXero Then
                        Select Case .RateTreatment
                            Case ObsaTo.Core.DBRateTreatment.UPDATE
                                out.MYOB.UpdateRatesInXero = True
                                out.MYOB.OnlyCheckHourlyRates = False
                            Case ObsaTo.Core.DBRateTreatment.CHECK_ONLY
                                out.MYOB.UpdateRatesInXero = False
                                out.MYOB.OnlyCheckHourlyRates = True
                            Case ObsaTo.Core.DBRateTreatment.NO_UPDATE_OR_CHECK
                                out.MYOB.UpdateRatesInXero = False
                                out.MYOB.OnlyCheckHourlyRates = False
                        End Select
                    Else
                        ' DoNotUpdateHourlyRates is the negation of an update flag, so it is False
                        ' only for UPDATE.
                        Select Case .RateTreatment
                            Case ObsaTo.Core.DBRateTreatment.UPDATE
                                out.MYOB.DoNotUpdateHourlyRates = False
                                out.MYOB.OnlyCheckHourlyRates = False
                            Case ObsaTo.Core.DBRateTreatment.CHECK_ONLY
                                out.MYOB.DoNotUpdateHourlyRates = True
                                out.MYOB.OnlyCheckHourlyRates = True
                            Case ObsaTo.Core.DBRateTreatment.NO_UPDATE_OR_CHECK
                                out.MYOB.DoNotUpdateHourlyRates = True
                                out.MYOB.OnlyCheckHourlyRates = False
                        End Select
                    End If

                    out.MYOB.Driver = .Driver
                    With .Auth
                        out.MYOB.UserID = .Username
                        ' Passwords are fetched through helper functions that take the whole
                        ' UserSettings, not read from .Auth directly, and the results are forced
                        ' to String with CStr.
                        out.MYOB.Password = CStr(GetPassword(UserSettings))
                        out.MYOB.MyMYOBEmail = .Username2
                        out.MYOB.MyMYOBPassword = CStr(GetPassword2(UserSettings))
                        out.MYOB.PromptCred = .PromptAtConnect
                        out.MYOB.RemoteIPAddress = .RemoteIPAddress
                        out.MYOB.UseManualXeroAuth = .Manual
                        out.MYOB.UseMYOBCloud = .UseCloud
                        out.MYOB.UseFullManualXeroAuth = .FullManual
                    End With
                    out.MYOB.NoNegOneTS = .NoNegOneTS
                    out.MYOB.TimesheetColumnCount = .TSColCount
                    ' TimeoutSecs and SplitTimesheetBatches are Set/Value pairs too. Set becomes
                    ' the enable flag and Value is copied regardless.
                    out.MYOB.EnableTimeout = .TimeoutSecs.Set
                    out.MYOB.RequestTimeoutSeconds = .TimeoutSecs.Value
                    out.MYOB.EnableTimesheetBatchOverride = .SplitTimesheetBatches.Set
                    out.MYOB.SplitTimesheetBatches = .SplitTimesheetBatches.Value
                    ' Each TSColOrder entry becomes one clTimesheetColOrder carrying its Batch,
                    ' Column and Order. They are appended in source order, so an empty TSColOrder
                    ' adds nothing.
                    For J = 0 To .TSColOrder.Count - 1
                        With .TSColOrder(J)
                            Dim ColOrder As New clGlobalSettings.MyobSettings.clTimesheetColOrder(.Batch, .Column, .Order)
                            out.MYOB.TimesheetColumnOrder.Add(ColOrder)
                        End With
                    Next
                    out.MYOB.TimesheetStatus = .TimesheetStatus
                    ' Both flags come from the same MYOBEdition field, so at most one is True; any
                    ' other edition leaves both False.
                    out.MYOB.UseEnterprise = .MYOBEdition = ObsaTo.Core.MYOBEdition.ENTERPRISE
                    out.MYOB.UsePremier = .MYOBEdition = ObsaTo.Core.MYOBEdition.PREMIER
                End With

                'POS INTERFACE GROUP
                out.UsingRalderex = .POS.Type = ObsaTo.Core.POSType.RALDEREX
                ' The server name is copied even when Server.Set is False, and UsingPOSInterface
                ' follows only Server.Set. The server value is written both to RalderexServerName
                ' and into POSInterfaceSettings.
                out.RalderexServerName = .POS.Server.Value
                out.UsingPOSInterface = .POS.Server.Set
                SetServerName(out.POSInterfaceSettings, .POS.Server.Value)
                SetStoreCode(out.POSInterfaceSettings, .POS.StoreCode)
                out.POSInterfaceSettings.PosInterfaceType = CType(.POS.Type, modEnums.enmSalesType)
                SetUsername(GetCredentials(out.POSInterfaceSettings), .POS.Username)
                SetPassword(out.POSInterfaceSettings.Credentials, GetPOSPassword(UserSettings))
                out.POSInterfaceSettings.PosUnitDepartmentMapping.DefDeptorCC = .POS.DefDept
                ' UsingAPI follows StoreId.Set, and StoreID is copied whatever Set holds.
                out.POSInterfaceSettings.UsingAPI = .POS.StoreId.Set
                out.POSInterfaceSettings.StoreID = .POS.StoreId.Value
                ' Department units are merged by code. A code already present in
                ' PosUnits_By_Dept_Or_CC has its units replaced, and a new code is added. For
                ' example, if the target already holds code A and the source has A and B, the
                ' result has A with the source units plus B.
                For I = 0 To .POS.DeptUnits.Count - 1
                    Dim Code = .POS.DeptUnits.Keys(I)
                    Dim Units = .POS.DeptUnits(Code)
                    If out.POSInterfaceSettings.PosUnitDepartmentMapping.PosUnits_By_Dept_Or_CC.ContainsKey(Code) Then
                        out.POSInterfaceSettings.PosUnitDepartmentMapping.PosUnits_By_Dept_Or_CC(Code) = Units
                    Else
                        out.POSInterfaceSettings.PosUnitDepartmentMapping.PosUnits_By_Dept_Or_CC.Add(Code, Units)
                    End If
                Next
            End With

            With Mappings
                ''''''''''''
                'ACCRUALS'
                ''''''''''''
                For ProfileIdx = 0 To .AccrImport.Count - 1
                    Dim AccrProfileKey = .AccrImport.Keys(ProfileIdx)
                    Dim FileMapping As New clsGenericAccrImport.clsFileMapping
                    With .AccrImport(AccrProfileKey)
                        ' AccrInfo and IDList are converted the same way, with five fields copied
                        ' into a new ColCodePair per entry and order kept. Only the target list
                        ' differs.
                        For K = 0 To .AccrInfo.Count - 1
                            Dim AccrInfoPair As New clsGenericAccrImport.ColCodePair
                            With .AccrInfo(K)
                                AccrInfoPair.AccrualName = .AccrualName
                                AccrInfoPair.ColName = .ColName
                                AccrInfoPair.ColNum = .ColNum
                                AccrInfoPair.DesignerButtonName = .DesignBtnName
                                AccrInfoPair.DesignerButtonText = .DesignBtnText
                            End With
                            FileMapping.AccrualInfo.Add(AccrInfoPair)
                        Next
                        FileMapping.DataOrientation = CType(.DataOrientation, clsGenericAccrImport.clsFileMapping.eDataOrientation)
                        FileMapping.FindstaffUsing = CType(.StaffMatch, clsGenericAccrImport.clsFileMapping.eHowToFindStaff)
                        FileMapping.FirstRowOfColHeadings = .FirstRowColHead
                        ' When GuildStamp is not Set, the stamp is assigned Nothing, which gives
                        ' the default value of the stamp's type instead of any leftover Value.
                        If .GuildStamp.Set Then
                            FileMapping.GuildDateTimeStamp = .GuildStamp.Value
                        Else
                            FileMapping.GuildDateTimeStamp = Nothing
                        End If
                        For L = 0 To .IDList.Count - 1
                            Dim IdPair As New clsGenericAccrImport.ColCodePair
                            With .IDList(L)
                                IdPair.AccrualName = .AccrualName
                                IdPair.ColName = .ColName
                                IdPair.ColNum = .ColNum
                                IdPair.DesignerButtonName = .DesignBtnName
                                IdPair.DesignerButtonText = .DesignBtnText
                            End With
                            FileMapping.IDList.Add(IdPair)
                        Next
                        FileMapping.LastRowOfColHeadings = .LastRowColHead
                    End With
                    FileMapping.PayGroupBatch = AccrProfileKey.Batch
                    FileMapping.ProfileName = AccrProfileKey.ProfileName
                    out.ListOF_CustomAccrualImportLayout.Add(FileMapping)
                Next

                ''''''''''''''
                'DB TRANSLATE'
                ''''''''''''''
                For MapIdx = 0 To .DB.Count - 1
                    Dim BatchName = .DB.Keys(MapIdx)
                    With .DB(BatchName)
                        For ItemIdx = 0 To .Items.Count - 1
                            Dim MapKey = .Items.Keys(ItemIdx)
                            Dim NewMapping As New clGlobalSettings.MyobSettings.clMapping(BatchName, MapKey.PayGroup, MapKey.ColName, .Items(MapKey))
                            out.MYOB.Mappings.Add(NewMapping)
                        Next
                    End With
                Next

                ' Each accrual key already carries its batch, so this collection maps one to one
                ' with no nested loop. The employee mappings below work the same way.
                For AccrIdx = 0 To .DBAccruals.Count - 1
                    Dim AccrKey = .DBAccruals.Keys(AccrIdx)
                    Dim NewAccrMapping As New clGlobalSettings.MyobSettings.clAccrualMapping(AccrKey.Batch, AccrKey.AccrName, .DBAccruals(AccrKey))
                    out.MYOB.AccrualMappings.Add(NewAccrMapping)
                Next

                For EmpIdx = 0 To .DBEmps.Count - 1
                    Dim EmpKey = .DBEmps.Keys(EmpIdx)
                    Dim NewEmpMapping As New clGlobalSettings.MyobSettings.clEmployeeMapping(EmpKey.Batch, EmpKey.EmployeeMap, .DBEmps(EmpKey))
                    out.MYOB.EmployeeMappings.Add(NewEmpMapping)
                Next

                'Meridian Translations
                For TransIdx = 0 To .PayGroupTrans.Count - 1
                    Dim TransKey = .PayGroupTrans.Keys(TransIdx)
                    Dim NewTranslate As New clGlobalSettings.clTranslate
                    NewTranslate.EmployTypePrefix = TransKey.EmpTypePrefix
                    NewTranslate.JobClassContains = TransKey.JobClassContains
                    NewTranslate.PayGroup = .PayGroupTrans(TransKey)
                    out.Meridian.Add(NewTranslate)
                Next

                'Company files by site
                For SiteIdx = 0 To .SiteInfo.Count - 1
                    Dim SiteName = .SiteInfo.Keys(SiteIdx)
                    ' One clCoFile is added per site, named by the dictionary key, with DBName
                    ' stored as CompanyFile.
                    With .SiteInfo(SiteName)
                        Dim CoFile As New clGlobalSettings.MyobSettings.clCoFile
                        CoFile.SiteName = SiteName
                        CoFile.CompanyFile = .DBName
                        CoFile.JobNumber = .JobNumber
                        With .MYOBAdvanced
                            CoFile.MYOBAdvanced.URL = .URL
                            ' The client id and secret are read through getter functions on the
                            ' site's MYOBAdvanced object, looked up again from Mappings by
                            ' SiteName, and then converted to String with CStr. Only URL is copied
                            ' directly.
                            CoFile.MYOBAdvanced.ClientId = CStr(GetMyobAdvancedClientId(Mappings.SiteInfo(SiteName).MYOBAdvanced))
                            CoFile.MYOBAdvanced.ClientSecret = CStr(GetMyobAdvancedClientSecret(Mappings.SiteInfo(SiteName).MYOBAdvanced))
                        End With
                        out.MYOB.CompanyFiles.Add(CoFile)
                    End With
                Next

                'Store prefixes
                For StoreIdx = 0 To .StorePrefix.Count - 1
                    Dim StoreKey = .StorePrefix.Keys(StoreIdx)
                    Dim NewStoreMapping As New clGlobalSettings.clStoreMapping
                    NewStoreMapping.MeridianLocation = StoreKey.Location
                    NewStoreMapping.Prefix = .StorePrefix(StoreKey)
                    NewStoreMapping.SiteName = StoreKey.SiteCode
                    out.StoreMapping.Add(NewStoreMapping)
                Next
            End With

            ' The caller gets a fully populated new instance. Enum values that matched no Select
            ' Case branch above stay at clGlobalSettings defaults.
            Return out

        End Function

    End Module
End Namespace
