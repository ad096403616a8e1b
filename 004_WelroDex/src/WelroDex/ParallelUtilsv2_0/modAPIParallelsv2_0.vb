' Read and Write each pack the site name and _comodMain.BridaToAPIv2_0 into a ParallelJob and hand
' it, with ReadProcess or WriteProcess, to _comodLockForm.DoProcess. They then cast what comes
' back to ReadOutcome or ParallelJob and turn it into a Boolean result and any message box. The
' worker functions do one API call each and return a new object holding its result.
' PopulateclGlobalSettings copies a Parallel into clGlobalSettings, and ConvertFromGlobalSettings
' copies it back. The copy back covers only DBSettings and the DB, DBAccruals and DBEmps mappings,
' so every other mapping set in the target Parallel keeps what it already held.
Imports WelroDex.MappingUtilsv2_0
Namespace WelroDex.ParallelUtilsv2_0
''' <summary>
''' Translates payroll settings between the desktop clGlobalSettings model and the BridaToAPI
''' Parallel model, and loads or saves one site's Parallel through _comodLockForm.DoProcess.
''' </summary>
Public Module modAPIParallelsv2_0
    ''' <summary>
    ''' Result of ReadProcess. DoProcess returns it as Object, and Read casts it back to this type.
    ''' </summary>
    Private Class ReadOutcome
        Public OriginalParallels As ObsaTo.Core.Parallel
        Public ChangedParallels As ObsaTo.Core.Parallel
        Public Message As String
        Public Succeeded As Boolean
    End Class

    ''' <summary>
    ''' Input to both workers and the result type of WriteProcess. The instance WriteProcess returns
    ''' fills only Succeeded, Errors and Message, so its SiteName, Parallels and CoreApi are
    ''' Nothing.
    ''' </summary>
    Private Class ParallelJob
        Public SiteName As String
        Public OriginalParallels As ObsaTo.Core.Parallel
        Public ChangedParallels As ObsaTo.Core.Parallel
        Public Message As String
        ''' <summary>
        ''' Created empty with each instance, so Write can read Errors.Count without a null check.
        ''' </summary>
        Public Errors As New List(Of String)
        Public Succeeded As Boolean
        Public CoreApi As ObsaTo.Core
    End Class

    ''' <summary>
    ''' UpdatePercentage is never called here, so no progress is reported during the read.
    ''' </summary>
    Private Function ReadProcess(UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal WData As ParallelJob) As ReadOutcome
        ' Process
        ReadProcess = New ReadOutcome
        ' GetParallel's Boolean return becomes Succeeded. The new outcome's two Parallel fields
        ' and Message are passed in the argument positions for its results, and Read uses them
        ' only when Succeeded is True.
        ReadProcess.Succeeded = WData.CoreApi.GetParallel(WData.SiteName, ReadProcess.OriginalParallels, ReadProcess.ChangedParallels, ReadProcess.Message)
    End Function

    Private Function WriteProcess(UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal WData As ParallelJob) As ParallelJob
        ' Process
        WriteProcess = New ParallelJob
        ' The new job's own Errors list is passed in, so anything UpdateParallel adds to it
        ' reaches Write through the returned object.
        WriteProcess.Succeeded = WData.CoreApi.UpdateParallel(GetAuditDescription(), WData.SiteName, WData.OriginalParallels, WData.ChangedParallels, WriteProcess.Errors, WriteProcess.Message)
    End Function

    ''' <summary>
    ''' The result is a clone of the input whose main-settings members are replaced by the
    ''' parallel-prefixed ones. Code that reads MYOB, StoreMapping, Meridian or the custom accrual
    ''' layout then sees the parallel values.
    ''' </summary>
    Public Function ConvertGlobalSettingsToParallelSettings(GlobalSettings As clGlobalSettings) As clGlobalSettings
        ConvertGlobalSettingsToParallelSettings = Clone(Of clGlobalSettings)(GlobalSettings)
        ' These are plain assignments after the clone, so the three lists are the same List
        ' objects as in the source, and changes made through either object show in both.
        ConvertGlobalSettingsToParallelSettings.MYOB = GlobalSettings.Parallel
        ConvertGlobalSettingsToParallelSettings.StoreMapping = GlobalSettings.ParallelStoreMapping
        ConvertGlobalSettingsToParallelSettings.Meridian = GlobalSettings.ParallelMeridian
        ConvertGlobalSettingsToParallelSettings.ListOF_CustomAccrualImportLayout = GlobalSettings.ParallelListOF_CustomAccrualImportLayout
    End Function

    ''' <summary>
    ''' Writes clGlobalSettings into an existing Parallel. Any DBSettings field not assigned here
    ''' keeps its prior value. This includes JobMapping when neither Select case matches.
    ''' </summary>
    Public Sub ConvertFromGlobalSettings(ByRef IntoParallel As ObsaTo.Core.Parallel, GlobalSettings As clGlobalSettings)
        With IntoParallel.DBSettings
            ' Stored inverted: AllocTSToDay = True is saved as AllocTSToStartOfPeriod = False, and
            ' PopulateclGlobalSettings inverts it back.
            .AllocTSToStartOfPeriod = Not GlobalSettings.Parallel.AllocTSToDay
            .EmpJobCost = GlobalSettings.Parallel.EmpJobCost
            .EnableSuppliers = GlobalSettings.Parallel.EnableSuppliers
            .ByDept = GlobalSettings.Parallel.ByDepartment
            .ByRole = GlobalSettings.Parallel.ByRole
            ' Only two enum values are translated, and any other value leaves the target's
            ' JobMapping as it was. PopulateclGlobalSettings does not read JobMapping, EmpJobCost
            ' or EnableSuppliers back.
            Select Case GlobalSettings.Parallel.JobMapping
                Case modEnums.enmJobMapping.RoleAsClassOrProject
                    .JobMapping = ObsaTo.Core.DBJobMapping.RoleAsClassOrProject
                Case modEnums.enmJobMapping.DeptAsClassOrProject
                    .JobMapping = ObsaTo.Core.DBJobMapping.DeptAsClassOrProject
            End Select
            .CreateTSIndividually = GlobalSettings.Parallel.CreateXeroEntriesIndividually
            .DefaultJobCode = GlobalSettings.Parallel.DefaultJobCode
            ' In the branch taken when UsingXero(True) is False, OnlyCheckHourlyRates wins over
            ' DoNotUpdateHourlyRates. If both are True, the result is CHECK_ONLY, and reading that
            ' back sets both flags True.
            If UsingXero(True) Then
                If GlobalSettings.Parallel.OnlyCheckHourlyRates Then
                    .RateTreatment = ObsaTo.Core.DBRateTreatment.CHECK_ONLY
                ElseIf GlobalSettings.Parallel.OnlyCheckHourlyRates Then
                    .RateTreatment = ObsaTo.Core.DBRateTreatment.NO_UPDATE_OR_CHECK
                Else
                    .RateTreatment = ObsaTo.Core.DBRateTreatment.UPDATE
                End If
            Else
                If GlobalSettings.Parallel.OnlyCheckHourlyRates Then
                    .RateTreatment = ObsaTo.Core.DBRateTreatment.CHECK_ONLY
                ElseIf GlobalSettings.Parallel.DoNotUpdateHourlyRates Then
                    .RateTreatment = ObsaTo.Core.DBRateTreatment.NO_UPDATE_OR_CHECK
                Else
                    .RateTreatment = ObsaTo.Core.DBRateTreatment.UPDATE
                End If
            End If
            .Driver = GlobalSettings.Parallel.Driver
            Dim Auth As ObsaTo.Core.DBAuth = .Auth
            Auth.Username = GlobalSettings.Parallel.UserID
            Auth.Password = GlobalSettings.Parallel.Password
            Auth.Username2 = GlobalSettings.Parallel.MyMYOBEmail
            Auth.Password2 = GlobalSettings.Parallel.MyMYOBPassword
            Auth.PromptAtConnect = GlobalSettings.Parallel.PromptCred
            Auth.RemoteIPAddress = GlobalSettings.Parallel.RemoteIPAddress
            Auth.Manual = GlobalSettings.Parallel.UseManualXeroAuth
            Auth.UseCloud = GlobalSettings.Parallel.UseMYOBCloud
            Auth.FullManual = GlobalSettings.Parallel.UseFullManualXeroAuth
            .NoNegOneTS = GlobalSettings.Parallel.NoNegOneTS
            .TSColCount = GlobalSettings.Parallel.TimesheetColumnCount
            .TimeoutSecs.Set = GlobalSettings.Parallel.EnableTimeout
            .TimeoutSecs.Value = GlobalSettings.Parallel.RequestTimeoutSeconds
            .SplitTimesheetBatches.Set = GlobalSettings.Parallel.EnableTimesheetBatchOverride
            .SplitTimesheetBatches.Value = GlobalSettings.Parallel.SplitTimesheetBatches

            ' The column order list is rebuilt from scratch, so entries removed in the settings do
            ' not survive in the Parallel. Entries keep the list order of TimesheetColumnOrder.
            .TSColOrder.Clear()
            Dim TSColIKey = GlobalSettings.Parallel.TimesheetColumnOrder.Count - 1
            For TSColI = 0 To TSColIKey
                Dim TSColOrder As New ObsaTo.Core.DBTSColOrder
                TSColOrder.Batch = GlobalSettings.Parallel.TimesheetColumnOrder(TSColI).Batch
                TSColOrder.Column = GlobalSettings.Parallel.TimesheetColumnOrder(TSColI).ColumnName
                TSColOrder.Order = GlobalSettings.Parallel.TimesheetColumnOrder(TSColI).OrderNumber

                .TSColOrder.Add(TSColOrder)
            Next
            .TimesheetStatus = GlobalSettings.Parallel.TimesheetStatus
            ' UseEnterprise is checked before UsePremier, so if both are True the edition becomes
            ' ENTERPRISE. With neither set, it becomes PLUS, which reads back as both False.
            If GlobalSettings.Parallel.UseEnterprise Then
                .MYOBEdition = ObsaTo.Core.MYOBEdition.ENTERPRISE
            ElseIf GlobalSettings.Parallel.UsePremier Then
                .MYOBEdition = ObsaTo.Core.MYOBEdition.PREMIER
            Else
                .MYOBEdition = ObsaTo.Core.MYOBEdition.PLUS
            End If
        End With

        ' Each pay-category mapping is filed under its Batch, keyed by PayGroup and ColName, after
        ' the old table is cleared.
        IntoParallel.Mappings.DB.Clear()
        Dim MappingsKey = GlobalSettings.Parallel.Mappings.Count - 1
        For MappingsI = 0 To MappingsKey
            Dim Batch As String = GlobalSettings.Parallel.Mappings(MappingsI).Batch
            Dim MappingKey As New ObsaTo.Core.DBMappingKey
            MappingKey.PayGroup = GlobalSettings.Parallel.Mappings(MappingsI).PayGroup
            MappingKey.ColName = GlobalSettings.Parallel.Mappings(MappingsI).ColumnName
            IntoParallel.Mappings.DB(Batch).Items(MappingKey) = GlobalSettings.Parallel.Mappings(MappingsI).MYOBPayCategory
        Next
        ' Accrual mappings are keyed by accrual name and batch. Employee mappings below are keyed
        ' by employee map and batch. Both tables are cleared first, so they hold only the current
        ' settings.
        IntoParallel.Mappings.DBAccruals.Clear()
        Dim DBAccrualKey = GlobalSettings.Parallel.AccrualMappings.Count - 1
        For DBAccrualI = 0 To DBAccrualKey
            With GlobalSettings.Parallel.AccrualMappings(DBAccrualI)
                Dim DBAccrualMapping As New ObsaTo.Core.DBAccrualMappingKey
                DBAccrualMapping.AccrName = .AccrualName
                DBAccrualMapping.Batch = .Batch
                IntoParallel.Mappings.DBAccruals(DBAccrualMapping) = .MYOBAccrual
            End With
        Next
        IntoParallel.Mappings.DBEmps.Clear()
        Dim DBEmpKey = GlobalSettings.Parallel.EmployeeMappings.Count - 1
        For DBEmpI = 0 To DBEmpKey
            With GlobalSettings.Parallel.EmployeeMappings(DBEmpI)
                Dim DBEmpMapping As New ObsaTo.Core.DBEmployeeMappingKey
                DBEmpMapping.EmployeeMap = .EmployeeMap
                DBEmpMapping.Batch = .Batch
                IntoParallel.Mappings.DBEmps(DBEmpMapping) = .MYOBEmployeeMap
            End With
        Next

    End Sub

    ''' <summary>
    ''' Fills GlobalSettings from a Parallel. Every mapping list and translation list is assigned a
    ''' new list before it is filled, so their earlier contents are dropped.
    ''' </summary>
    Public Sub PopulateclGlobalSettings(ByRef GlobalSettings As clGlobalSettings, Parallel As ObsaTo.Core.Parallel)
        ' Parallel is ByVal, so this substitute default object does not reach the caller. A
        ' missing Parallel yields settings filled from the object's defaults.
        If Parallel Is Nothing Then Parallel = New ObsaTo.Core.Parallel
        With Parallel.DBSettings
            GlobalSettings.Parallel.AllocTSToDay = Not .AllocTSToStartOfPeriod
            GlobalSettings.Parallel.ByDepartment = .ByDept
            GlobalSettings.Parallel.ByRole = .ByRole
            GlobalSettings.Parallel.CreateXeroEntriesIndividually = .CreateTSIndividually
            GlobalSettings.Parallel.DefaultJobCode = .DefaultJobCode
            ' Each RateTreatment value sets both flags, and a value outside the three cases leaves
            ' them unchanged. For example, NO_UPDATE_OR_CHECK in the other branch gives
            ' DoNotUpdateHourlyRates True and OnlyCheckHourlyRates False, and writing that back
            ' gives NO_UPDATE_OR_CHECK again.
            If UsingXero(True) Then
                Select Case .RateTreatment
                    Case ObsaTo.Core.DBRateTreatment.UPDATE
                        GlobalSettings.Parallel.UpdateRatesInXero = True
                        GlobalSettings.Parallel.OnlyCheckHourlyRates = False
                    Case ObsaTo.Core.DBRateTreatment.CHECK_ONLY
                        GlobalSettings.Parallel.UpdateRatesInXero = False
                        GlobalSettings.Parallel.OnlyCheckHourlyRates = True
                    Case ObsaTo.Core.DBRateTreatment.NO_UPDATE_OR_CHECK
                        GlobalSettings.Parallel.UpdateRatesInXero = False
                        GlobalSettings.Parallel.OnlyCheckHourlyRates = False
                End Select
            Else
                Select Case .RateTreatment
                    Case ObsaTo.Core.DBRateTreatment.UPDATE
                        GlobalSettings.Parallel.DoNotUpdateHourlyRates = False
                        GlobalSettings.Parallel.OnlyCheckHourlyRates = False
                    Case ObsaTo.Core.DBRateTreatment.CHECK_ONLY
                        GlobalSettings.Parallel.DoNotUpdateHourlyRates = True
                        GlobalSettings.Parallel.OnlyCheckHourlyRates = True
                    Case ObsaTo.Core.DBRateTreatment.NO_UPDATE_OR_CHECK
                        GlobalSettings.Parallel.DoNotUpdateHourlyRates = True
                        GlobalSettings.Parallel.OnlyCheckHourlyRates = False
                End Select
            End If
            GlobalSettings.Parallel.Driver = .Driver
            With .Auth
                GlobalSettings.Parallel.UserID = .Username
                ' GetPassword and GetPassword2 read the same Auth fields the With block points at,
                ' so this matches reading .Password and .Password2 directly.
                GlobalSettings.Parallel.Password = GetPassword(Parallel)
                GlobalSettings.Parallel.MyMYOBEmail = .Username2
                GlobalSettings.Parallel.MyMYOBPassword = GetPassword2(Parallel)
                GlobalSettings.Parallel.PromptCred = .PromptAtConnect
                GlobalSettings.Parallel.RemoteIPAddress = .RemoteIPAddress
                GlobalSettings.Parallel.UseManualXeroAuth = .Manual
                GlobalSettings.Parallel.UseMYOBCloud = .UseCloud
                GlobalSettings.Parallel.UseFullManualXeroAuth = .FullManual
            End With
            GlobalSettings.Parallel.NoNegOneTS = .NoNegOneTS
            GlobalSettings.Parallel.TimesheetColumnCount = .TSColCount
            GlobalSettings.Parallel.EnableTimeout = .TimeoutSecs.Set
            GlobalSettings.Parallel.RequestTimeoutSeconds = .TimeoutSecs.Value
            GlobalSettings.Parallel.EnableTimesheetBatchOverride = .SplitTimesheetBatches.Set
            GlobalSettings.Parallel.SplitTimesheetBatches = .SplitTimesheetBatches.Value

            ' Each DBTSColOrder becomes a clTimesheetColOrder built from batch, column and order,
            ' in the same index order.
            Dim TSColIKey = .TSColOrder.Count - 1
            For TSColI = 0 To TSColIKey
                With .TSColOrder(TSColI)
                    Dim TSColOrder As New clGlobalSettings.MyobSettings.clTimesheetColOrder(.Batch, .Column, .Order)
                    GlobalSettings.Parallel.TimesheetColumnOrder.Add(TSColOrder)
                End With
            Next
            GlobalSettings.Parallel.TimesheetStatus = .TimesheetStatus
            ' At most one of the two flags can be True, since MYOBEdition holds a single value.
            ' PLUS or any other edition leaves both False.
            GlobalSettings.Parallel.UseEnterprise = (.MYOBEdition = ObsaTo.Core.MYOBEdition.ENTERPRISE)
            GlobalSettings.Parallel.UsePremier = (.MYOBEdition = ObsaTo.Core.MYOBEdition.PREMIER)
        End With
        With Parallel.Mappings
            ' Each AccrImport entry becomes one clsFileMapping. Its key supplies the batch and
            ' profile name, and its value supplies the columns, ID list and layout settings.
            GlobalSettings.ParallelListOF_CustomAccrualImportLayout = New List(Of clsGenericAccrImport.clsFileMapping)
            Dim AccrImportKey = .AccrImport.Count - 1
            For AccrImportI = 0 To AccrImportKey
                ' The dictionary-style tables here are walked by position through Keys(i), and
                ' each value is then fetched with that key.
                Dim AccrImportMapping = .AccrImport.Keys(AccrImportI)
                Dim CustAccr As New clsGenericAccrImport.clsFileMapping
                With .AccrImport.Item(AccrImportMapping)
                    Dim AccrInfoKey = .AccrInfo.Count - 1
                    For AccrInfoI = 0 To AccrInfoKey
                        Dim accrD As New clsGenericAccrImport.ColCodePair
                        With .AccrInfo(AccrInfoI)
                            accrD.AccrualName = .AccrualName
                            accrD.ColName = .ColName
                            accrD.ColNum = .ColNum
                            accrD.DesignerButtonName = .DesignBtnName
                            accrD.DesignerButtonText = .DesignBtnText
                        End With

                        CustAccr.AccrualInfo.Add(accrD)

                    Next
                    ' Orientation and staff-matching values are converted by CType, so their
                    ' numeric values must agree between the API enums and the clsFileMapping
                    ' enums.
                    CustAccr.DataOrientation = CType(.DataOrientation, clsGenericAccrImport.clsFileMapping.eDataOrientation)
                    CustAccr.FindstaffUsing = CType(.StaffMatch, clsGenericAccrImport.clsFileMapping.eHowToFindStaff)
                    CustAccr.FirstRowOfColHeadings = .FirstRowColHead
                    ' When the stamp is not Set, GuildDateTimeStamp is assigned Nothing and does
                    ' not carry the stored Value.
                    If .GuildStamp.Set Then CustAccr.GuildDateTimeStamp = .GuildStamp.Value Else CustAccr.GuildDateTimeStamp = Nothing

                    Dim IDListKey = .IDList.Count - 1
                    For IDListI = 0 To IDListKey
                        Dim ID As New clsGenericAccrImport.ColCodePair
                        With .IDList(IDListI)
                            ID.AccrualName = .AccrualName
                            ID.ColName = .ColName
                            ID.ColNum = .ColNum
                            ID.DesignerButtonName = .DesignBtnName
                            ID.DesignerButtonText = .DesignBtnText
                        End With

                        CustAccr.IDList.Add(ID)
                    Next
                    CustAccr.LastRowOfColHeadings = .LastRowColHead
                End With
                CustAccr.PayGroupBatch = AccrImportMapping.Batch
                CustAccr.ProfileName = AccrImportMapping.ProfileName

                GlobalSettings.ParallelListOF_CustomAccrualImportLayout.Add(CustAccr)
            Next
            ' DB is nested two levels deep, batch then PayGroup and ColName, so each inner item
            ' becomes one flat clMapping carrying its batch.
            GlobalSettings.Parallel.Mappings = New List(Of clGlobalSettings.MyobSettings.clMapping)
            Dim MappingsKey = .DB.Count - 1
            For MappingsI = 0 To MappingsKey
                Dim Batch As String = .DB.Keys(MappingsI)
                With .DB(Batch)
                    Dim MappingsNKey = .Items.Count - 1
                    For MappingsNI = 0 To MappingsNKey
                        Dim MappingKey = .Items.Keys(MappingsNI)
                        Dim Mapping As New clGlobalSettings.MyobSettings.clMapping(Batch, MappingKey.PayGroup, MappingKey.ColName, .Items.Item(MappingKey))
                        GlobalSettings.Parallel.Mappings.Add(Mapping)
                    Next
                End With
            Next
            GlobalSettings.Parallel.AccrualMappings = New List(Of clGlobalSettings.MyobSettings.clAccrualMapping)
            Dim DBAccrualKey = .DBAccruals.Count - 1
            For DBAccrualI = 0 To DBAccrualKey
                ' The key supplies Batch and AccrName and the stored value is the target accrual.
                ' Employee mappings below follow the same shape with EmployeeMap.
                Dim DBAccrualKeys = .DBAccruals.Keys(DBAccrualI)
                Dim DBAccrualMapping As New clGlobalSettings.MyobSettings.clAccrualMapping(DBAccrualKeys.Batch, DBAccrualKeys.AccrName, .DBAccruals.Item(DBAccrualKeys))
                GlobalSettings.Parallel.AccrualMappings.Add(DBAccrualMapping)
            Next
            GlobalSettings.Parallel.EmployeeMappings = New List(Of clGlobalSettings.MyobSettings.clEmployeeMapping)
            Dim DBEmpKey = .DBEmps.Count - 1
            For DBEmpI = 0 To DBEmpKey
                Dim DBEmps = .DBEmps.Keys(DBEmpI)
                Dim DBEmpMapping As New clGlobalSettings.MyobSettings.clEmployeeMapping(DBEmps.Batch, DBEmps.EmployeeMap, .DBEmps.Item(DBEmps))
                GlobalSettings.Parallel.EmployeeMappings.Add(DBEmpMapping)
            Next
            ' Each PayGroupTrans key gives the employment-type prefix and job-class text, and its
            ' value is the pay group they translate to.
            GlobalSettings.ParallelMeridian = New List(Of clGlobalSettings.clTranslate)
            Dim PayGroupTransKey = .PayGroupTrans.Count - 1
            For PayGroupTransI = 0 To PayGroupTransKey
                Dim PayGroupTrans = .PayGroupTrans.Keys(PayGroupTransI)
                Dim Translate As New clGlobalSettings.clTranslate
                Translate.EmployTypePrefix = PayGroupTrans.EmpTypePrefix
                Translate.JobClassContains = PayGroupTrans.JobClassContains
                Translate.PayGroup = .PayGroupTrans.Item(PayGroupTrans)
                GlobalSettings.ParallelMeridian.Add(Translate)
            Next
            ' One clCoFile is built per SiteInfo entry. The site name comes from the key, and the
            ' file name, job number and advanced URL come from the value.
            GlobalSettings.Parallel.CompanyFiles = New List(Of clGlobalSettings.MyobSettings.clCoFile)
            Dim SiteInfoKey = .SiteInfo.Count - 1
            For SiteInfoI = 0 To SiteInfoKey
                Dim SiteName As String = .SiteInfo.Keys(SiteInfoI)
                With .SiteInfo.Item(SiteName)
                    Dim CoFile As New clGlobalSettings.MyobSettings.clCoFile
                    CoFile.SiteName = SiteName
                    CoFile.CompanyFile = .DBName
                    CoFile.JobNumber = .JobNumber
                    With .MYOBAdvanced
                        CoFile.MYOBAdvanced.URL = .URL
                        ' The client id and secret are read through modAPIMappingsv2_0 with the
                        ' entry looked up again by SiteName, not taken from the With target.
                        CoFile.MYOBAdvanced.ClientId = modAPIMappingsv2_0.GetMYOBAdvancedClientId(Parallel.Mappings.SiteInfo(SiteName).MYOBAdvanced)
                        CoFile.MYOBAdvanced.ClientSecret = modAPIMappingsv2_0.GetMYOBAdvancedClientSecret(Parallel.Mappings.SiteInfo(SiteName).MYOBAdvanced)
                    End With

                    GlobalSettings.Parallel.CompanyFiles.Add(CoFile)
                End With
            Next
            ' StorePrefix keys give location and site code, and the value is the prefix. All three
            ' land in one clStoreMapping.
            GlobalSettings.ParallelStoreMapping = New List(Of clGlobalSettings.clStoreMapping)
            Dim StorePrefixKey = .StorePrefix.Count - 1
            For StorePrefixI = 0 To StorePrefixKey
                Dim StorePrefix = .StorePrefix.Keys(StorePrefixI)
                Dim StorMapping As New clGlobalSettings.clStoreMapping
                StorMapping.MeridianLocation = StorePrefix.Location
                StorMapping.Prefix = .StorePrefix.Item(StorePrefix)
                StorMapping.SiteName = StorePrefix.SiteCode
                GlobalSettings.ParallelStoreMapping.Add(StorMapping)
            Next
        End With

    End Sub
    Public Function GetPassword(ByVal parallel As ObsaTo.Core.Parallel) As String
        GetPassword = parallel.DBSettings.Auth.Password
    End Function
    Public Function GetPassword2(ByVal parallel As ObsaTo.Core.Parallel) As String
        GetPassword2 = parallel.DBSettings.Auth.Password2
    End Function
    ''' <summary>
    ''' Returns True only in two cases. The first is a successful read, which sets both out
    ''' parameters. The second is a failure whose message matches a string-table text built around
    ''' the site name; that case sets only outParallelsToChange, to a new empty Parallel, and leaves
    ''' outOrigParallels as passed in.
    ''' </summary>
    Public Function Read(Form As Form, SiteName As String, ByRef outOrigParallels As ObsaTo.Core.Parallel, ByRef outParallelsToChange As ObsaTo.Core.Parallel, Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim vIn As New ParallelJob
        vIn.SiteName = SiteName
        vIn.CoreApi = _comodMain.BridaToAPIv2_0

        Dim q As ReadOutcome = CType(_comodLockForm.DoProcess(Form, AddressOf ReadProcess, vIn, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), ReadOutcome)
        ' A Nothing result from DoProcess is treated as failure with no message box shown here.
        If q Is Nothing Then
            Read = False
        ElseIf q.Succeeded Then
            outOrigParallels = q.OriginalParallels
            outParallelsToChange = q.ChangedParallels
            Read = True
        ElseIf q.Message = Global.StringTable.StringTable.GetMessageText(7216) & SiteName & Global.StringTable.StringTable.GetMessageText(7064) Then
            outParallelsToChange = New ObsaTo.Core.Parallel
            Read = True
        ElseIf SuppressAllErrorMessages Then
            Read = False
        Else
            ' The message box is owned by Form and titled with the assembly name, and it is shown
            ' only when messages are not suppressed.
            MessageBox.Show(Form, q.Message, My.Application.Info.AssemblyName)
            Read = False
        End If
    End Function

    ''' <summary>
    ''' Passes both the original and changed Parallel to UpdateParallel. Returns False on a Nothing
    ''' result or failure, and True on success, even if errors were reported.
    ''' </summary>
    Public Function Write(Form As Form, SiteName As String, OrigParallels As ObsaTo.Core.Parallel, ChangedParallels As ObsaTo.Core.Parallel, Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim vIn As New ParallelJob

        vIn.SiteName = SiteName
        vIn.OriginalParallels = OrigParallels
        vIn.ChangedParallels = ChangedParallels
        vIn.CoreApi = _comodMain.BridaToAPIv2_0

        Dim q As ParallelJob = CType(_comodLockForm.DoProcess(Form, AddressOf WriteProcess, vIn, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), ParallelJob)
        If q Is Nothing Then
            Write = False
            Exit Function
        End If

        ' This message box is gated by SuppressAllErrorMessages, like the one in Read.
        If Not q.Succeeded Then
            If Not SuppressAllErrorMessages Then MessageBox.Show(Form, q.Message, My.Application.Info.AssemblyName)
            Write = False
            Exit Function
        End If

        ' On success, the collected Errors are joined into one message box. This box is shown even
        ' when SuppressAllErrorMessages is True, and it does not change the True result.
        If q.Errors.Count > 0 Then
            Dim A As String = ""
            For i = 0 To q.Errors.Count - 1
                ' Lines are joined with a newline between entries and none before the first. For
                ' example, errors "a" and "b" give "a", a line break, then "b".
                A = A & If(A = "", "", vbNewLine) & q.Errors(i)
            Next

            MessageBox.Show(Form, A, My.Application.Info.AssemblyName)
        End If

        Write = True
    End Function
End Module
End Namespace
