' Resolves the payroll pay-category code under which a pay-group column is exported, and the local
' accrual name that matches a payroll accrual. Each GetDBMapping overload first checks whether the
' column uses an alternative rate that is mapped to payroll. In that case the code comes from the
' staff member's own alternative-rate record, and outStaffLevelMYOBMap is raised. Otherwise the
' code is looked up in the batch-level mapping table. The first two overloads search through
' GetDBMappingIndex, and the other two key into Mappings.DB; batch-specific lookup happens only
' when UsePayGroupBatches and MYOBByBatch are both True, and an empty string means no match.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Module _comodDBMappings

    ''' <summary>
    ''' Returns the position of the first mapping whose batch, pay group and column all match, or
    ''' -1. The batch compared is the Batch argument only when both settings flags are True;
    ''' otherwise it is "", so only entries stored with an empty Batch can match. Pay group is
    ''' compared only when FromMappings(Batch) returns True. Example: both flags True, Batch "B",
    ''' the indexer returns False, ColumnName "Hours", and the entries are ("",_, "Hours") and
    ''' ("B",_, "Hours"); the result is 1.
    ''' </summary>
    Function GetDBMappingIndex(GarviDex As clGarviDexSettings, Batch As String, FromMappings As clGlobalSettings.MyobSettings, PayGroup As String, ColumnName As String) As Integer
        Dim idx As Integer
        Dim j As Integer
        Dim idx2 As Integer

        idx = -1
        ' A Nothing mapping list leaves idx at -1.
        If FromMappings.Mappings IsNot Nothing Then
            Dim batchUse As String = ""
            j = FromMappings.Mappings.Count - 1
            For idx2 = 0 To j
                If (GarviDex.UsePayGroupBatches = True) Then
                    If (GarviDex.MYOBByBatch = True) Then
                        batchUse = Batch
                    End If
                End If
                If FromMappings.Mappings(idx2).Batch = batchUse Then
                    If (FromMappings(Batch) = False) OrElse (FromMappings.Mappings(idx2).PayGroup = PayGroup) Then
                        If (FromMappings.Mappings(idx2).ColumnName = ColumnName) Then
                            idx = idx2
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        Return idx

    End Function

    ''' <summary>
    ''' In the alternative-rate branch, the code comes from GetPayrollCodeForAltHourlyRate, keyed by
    ''' the column's NameOrAltBaseRate. Under Xero it is prefixed with string-table text 643720.
    ''' outStaffLevelMYOBMap is only ever set to True and never cleared, so callers must initialise
    ''' it. A column that is not found in the pay group goes straight to the table lookup. SiteName
    ''' and SepPayrollForMainSite are not read.
    ''' </summary>
    Public Function GetDBMapping(payUse As clGroups.clPayGroup, RunningParallel As Boolean, PayGroupBatch As String, SiteName As String, SepPayrollForMainSite As String, stfUse As ObsaTo.Core.StaffListItem,
                          Mappings As clGlobalSettings.MyobSettings, PayGroup As String, ColumnName As String, ByRef outStaffLevelMYOBMap As Boolean) As String
        Dim MapIdx As Integer
        Dim GblVar As String
        Dim idx As Integer
        Dim col As clGroups.clColumn

        idx = payUse.IndexOfColumn(ColumnName)
        GblVar = ColumnName
        If (idx <> -1) Then
            col = payUse.Columns(idx)
            If (col.UseAltRate = True) Then
                If (col.MapToMYOB = True) Then
                    GblVar = col.NameOrAltBaseRate
                    outStaffLevelMYOBMap = True
                    If (_comodMain.UsingXero(RunningParallel) = True) Then
                        ' Assigning to the function name and then using Exit Function returns the
                        ' same value as Return would.
                        GetDBMapping = StringTable.StringTable.GetMessageText(643720) & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayrollCodeForAltHourlyRate(stfUse, GblVar, RunningParallel)
                        Exit Function
                    End If
                    Return WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetPayrollCodeForAltHourlyRate(stfUse, GblVar, RunningParallel)
                End If
            End If
            col = Nothing
        End If

        ' The global mapping table is read from _comodFiles.GarviDex, not from a per-site setting.
        MapIdx = GetDBMappingIndex(_comodFiles.GarviDex, PayGroupBatch, Mappings, PayGroup, ColumnName)
        ' The matched entry's MYOBPayCategory is the result, and it may itself be empty.
        If (MapIdx <> -1) Then
            Return Mappings.Mappings(MapIdx).MYOBPayCategory
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Same flow as the StaffListItem overload, but the alternative-rate code comes from the
    ''' clStaff.Entry's own GetMYOBCodeForAltHourlyRate.
    ''' </summary>
    Function GetDBMapping(payUse As clGroups.clPayGroup, RunningParallel As Boolean, PayGroupBatch As String, SiteName As String, SepPayrollForMainSite As String, stfUse As clStaff.Entry,
                          Mappings As clGlobalSettings.MyobSettings, PayGroup As String, ColumnName As String, ByRef outStaffLevelMYOBMap As Boolean) As String
        Dim MapIdx As Integer
        Dim GblVar As String
        Dim idx As Integer
        Dim col As clGroups.clColumn

        idx = payUse.IndexOfColumn(ColumnName)
        GblVar = ColumnName
        If (idx <> -1) Then
            col = payUse.Columns(idx)
            If (col.UseAltRate = True) Then
                If (col.MapToMYOB = True) Then
                    GblVar = col.NameOrAltBaseRate
                    outStaffLevelMYOBMap = True
                    If (_comodMain.UsingXero(RunningParallel) = True) Then
                        Return StringTable.StringTable.GetMessageText(643720) & stfUse.GetMYOBCodeForAltHourlyRate(GblVar, RunningParallel)
                    End If
                    Return stfUse.GetMYOBCodeForAltHourlyRate(GblVar, RunningParallel)
                End If
            End If
            col = Nothing
        End If

        MapIdx = GetDBMappingIndex(_comodFiles.GarviDex, PayGroupBatch, Mappings, PayGroup, ColumnName)
        If (MapIdx <> -1) Then
            Return Mappings.Mappings(MapIdx).MYOBPayCategory
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Here the alternative-rate code is read directly from stfUse.AltRates, using
    ''' ParallelPayrollCode when RunningParallel is True. A missing key gives "", which is still
    ''' prefixed in Xero formats. Xero is detected from the site's PayrollFormat (XERO_API or
    ''' XERO_WEB_AUTH_ONCE) rather than from UsingXero.
    ''' </summary>
    Function GetDBMapping(SiteGarviDex As ObsaTo.Core.GarviDexSettings, payUse As ObsaTo.Core.PayGroup, PayGroupBatch As String, SiteName As String,
                          RunningParallel As Boolean, SepPayrollForMainSite As String, stfUse As ObsaTo.Core.StaffListItem,
                          Mappings As ObsaTo.Core.Mappings, PayGroup As String, ColumnName As String, ByRef outStaffLevelMYOBMap As Boolean) As String
        Dim MapIdx As Integer
        Dim GblVar As String
        Dim PayrollCode As String
        Dim idx As Integer
        Dim BatchUse As String
        Dim MapObj As ObsaTo.Core.DBMappingKey
        Dim DbLst As ObsaTo.Core.DBBatchMapping

        MapIdx = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfColumn(payUse, ColumnName)
        GblVar = ColumnName
        If (MapIdx <> -1) Then
            If (payUse.Columns(MapIdx).UseAltRate = True) Then
                If (payUse.Columns(MapIdx).MapToMYOB = True) Then
                    GblVar = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAltBaseRate(payUse.Columns(MapIdx))
                    outStaffLevelMYOBMap = True
                    PayrollCode = ""
                    If (stfUse.AltRates.ContainsKey(GblVar) = True) Then
                        If (RunningParallel = True) Then
                            PayrollCode = stfUse.AltRates(GblVar).ParallelPayrollCode
                        Else
                            PayrollCode = stfUse.AltRates(GblVar).PayrollCode
                        End If
                    End If
                    If (SiteGarviDex.PayrollFormat = ObsaTo.Core.PayrollFormat.XERO_API) OrElse (SiteGarviDex.PayrollFormat = ObsaTo.Core.PayrollFormat.XERO_WEB_AUTH_ONCE) Then
                        Return StringTable.StringTable.GetMessageText(643720) & PayrollCode
                    End If
                    Return PayrollCode
                End If
            End If
        End If

        ' The batch key is the pay-group batch only when both site flags are True; otherwise the
        ' entry stored under "" is used.
        BatchUse = ""
        If (SiteGarviDex.UsePayGroupBatches = True) Then
            If (SiteGarviDex.MYOBByBatch = True) Then
                BatchUse = PayGroupBatch
            End If
        End If
        ' The body runs only when Mappings.DB has at least one entry, and each pass looks up the
        ' same BatchUse key.
        For idx = 0 To Mappings.DB.Count - 1
            If (Mappings.DB.ContainsKey(BatchUse) = True) Then
                MapObj = New ObsaTo.Core.DBMappingKey
                DbLst = Mappings.DB(BatchUse)
                ' When the batch maps per pay group, the key carries PayGroup. Otherwise it
                ' carries "", so one entry per column serves every pay group. For example, with
                ' MapPerPaygroup False and ColumnName "Hours", the key is ("", "Hours").
                If (DbLst.MapPerPaygroup = True) Then
                    MapObj.PayGroup = PayGroup
                Else
                    MapObj.PayGroup = ""
                End If
                ' GblVar still equals ColumnName here, because the alternative-rate branch has
                ' already returned.
                MapObj.ColName = GblVar
                If (DbLst.Items.ContainsKey(MapObj) = True) Then
                    ' An entry with an empty value counts as unmapped, so the function falls
                    ' through to "".
                    If (DbLst.Items(MapObj) <> "") Then
                        Return DbLst.Items(MapObj)
                    End If
                End If
                DbLst = Nothing
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' This overload has no RunningParallel parameter and always passes False, both to
    ''' GetMYOBCodeForAltHourlyRate and to UsingXero. Under Xero the code is prefixed with
    ''' string-table text 32030 for leave columns or 30740 otherwise, followed by text 12144.
    ''' </summary>
    Public Function GetDBMapping(SiteGarviDex As ObsaTo.Core.GarviDexSettings, payUse As clGroups.clPayGroup, PayGroupBatch As String, SiteName As String, SepPayrollForMainSite As String, stfUse As clStaff.Entry,
                      Mappings As ObsaTo.Core.Mappings, PayGroup As String, ColumnName As String, ByRef outStaffLevelMYOBMap As Boolean) As String
        Dim GblVar As String
        Dim idx As Integer
        Dim idx2 As Integer
        Dim BatchUse As String
        Dim col As clGroups.clColumn
        Dim result As String

        Dim MapObj As ObsaTo.Core.DBMappingKey
        Dim DbLst As ObsaTo.Core.DBBatchMapping

        idx = payUse.IndexOfColumn(ColumnName)
        GblVar = ColumnName
        If (idx <> -1) Then
            col = payUse.Columns(idx)
            If (col.UseAltRate = True) Then
                If (col.MapToMYOB = True) Then
                    GblVar = col.NameOrAltBaseRate
                    outStaffLevelMYOBMap = True
                    result = stfUse.GetMYOBCodeForAltHourlyRate(GblVar, False)
                    If (_comodMain.UsingXero(False) = True) Then
                        result = If(col.IsLeave, StringTable.StringTable.GetMessageText(32030), StringTable.StringTable.GetMessageText(30740)) & StringTable.StringTable.GetMessageText(12144) & result
                    End If
                    Return result
                End If
            End If
            col = Nothing
        End If

        ' The batch-keyed lookup below is identical to the ObsaTo PayGroup overload.
        BatchUse = ""
        If (SiteGarviDex.UsePayGroupBatches = True) Then
            If (SiteGarviDex.MYOBByBatch = True) Then
                BatchUse = PayGroupBatch
            End If
        End If
        For idx2 = 0 To Mappings.DB.Count - 1
            If (Mappings.DB.ContainsKey(BatchUse) = True) Then
                MapObj = New ObsaTo.Core.DBMappingKey
                DbLst = Mappings.DB(BatchUse)
                If (DbLst.MapPerPaygroup = True) Then
                    MapObj.PayGroup = PayGroup
                Else
                    MapObj.PayGroup = ""
                End If
                MapObj.ColName = GblVar
                If (DbLst.Items.ContainsKey(MapObj) = True) Then
                    If (DbLst.Items(MapObj) <> "") Then
                        Return DbLst.Items(MapObj)
                    End If
                End If
                DbLst = Nothing
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Finds the local AccrualName whose MYOBAccrual equals PayrollAccrualName within the chosen
    ''' batch. For formats None and ASCENDER the batch defaults to PayGroupBatch; for any other
    ''' format it defaults to "". Example: another format with batches off gives "", so only entries
    ''' with an empty Batch are considered.
    ''' </summary>
    Function GetDBAccrualMapping(PayrollFormat As modEnums.enmPayrollFormat, Mappings As List(Of clGlobalSettings.MyobSettings.clAccrualMapping), PayrollAccrualName As String, PayGroupBatch As String, SiteName As String, SepPayrollForMainSite As String) As String
        Dim idx As Integer
        Dim PayGroupUse As String

        PayGroupUse = ""
        If (PayrollFormat = modEnums.enmPayrollFormat.None) OrElse (PayrollFormat = modEnums.enmPayrollFormat.ASCENDER) Then
            PayGroupUse = PayGroupBatch
        End If

        ' When both flags are set, the batch is the site's own PayGroupBatch. If
        ' SepPayrollForMainSite names a main site, that site's batch is used instead. If the main
        ' site is not found, the earlier value is kept.
        If (_comodFiles.GarviDex.UsePayGroupBatches = True) Then
            If (_comodFiles.GarviDex.MYOBByBatch = True) Then
                If (SepPayrollForMainSite = "") Then
                    PayGroupUse = PayGroupBatch
                Else
                    idx = _comodFiles.GarviDex.Sites.IndexOf(SepPayrollForMainSite)
                    If (idx <> -1) Then
                        PayGroupUse = _comodFiles.GarviDex.Sites(idx).PayGroupBatch
                    End If
                End If
            End If
        End If

        ' The first matching entry in list order wins.
        For idx = 0 To Mappings.Count - 1
            If (PayGroupUse = Mappings(idx).Batch) Then
                If (Mappings(idx).MYOBAccrual = PayrollAccrualName) Then
                    Return Mappings(idx).AccrualName
                End If
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Resolves the batch the same way as GetDBAccrualMapping, except there is no format-based
    ''' default. It then limits the candidates to accrual names defined on the employee's own pay
    ''' group.
    ''' </summary>
    Function GetDBAccrualMappingForEmployeePayGroup(Mappings As List(Of clGlobalSettings.MyobSettings.clAccrualMapping), PayrollAccrualName As String, PayGroupBatch As String, SiteName As String, SepPayrollForMainSite As String, grps As clGroups, EmployeePayGroup As String) As String
        Dim idx As Integer
        Dim k As Integer
        Dim PayGroupUse As String
        Dim s As List(Of String)
        Dim grpidx As Integer

        PayGroupUse = ""
        If (_comodFiles.GarviDex.UsePayGroupBatches = True) Then
            If (_comodFiles.GarviDex.MYOBByBatch = True) Then
                If (SepPayrollForMainSite = "") Then
                    PayGroupUse = PayGroupBatch
                Else
                    idx = _comodFiles.GarviDex.Sites.IndexOf(SepPayrollForMainSite)
                    If (idx <> -1) Then
                        PayGroupUse = _comodFiles.GarviDex.Sites(idx).PayGroupBatch
                    End If
                End If
            End If
        End If

        ' Collects the distinct accrual names of the employee's pay group. If the group is unknown
        ' or has no accruals, s stays empty and any accrual name is accepted below.
        s = New List(Of String)
        grpidx = grps.Current.IndexOfGroup(EmployeePayGroup)
        If (grpidx <> -1) Then
            For k = 0 To grps.Current.Groups(grpidx).Accruals.Count - 1
                If (s.Contains(grps.Current.Groups(grpidx).Accruals(k).Name) = False) Then
                    s.Add(grps.Current.Groups(grpidx).Accruals(k).Name)
                End If
            Next
        End If

        For idx = 0 To Mappings.Count - 1
            If (PayGroupUse = Mappings(idx).Batch) Then
                ' Example: the group's accruals are "Annual" and "Sick", and the batch holds
                ' ("Long", X) and ("Sick", X) with PayrollAccrualName X. "Long" is skipped, so the
                ' result is "Sick".
                If (s.Count = 0) OrElse (s.Contains(Mappings(idx).AccrualName) = True) Then
                    If (Mappings(idx).MYOBAccrual = PayrollAccrualName) Then
                        Return Mappings(idx).AccrualName
                    End If
                End If
            End If
        Next

        Return ""

    End Function

End Module
End Namespace
