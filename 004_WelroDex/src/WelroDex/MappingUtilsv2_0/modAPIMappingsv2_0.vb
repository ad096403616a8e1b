' Moves site mapping data between the client's settings objects (clGlobalSettings and the
' clsGenericAccrImport layouts) and the Core.Mappings structure, and reads and writes that
' structure for one site through _comodMain.BridaToAPIv2_0. Read and Write each fill a
' MappingRequest, pass the private GetMappings or UpdateMappings worker to
' _comodLockForm.DoProcess with the calling form, and turn what comes back into a Boolean plus
' message boxes. The lookup functions scan a Core.Mappings collection by index in key order. Those
' that return one result give the first match, or "", -1 or Nothing when none is found. Converting
' into Core.Mappings takes two calls, one for the pay-category, accrual and employee maps and one
' for the accrual import layouts. PopulateclGlobalSettings writes every settings list back in one
' call and replaces what those lists held.
Imports ObsaTo
Imports WelroDex.PayGroupUtilsv2_0

Namespace WelroDex.MappingUtilsv2_0
Public Module modAPIMappingsv2_0

    ''' <summary>
    ''' Result of GetMappings as handed back through DoProcess: the two Mappings copies filled by
    ''' the API call, its message, and whether the call succeeded.
    ''' </summary>
    Private Class MappingReadResult
        Public OriginalMappings As Core.Mappings
        Public MappingsToChange As Core.Mappings
        Public Message As String
        Public Succeeded As Boolean
    End Class

    ''' <summary>
    ''' Carries the inputs to either worker and, as UpdateMappings' return value, its outcome;
    ''' Errors starts as an empty list, so Write can read its Count even when the API adds nothing.
    ''' </summary>
    Private Class MappingRequest
        Public SiteName As String
        Public OriginalMappings As Core.Mappings
        Public NewMappings As Core.Mappings
        Public Message As String
        Public Errors As New List(Of String)
        Public Succeeded As Boolean
        ''' <summary>
        ''' The workers reach the API only through this field, so Read and Write must set it before
        ''' calling DoProcess.
        ''' </summary>
        Public BridaToApi As Core
    End Class

    ''' <summary>
    ''' Its signature fits what DoProcess invokes through AddressOf; the API call fills
    ''' OriginalMappings, MappingsToChange and Message through its arguments and returns success.
    ''' </summary>
    Private Function GetMappings(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As MappingRequest) As MappingReadResult

        GetMappings = New MappingReadResult
        ' The result object is created first so that its fields can serve as the output arguments
        ' of the API call.
        GetMappings.Succeeded = Params.BridaToApi.GetMappings(Params.SiteName, GetMappings.OriginalMappings, GetMappings.MappingsToChange, GetMappings.Message)

    End Function

    ''' <summary>
    ''' Sends both the original and the new mappings together with the audit description from
    ''' _comodMain, and collects per-item errors into a fresh request object that Write inspects; a
    ''' True result can still carry errors.
    ''' </summary>
    Private Function UpdateMappings(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As MappingRequest) As MappingRequest

        UpdateMappings = New MappingRequest
        UpdateMappings.Succeeded = Params.BridaToApi.UpdateMappings(_comodMain.GetAuditDescription, Params.SiteName, Params.OriginalMappings, Params.NewMappings, UpdateMappings.Errors, UpdateMappings.Message)

    End Function

    ''' <summary>
    ''' Rebuilds only the DB, DBAccruals and DBEmps collections from the settings lists; accrual
    ''' import layouts come from ConvertFromAccrualImportLayout, and the other Mappings collections
    ''' keep their contents. Each rebuilt collection is cleared first, so keys no longer in the
    ''' settings do not survive.
    ''' </summary>
    Public Sub ConvertFromGlobalSettings(ByRef IntoMappings As Core.Mappings, GlobalSettings As clGlobalSettings)
        IntoMappings.DB.Clear()
        For Each Mapping In GlobalSettings.MYOB.Mappings
            Dim key As Core.DBMappingKey = New Core.DBMappingKey
            key.PayGroup = Mapping.PayGroup
            key.ColName = Mapping.ColumnName
            ' Pay-category mappings are grouped per batch: the batch selects the DBBatchMapping,
            ' and pay group plus column name form the item key, so two settings rows that share
            ' batch, pay group and column write to the same key.
            IntoMappings.DB(Mapping.Batch).Items(key) = Mapping.MYOBPayCategory
        Next
        IntoMappings.DBAccruals.Clear()
        For Each AccruMapping In GlobalSettings.MYOB.AccrualMappings
            Dim Key As Core.DBAccrualMappingKey = New Core.DBAccrualMappingKey
            Key.AccrName = AccruMapping.AccrualName
            Key.Batch = AccruMapping.Batch
            ' Keyed by accrual name and batch, so the same accrual name can map to a different
            ' value in each batch.
            IntoMappings.DBAccruals(Key) = AccruMapping.MYOBAccrual
        Next
        IntoMappings.DBEmps.Clear()
        For Each EmpMapping In GlobalSettings.MYOB.EmployeeMappings
            Dim Key As Core.DBEmployeeMappingKey = New Core.DBEmployeeMappingKey
            Key.EmployeeMap = EmpMapping.EmployeeMap
            Key.Batch = EmpMapping.Batch
            ' Employee mappings are keyed the same way, by the employee column and batch, with the
            ' mapped value stored against that key.
            IntoMappings.DBEmps(Key) = EmpMapping.MYOBEmployeeMap
        Next
    End Sub
    Public Sub ConvertFromAccrualImportLayout(ByRef IntoMappings As Core.Mappings, AccrualImportLayout As List(Of clsGenericAccrImport.clsFileMapping))
        ' Replaces the whole layout list rather than clearing it; each settings layout is keyed by
        ' its batch and profile name.
        IntoMappings.AccrImport = New Core.APIDictionaryList(Of Core.AccrualFileMappingKey, Core.AccrualFileMapping)
        For i = 0 To AccrualImportLayout.Count - 1
            Dim ID As Core.AccrualFileMappingKey = New Core.AccrualFileMappingKey
            ID.Batch = AccrualImportLayout(i).PayGroupBatch
            ID.ProfileName = AccrualImportLayout(i).ProfileName
            ' The layout is read by key from the freshly created list and filled in place below,
            ' rather than being built separately and then added.
            Dim Layout As Core.AccrualFileMapping = IntoMappings.AccrImport(ID)
            For j = 0 To AccrualImportLayout(i).AccrualInfo.Count - 1
                Dim code As Core.ColCodePair = New Core.ColCodePair
                With AccrualImportLayout(i).AccrualInfo(j)
                    code.AccrualName = .AccrualName
                    code.ColName = .ColName
                    code.ColNum = .ColNum
                    code.DesignBtnName = .DesignerButtonName
                    code.DesignBtnText = .DesignerButtonText
                End With
                Layout.AccrInfo.Add(code)
            Next
            Layout.DataOrientation = AccrualImportLayout(i).DataOrientation
            Layout.FirstRowColHead = AccrualImportLayout(i).FirstRowOfColHeadings
            ' The nullable stamp is split into a Set flag and a Value; Value is written only when
            ' a stamp exists, so without one it keeps whatever the new layout holds.
            Layout.GuildStamp.Set = AccrualImportLayout(i).GuildDateTimeStamp.HasValue
            If Layout.GuildStamp.Set Then Layout.GuildStamp.Value = AccrualImportLayout(i).GuildDateTimeStamp.Value
            ' ID columns are copied with the same field mapping as the accrual columns; only the
            ' target list differs.
            For j = 0 To AccrualImportLayout(i).IDList.Count - 1
                Dim code As Core.ColCodePair = New Core.ColCodePair
                With AccrualImportLayout(i).IDList(j)
                    code.AccrualName = .AccrualName
                    code.ColName = .ColName
                    code.ColNum = .ColNum
                    code.DesignBtnName = .DesignerButtonName
                    code.DesignBtnText = .DesignerButtonText
                End With
                Layout.IDList.Add(code)
            Next
            Layout.LastRowColHead = AccrualImportLayout(i).LastRowOfColHeadings
            Layout.StaffMatch = AccrualImportLayout(i).FindstaffUsing
        Next
    End Sub

    ''' <summary>
    ''' Reverses the two Convert subs and also writes out the pay-group translations, store prefixes
    ''' and site info. Each target list is replaced by a new one built from Mappings, so settings
    ''' entries with no counterpart in Mappings are dropped.
    ''' </summary>
    Public Sub PopulateclGlobalSettings(ByRef GlobalSettings As clGlobalSettings, Mappings As Core.Mappings)
        GlobalSettings.MYOB.Mappings = New List(Of clGlobalSettings.MyobSettings.clMapping)
        ' Flattens the two-level DB map into one settings row per item in each batch: batch B1
        ' with two items and B2 with one give three rows, each carrying its batch key.
        For i = 0 To Mappings.DB.Count - 1
            Dim Key As String = Mappings.DB.Keys(i)
            Dim DBMap As Core.DBBatchMapping = Mappings.DB(Key)
            For j = 0 To DBMap.Items.Count - 1
                Dim ItemKey As Core.DBMappingKey = DBMap.Items.Keys(j)
                Dim DBItemMap As clGlobalSettings.MyobSettings.clMapping = New clGlobalSettings.MyobSettings.clMapping(Key, ItemKey.PayGroup, ItemKey.ColName, DBMap.Items(ItemKey))
                GlobalSettings.MYOB.Mappings.Add(DBItemMap)
            Next
        Next
        ' Employee and accrual keys are split back into their batch and name parts, with the
        ' mapped value as the third constructor argument.
        GlobalSettings.MYOB.EmployeeMappings = New List(Of clGlobalSettings.MyobSettings.clEmployeeMapping)
        For i = 0 To Mappings.DBEmps.Count - 1
            Dim Key As Core.DBEmployeeMappingKey = Mappings.DBEmps.Keys(i)
            Dim DBMap As clGlobalSettings.MyobSettings.clEmployeeMapping = New clGlobalSettings.MyobSettings.clEmployeeMapping(Key.Batch, Key.EmployeeMap, Mappings.DBEmps(Key))
            GlobalSettings.MYOB.EmployeeMappings.Add(DBMap)
        Next
        GlobalSettings.MYOB.AccrualMappings = New List(Of clGlobalSettings.MyobSettings.clAccrualMapping)
        For i = 0 To Mappings.DBAccruals.Count - 1
            Dim Key As Core.DBAccrualMappingKey = Mappings.DBAccruals.Keys(i)
            Dim DBAccrual As clGlobalSettings.MyobSettings.clAccrualMapping = New clGlobalSettings.MyobSettings.clAccrualMapping(Key.Batch, Key.AccrName, Mappings.DBAccruals(Key))
            GlobalSettings.MYOB.AccrualMappings.Add(DBAccrual)
        Next
        GlobalSettings.ListOF_CustomAccrualImportLayout = New List(Of clsGenericAccrImport.clsFileMapping)
        ' Each import layout is rebuilt field by field, with its key supplying the batch and
        ' profile name.
        For i = 0 To Mappings.AccrImport.Count - 1
            Dim Key As Core.AccrualFileMappingKey = Mappings.AccrImport.Keys(i)
            Dim File As clsGenericAccrImport.clsFileMapping = New clsGenericAccrImport.clsFileMapping
            Dim FileLayout As Core.AccrualFileMapping = Mappings.AccrImport(Key)
            File.PayGroupBatch = Key.Batch
            File.ProfileName = Key.ProfileName
            For j = 0 To FileLayout.AccrInfo.Count - 1
                Dim Col = FileLayout.AccrInfo(j)
                Dim PairCol As clsGenericAccrImport.ColCodePair = New clsGenericAccrImport.ColCodePair
                PairCol.AccrualName = Col.AccrualName
                PairCol.ColName = Col.ColName
                PairCol.ColNum = Col.ColNum
                PairCol.DesignerButtonName = Col.DesignBtnName
                PairCol.DesignerButtonText = Col.DesignBtnText
                File.AccrualInfo.Add(PairCol)
            Next
            File.DataOrientation = FileLayout.DataOrientation
            File.FindstaffUsing = FileLayout.StaffMatch
            File.FirstRowOfColHeadings = FileLayout.FirstRowColHead
            ' Turns the Set flag back into the nullable date; assigning Nothing leaves the date
            ' without a value.
            If FileLayout.GuildStamp.Set Then
                File.GuildDateTimeStamp = FileLayout.GuildStamp.Value
            Else
                File.GuildDateTimeStamp = Nothing
            End If
            For k = 0 To FileLayout.IDList.Count - 1
                Dim Col = FileLayout.IDList(k)
                Dim PairCol As clsGenericAccrImport.ColCodePair = New clsGenericAccrImport.ColCodePair
                PairCol.AccrualName = Col.AccrualName
                PairCol.ColName = Col.ColName
                PairCol.ColNum = Col.ColNum
                PairCol.DesignerButtonName = Col.DesignBtnName
                PairCol.DesignerButtonText = Col.DesignBtnText
                File.IDList.Add(PairCol)
            Next
            File.LastRowOfColHeadings = FileLayout.LastRowColHead
            GlobalSettings.ListOF_CustomAccrualImportLayout.Add(File)
        Next
        ' Each translation key holds the job-class text and the employment-type prefix; the stored
        ' value is the pay group code.
        GlobalSettings.Meridian = New List(Of clGlobalSettings.clTranslate)
        For i = 0 To Mappings.PayGroupTrans.Count - 1
            Dim key As Core.PayGroupTranslationKey = Mappings.PayGroupTrans.Keys(i)
            Dim Trans As clGlobalSettings.clTranslate = New clGlobalSettings.clTranslate
            Trans.JobClassContains = key.JobClassContains
            Trans.PayGroup = Mappings.PayGroupTrans(key)
            Trans.EmployTypePrefix = key.EmpTypePrefix
            GlobalSettings.Meridian.Add(Trans)
        Next
        ' Store-prefix keys combine site code and location; the value is the prefix.
        GlobalSettings.StoreMapping = New List(Of clGlobalSettings.clStoreMapping)
        For i = 0 To Mappings.StorePrefix.Count - 1
            Dim key As Core.DBStoreMappingKey = Mappings.StorePrefix.Keys(i)
            Dim TranMap As clGlobalSettings.clStoreMapping = New clGlobalSettings.clStoreMapping
            TranMap.MeridianLocation = key.Location
            TranMap.Prefix = Mappings.StorePrefix(key)
            TranMap.SiteName = key.SiteCode
            GlobalSettings.StoreMapping.Add(TranMap)
        Next

        GlobalSettings.MYOB.CompanyFiles = New List(Of clGlobalSettings.MyobSettings.clCoFile)
        For i = 0 To Mappings.SiteInfo.Count - 1
            Dim name As String = Mappings.SiteInfo.Keys(i)
            Dim SiteInf As Core.DBSiteInfo = Mappings.SiteInfo(name)
            Dim CoFile As clGlobalSettings.MyobSettings.clCoFile = New clGlobalSettings.MyobSettings.clCoFile
            CoFile.SiteName = name
            CoFile.CompanyFile = SiteInf.DBName
            CoFile.JobNumber = SiteInf.JobNumber
            Dim oWLMYOBAdvanced As Core.DBMYOBAdvanced = SiteInf.MYOBAdvanced
            CoFile.MYOBAdvanced.URL = oWLMYOBAdvanced.URL
            ' Client id and secret pass through the two getters, which return the stored fields
            ' unchanged.
            CoFile.MYOBAdvanced.ClientId = GetMYOBAdvancedClientId(Mappings.SiteInfo(name).MYOBAdvanced)
            CoFile.MYOBAdvanced.ClientSecret = GetMYOBAdvancedClientSecret(Mappings.SiteInfo(name).MYOBAdvanced)
            GlobalSettings.MYOB.CompanyFiles.Add(CoFile)
        Next
    End Sub

    ''' <summary>
    ''' Returns the location of a store-prefix entry for the site, and that entry's prefix through
    ''' outLocationId. Entries whose prefix, trimmed and upper-cased, equals string-table text 6958
    ''' take priority; failing that, the first entry for the site in key order is used. With no
    ''' entry for the site the result is "" and outLocationId keeps its incoming value.
    ''' </summary>
    Public Function GetTABSEntity(ByVal SiteMappings As Core.Mappings, ByVal FromSiteName As String, ByRef outLocationId As String) As String
        For i As Integer = 0 To SiteMappings.StorePrefix.Count - 1
            Dim Key As Core.DBStoreMappingKey = SiteMappings.StorePrefix.Keys(i)
            If Key.SiteCode = FromSiteName Then
                If SiteMappings.StorePrefix(Key).Trim.ToUpper = Global.StringTable.StringTable.GetMessageText(6958) Then
                    ' The prefix is handed back untrimmed, as stored, even though the test above
                    ' compared a trimmed copy.
                    outLocationId = SiteMappings.StorePrefix(Key)
                    Return Key.Location
                End If
            End If
        Next

        ' Second pass, reached only when no entry for the site had the preferred prefix.
        For i As Integer = 0 To SiteMappings.StorePrefix.Count - 1
            Dim Key As Core.DBStoreMappingKey = SiteMappings.StorePrefix.Keys(i)
            If Key.SiteCode = FromSiteName Then
                outLocationId = SiteMappings.StorePrefix(Key)
                Return Key.Location
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Works the other way from GetTABSEntity: it lists the site code of each store-prefix entry
    ''' whose location equals TABSEntity, in key order. With UniqueOnly a site found under several
    ''' keys is listed once, otherwise once per key; no match gives an empty list.
    ''' </summary>
    Public Function GetAllSitesWithTABSEntity(ByVal SiteMappings As Core.Mappings, ByVal TABSEntity As String, ByVal UniqueOnly As Boolean) As List(Of String)
        GetAllSitesWithTABSEntity = New List(Of String)

        For i As Integer = 0 To SiteMappings.StorePrefix.Count - 1
            Dim Key As Core.DBStoreMappingKey = SiteMappings.StorePrefix.Keys(i)
            If Key.Location = TABSEntity Then
                ' The Contains check makes the UniqueOnly case quadratic in the number of matches,
                ' but it keeps the first-seen order.
                If UniqueOnly AndAlso GetAllSitesWithTABSEntity.Contains(Key.SiteCode) Then Continue For
                GetAllSitesWithTABSEntity.Add(Key.SiteCode)
            End If
        Next

        Return GetAllSitesWithTABSEntity
    End Function

    Public Function GetSiteListFromStoreMappings(ByVal SiteMappings As Core.Mappings, ByVal SiteGarviDexSettings As Core.GarviDexSettings) As List(Of String)

        GetSiteListFromStoreMappings = New List(Of String)

        ' For these three formats the list comes from the GarviDex site settings, and store
        ' mappings are ignored.
        If SiteGarviDexSettings.PayrollFormat = Core.PayrollFormat.MICROPAY_MERIDIAN OrElse SiteGarviDexSettings.PayrollFormat = Core.PayrollFormat.ATTACHE_SINGLE_FILE OrElse SiteGarviDexSettings.PayrollFormat = Core.PayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES Then
            For i As Integer = 0 To SiteGarviDexSettings.Sites.Count - 1
                GetSiteListFromStoreMappings.Add(SiteGarviDexSettings.Sites(i).SiteName)
            Next
        Else
            ' For the other formats the distinct site codes come from the store prefixes in
            ' first-seen order; a Nothing SiteMappings gives an empty list rather than an error.
            If SiteMappings IsNot Nothing Then
                For i As Integer = 0 To SiteMappings.StorePrefix.Count - 1
                    Dim sSiteName As String = SiteMappings.StorePrefix.Keys(i).SiteCode
                    If GetSiteListFromStoreMappings.Contains(sSiteName) = False Then GetSiteListFromStoreMappings.Add(sSiteName)
                Next
            End If
        End If

    End Function
    ''' <summary>
    ''' Position in DBEmps key order of the first employee mapping in Batch whose mapped value
    ''' equals MYOBEmployeeMap, or -1; the index can be used directly with DBEmps.Keys.
    ''' </summary>
    Public Function IndexOfEmployeeMYOBMap(SiteMappings As Core.Mappings, MYOBEmployeeMap As String, Batch As String) As Integer
        For i As Integer = 0 To SiteMappings.DBEmps.Count - 1
            Dim key As Core.DBEmployeeMappingKey = SiteMappings.DBEmps.Keys(i)
            If key.Batch = Batch Then
                If SiteMappings.DBEmps(key) = MYOBEmployeeMap Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function
    Public Function IndexOfEmployeeMYOBMap(SiteMappings As Core.Mappings, MYOBEmployeeMap As String, Batch As String, GroupCols As List(Of String)) As Integer
        For i As Integer = 0 To SiteMappings.DBEmps.Count - 1
            Dim key As Core.DBEmployeeMappingKey = SiteMappings.DBEmps.Keys(i)
            If key.Batch = Batch Then
                ' An empty GroupCols applies no filter; otherwise the key's EmployeeMap must be
                ' one of the listed columns. With GroupCols {A}, a matching value stored under
                ' EmployeeMap B is skipped and the search goes on.
                If (GroupCols.Count = 0) OrElse (GroupCols.Contains(key.EmployeeMap)) Then
                    If SiteMappings.DBEmps(key) = MYOBEmployeeMap Then
                        Return i
                    End If
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Like IndexOfEmployeeMYOBMap, but it matches the key's EmployeeMap part instead of the mapped
    ''' value.
    ''' </summary>
    Public Function IndexOfEmployeeMap(SiteMappings As Core.Mappings, EmployeeMap As String, Batch As String) As Integer
        For i As Integer = 0 To SiteMappings.DBEmps.Count - 1
            Dim key As Core.DBEmployeeMappingKey = SiteMappings.DBEmps.Keys(i)
            If key.Batch = Batch Then
                If key.EmployeeMap = EmployeeMap Then
                    Return i
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Picks the first translation in key order whose employment-type prefix and job-class text
    ''' both match and whose group code IndexOfGroup finds in SitePayGroup; a rule whose code is
    ''' missing from the pay group is skipped, not returned. Returns "" when no rule qualifies.
    ''' </summary>
    Public Function MeridianGroupTranslate(ByVal SiteMappings As Core.Mappings, ByVal SitePayGroup As Core.PayGroup, ByVal JobClass As String, ByVal EmployType As String) As String
        MeridianGroupTranslate = ""

        For i As Integer = 0 To SiteMappings.PayGroupTrans.Count - 1
            Dim Key As Core.PayGroupTranslationKey = SiteMappings.PayGroupTrans.Keys(i)
            Dim GroupCode As String = SiteMappings.PayGroupTrans(Key)
            ' Only the input is upper-cased for the prefix test, so a prefix stored with
            ' lower-case letters cannot match, while job-class text is upper-cased on both sides.
            ' Type "casual" with prefix "CAS" and class "Retail Staff" with text "staff" match; an
            ' empty prefix or text matches anything.
            If EmployType.ToUpper.StartsWith(Key.EmpTypePrefix) AndAlso JobClass.ToUpper.Contains(Key.JobClassContains.ToUpper) Then
                If IndexOfGroup(SitePayGroup, GroupCode) <> -1 Then Return GroupCode
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Same selection as MeridianGroupTranslate, except that the employment-type prefix may occur
    ''' anywhere in the type: "PT CASUAL" matches prefix "CAS" here but not there.
    ''' </summary>
    Public Function AttacheGroupTranslate(ByVal SiteMappings As Core.Mappings, ByVal SitePayGroup As Core.PayGroup, ByVal JobClass As String, ByVal EmployType As String) As String
        AttacheGroupTranslate = ""
        Dim Key As Core.PayGroupTranslationKey
        Dim groupcode As String
        Dim iIndex As Integer = 0
        For iIndex = 0 To SiteMappings.PayGroupTrans.Count - 1
            Key = SiteMappings.PayGroupTrans.Keys(iIndex)
            groupcode = SiteMappings.PayGroupTrans(Key)
            If EmployType.ToUpper.Contains(Key.EmpTypePrefix) = False Then Continue For
            If JobClass.ToUpper.Contains(Key.JobClassContains.ToUpper) = False Then Continue For
            If IndexOfGroup(SitePayGroup, groupcode) <> -1 Then Return groupcode
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Returns the first import layout whose profile name is the enum name of Payrollformat. Only
    ''' the TABS format filters by batch, and only when a batch is given; any other format, or an
    ''' empty batch, takes the first profile match. Returns Nothing when no layout matches.
    ''' </summary>
    Public Function GetGenericAccrualMapping(ByVal SiteMappings As Core.Mappings, ByVal Payrollformat As enmPayrollFormat, ByVal PayGroupBatch As String) As Core.AccrualFileMapping
        If Payrollformat <> enmPayrollFormat.TABS Then PayGroupBatch = ""
        If SiteMappings.AccrImport.Count > 0 Then
            For i As Integer = 0 To SiteMappings.AccrImport.Count - 1
                Dim Key As Core.AccrualFileMappingKey = SiteMappings.AccrImport.Keys(i)
                If Key.ProfileName = Payrollformat.ToString Then
                    ' With a non-empty batch, layouts under other batches are passed over, so a
                    ' TABS profile stored under a different batch is never returned.
                    If Key.Batch <> PayGroupBatch AndAlso PayGroupBatch <> "" Then Continue For
                    Return SiteMappings.AccrImport(Key)
                End If
            Next
            Return Nothing
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reverse lookup: returns the accrual name whose mapped payroll accrual equals
    ''' PayrollAccrualName within one batch, or "".
    ''' </summary>
    Public Function GetDBAccrualMapping(ByVal Mappings As Core.APIDictionaryList(Of Core.DBAccrualMappingKey, String), ByVal SiteGarviDex As Core.GarviDexSettings, ByVal PayrollAccrualName As String, ByVal PayGroupBatch As String, ByVal SiteName As String, ByVal SepPayrollForMainSite As String) As String
        Dim PGBatch As String = ""

        ' The batch defaults to empty and is the given batch for the TABS format; the block below
        ' may override it.
        If SiteGarviDex.PayrollFormat = enmPayrollFormat.TABS Then PGBatch = PayGroupBatch

        If SiteGarviDex.UsePayGroupBatches AndAlso SiteGarviDex.MYOBByBatch Then
            ' Need to get appropriate PayGroupBatch for accruals for site in question.

            If SepPayrollForMainSite = "" Then
                ' We are not using a separately identifiable individual payroll for the primary site so pass in the payroll system file for which this site is part
                PGBatch = PayGroupBatch
            Else
                ' We are using a separately identifiable individual payroll for this site, so pass batch in on the batch from the individual payroll profile
                Dim Ix As Integer = GarviDexSettingsUtilsv2_0._GarviDexSites.modAPIGarviDexSites.IndexOf(SiteGarviDex.Sites, SepPayrollForMainSite)
                ' If the separate-payroll site is not in Sites, the batch keeps the value chosen
                ' above.
                If Ix <> -1 Then PGBatch = SiteGarviDex.Sites(Ix).PayGroupBatch
            End If
        End If


        GetDBAccrualMapping = ""
        ' Only entries in the chosen batch are compared, and the first match in key order wins;
        ' with PGBatch "" an entry stored under batch "B1" is never returned.
        For i As Integer = 0 To Mappings.Count - 1
            Dim Key As Core.DBAccrualMappingKey = Mappings.Keys(i)
            If Key.Batch <> PGBatch Then Continue For
            If Mappings(Key) = PayrollAccrualName Then
                Return Key.AccrName
            End If
        Next

        Return ""
    End Function
    Public Function GetMYOBAdvancedClientId(ByVal MYOBAdvanced As Core.DBMYOBAdvanced) As String
        Return MYOBAdvanced.ClientId
    End Function

    Public Function GetMYOBAdvancedClientSecret(ByVal MYOBAdvanced As Core.DBMYOBAdvanced) As String
        Return MYOBAdvanced.ClientSecret
    End Function

    ''' <summary>
    ''' Loads the site's mappings through DoProcess, which runs GetMappings against the form. On
    ''' success both out parameters receive the API's copies.
    ''' </summary>
    Public Function Read(ByVal Form As System.Windows.Forms.Form,
                         ByVal SiteName As String,
                         ByRef outOrigMappings As Core.Mappings,
                         ByRef outMappingsToChange As Core.Mappings,
                         Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                         Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim Params As MappingRequest = New MappingRequest
        Params.SiteName = SiteName
        Params.BridaToApi = _comodMain.BridaToAPIv2_0
        Dim Result As MappingReadResult = _comodLockForm.DoProcess(Form, AddressOf GetMappings, Params, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
        ' A Nothing result from DoProcess makes Read return False without showing a message of its
        ' own.
        If Result Is Nothing Then Return False

        If Not Result.Succeeded Then
            ' One failure counts as success: a message that exactly matches string-table texts
            ' 6972 and 7064 around the site name. outMappingsToChange then becomes a new empty
            ' Mappings while outOrigMappings is left as passed in; any change to either text turns
            ' this case into an error.
            If Result.Message = Global.StringTable.StringTable.GetMessageText(6972) & SiteName & Global.StringTable.StringTable.GetMessageText(7064) Then
                outMappingsToChange = New Core.Mappings
                Return True
            End If
            ' With SuppressAllErrorMessages set, the caller sees only the False result.
            If Not SuppressAllErrorMessages Then
                MessageBox.Show(Form, Result.Message, My.Application.Info.AssemblyName)
            End If
            Return False
        End If

        outOrigMappings = Result.OriginalMappings
        outMappingsToChange = Result.MappingsToChange

        Return True

    End Function

    ''' <summary>
    ''' Sends the original and changed mappings for the site through DoProcess and UpdateMappings,
    ''' never suppressing error messages. Returns False on a Nothing result or a failed call;
    ''' per-item errors are shown, but the result is still True.
    ''' </summary>
    Public Function Write(ByVal Form As System.Windows.Forms.Form,
                          ByVal SiteName As String,
                          ByVal OrigMappings As Core.Mappings,
                          ByVal ChangedMappings As Core.Mappings,
                          Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim Params As MappingRequest = New MappingRequest
        Params.SiteName = SiteName
        Params.OriginalMappings = OrigMappings
        Params.NewMappings = ChangedMappings
        Params.BridaToApi = _comodMain.BridaToAPIv2_0

        Dim Result As MappingRequest = _comodLockForm.DoProcess(Form, AddressOf UpdateMappings, Params, "", "", False, ReEnableControlsOnSuccess, False)
        If Result Is Nothing Then Return False

        If Not Result.Succeeded Then
            MessageBox.Show(Form, Result.Message, My.Application.Info.AssemblyName)
            Return False
        End If

        If Result.Errors.Count > 0 Then
            Dim ErrorsToDisplay As String = ""
            For c As Integer = 0 To Result.Errors.Count - 1
                ' Joins the errors with separator text 4824 between items but not before the
                ' first: errors "a" and "b" give "a", separator, "b".
                ErrorsToDisplay = ErrorsToDisplay & If(ErrorsToDisplay = "", "", Global.StringTable.StringTable.GetMessageText(4824)) & Result.Errors(c)
            Next
            MessageBox.Show(Form, ErrorsToDisplay, My.Application.Info.AssemblyName)
        End If

        Return True

    End Function
End Module
End Namespace
