' Collects employee records, each holding its list of wage categories, and works out which
' timesheet columns lack a matching payroll category or mapping. Add merges repeated rows for the
' same surname and first name into one Entry by appending wages, and the lookups scan the list
' linearly by name or record ID. Entry.NeedsWages finds the staff member's submitted row, then
' ProcessNeedsWages walks the timesheet columns and resolves each one to a payroll category
' through one of two mapping sources, both keyed by MappingBatchKey. Along the way it records new
' rates on matching wages and builds the text listing categories to add and columns left unmapped.
Imports WelroDex.AwardUtilsv2_0
Imports StffU = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem

Namespace WelroDex
''' <summary>
''' A list of Entry where the surname and first name pair acts as the key: Add never creates two
''' entries with the same pair.
''' </summary>
Public Class clDBEmpInfo
    Inherits List(Of Entry)

    ''' <summary>
    ''' Each call is one source row. The first row for a name creates the Entry. Later rows for that
    ''' name only append a wage, so RecordID, BasePay, EditSequence and the flags always come from
    ''' the first row. For example, rows ("Smith","Ann","Base Hourly") then
    ''' ("Smith","Ann","Overtime") give one Entry with two Wage items.
    ''' </summary>
    Public Overloads Sub Add(RecordID As String,
                             Surname As String,
                             FirstName As String,
                             IsInactive As Boolean,
                             BasePay As Single,
                             WageCategory As String,
                             HasHourlyRate As Boolean,
                             StandardPayHours As Single,
                             PaidWeekly As Boolean,
                             NameOfBaseHourly As String,
                             EditSequence As String,
                             Optional IsSupplier As Boolean = False)
        Dim nwEntry As Entry
        Dim i As Integer

        nwEntry = Nothing
        ' The name lookup decides between creating an entry (-1) and extending an existing one.
        i = IndexOf(Surname, FirstName)
        If i = -1 Then
            nwEntry = New Entry
            With nwEntry
                .RecordID = RecordID
                .LastName = Surname
                .FirstName = FirstName
                .IsInactive = IsInactive
                .BasePay = BasePay
                ' New Entry leaves Wages as Nothing, so the list must exist before AddWage appends
                ' to it.
                .Wages = New List(Of Wage)
                .AddWage(WageCategory, BasePay)
                .HasHourlyRate = HasHourlyRate
                ' StandardPayHours is taken only from the row whose category is the base hourly
                ' one. Otherwise it stays at the Single default of 0 until such a row arrives.
                If WageCategory = NameOfBaseHourly Then
                    .StandardPayHours = StandardPayHours
                End If
                .PaidWeekly = PaidWeekly
                .EditSequence = EditSequence
                .IsSupplier = IsSupplier
            End With
            ' The base List Add is called because this class's own Add overload has a different
            ' signature.
            MyBase.Add(nwEntry)
        Else
            ' Only the wage is appended here. AddWage does not check for duplicates, so a repeated
            ' category for the same name appears twice in Wages.
            nwEntry = Me.Item(i)
            nwEntry.AddWage(WageCategory, BasePay)
            If WageCategory = NameOfBaseHourly Then
                nwEntry.StandardPayHours = StandardPayHours
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the RecordID of the first entry whose names both match exactly, or "" when there is
    ''' none.
    ''' </summary>
    Public Function GetRecordID(LastName As String, FirstName As String) As String
        Dim i As Integer, T As Integer

        T = Me.Count - 1
        For i = 0 To T
            If Me.Item(i).LastName = LastName AndAlso Me.Item(i).FirstName = FirstName Then
                Return Me.Item(i).RecordID
            End If
        Next i
        Return ""
    End Function

    ''' <summary>
    ''' Returns the first matching Entry or Nothing, so callers must test the result before using
    ''' it.
    ''' </summary>
    Public Function GetRecord(LastName As String, FirstName As String) As Entry
        Dim i As Integer, T As Integer

        T = Me.Count - 1
        For i = 0 To T
            If Me.Item(i).LastName = LastName AndAlso Me.Item(i).FirstName = FirstName Then
                Return Me.Item(i)
            End If
        Next i
        Return Nothing
    End Function

    ''' <summary>
    ''' Index of the first entry with both names equal, or -1. Add relies on this to merge rows.
    ''' </summary>
    Public Overloads Function IndexOf(Surname As String, FirstName As String) As Integer
        Dim i As Integer, T As Integer

        T = Me.Count - 1
        For i = 0 To T
            If Me.Item(i).LastName = Surname AndAlso Me.Item(i).FirstName = FirstName Then
                Return i
            End If
        Next i
        Return -1
    End Function

    ''' <summary>
    ''' Matches on RecordID alone and returns the first index or -1. Entries added with an empty
    ''' RecordID all match "".
    ''' </summary>
    Public Overloads Function IndexOf(RecordID As String) As Integer
        Dim i As Integer, T As Integer

        T = Me.Count - 1
        For i = 0 To T
            If Me.Item(i).RecordID = RecordID Then
                Return i
            End If
        Next i
        Return -1
    End Function

    ''' <summary>
    ''' CurrentRate is filled from the source row by AddWage. NewRate is filled later by SetNewRate,
    ''' and NewRateSet tells a rate that was set to 0 apart from one never set.
    ''' </summary>
    Public Class Wage
        Public WageName As String
        Public CurrentRate As Single
        Public NewRate As Single
        Public NewRateSet As Boolean
    End Class

    ''' <summary>
    ''' One employee card: names, flags and the wage categories gathered by clDBEmpInfo.Add.
    ''' </summary>
    Public Class Entry
        Public RecordID As String
        Public LastName As String
        Public FirstName As String
        Public IsInactive As Boolean

        Public BasePay As Single

        ''' <summary>
        ''' Stays Nothing on a bare New Entry. AddWage, WagesContains and SetNewRate all need it
        ''' assigned first.
        ''' </summary>
        Public Wages As List(Of Wage)
        Public HasHourlyRate As Boolean
        ''' <summary>
        ''' Only meaningful once a row for the base hourly category has been added. Otherwise it is
        ''' 0.
        ''' </summary>
        Public StandardPayHours As Single


        Public PaidWeekly As Boolean

        Public EditSequence As String

        Public IsSupplier As Boolean

        Public Sub New()
            IsSupplier = False
        End Sub

        ''' <summary>
        ''' Appends a wage with the given current rate. NewRateSet starts False.
        ''' </summary>
        Public Sub AddWage(WageName As String, CurrentRate As Single)
            Dim nwWage As Wage

            nwWage = New Wage
            nwWage.WageName = WageName
            nwWage.CurrentRate = CurrentRate

            Me.Wages.Add(nwWage)
        End Sub

        ''' <summary>
        ''' Updates only the first wage with that name. When no wage matches, nothing changes, which
        ''' is why ProcessNeedsWages then checks WagesContains and reports the category as new.
        ''' </summary>
        Public Sub SetNewRate(WageName As String, NewRate As Single)
            Dim i As Integer, S As Integer

            For i = 0 To Wages.Count - 1
                If Wages(i).WageName = WageName Then
                    Wages(i).NewRate = NewRate
                    Wages(i).NewRateSet = True
                    Exit For
                End If
            Next i
        End Sub

        ''' <summary>
        ''' Either name alone is returned without a separator when the other is empty, and both
        ''' empty gives "". With LastName "Lee", FirstName "Jo" and SurnameFirst True, the result is
        ''' "Lee" &amp; WLL.psFNSepStr &amp; "Jo".
        ''' </summary>
        Public Function FullName(SurnameFirst As Boolean) As String
            Dim S As String

            If Me.LastName = "" Then
                S = Me.FirstName
            ElseIf Me.FirstName = "" Then
                S = Me.LastName
            Else
                If Not SurnameFirst Then
                    S = Me.FirstName & WLL.psFNSepStr & Me.LastName
                Else
                    S = Me.LastName & WLL.psFNSepStr & Me.FirstName
                End If
            End If
            Return S
        End Function

        ''' <summary>
        ''' Linear search for an exact WageName match. It stops at the first hit and returns False
        ''' when Wages is empty.
        ''' </summary>
        Public Function WagesContains(WageName As String) As Boolean
            Dim i As Integer, T As Integer
            Dim Rt As Boolean

            T = Wages.Count - 1
            For i = 0 To T
                If Wages(i).WageName = WageName Then
                    Rt = True
                    Exit For
                End If
            Next i
            If Not Rt Then Rt = False
            Return Rt
        End Function

        ''' <summary>
        ''' Used with the dictionary-style mapping source. When the staff code has no row in the
        ''' submission it returns "" and leaves outNoMap as it was.
        ''' </summary>
        Public Function NeedsWages(ByRef outNoMap As String,
                                   SiteGarviDex As clGarviDexSettings,
                                   payUse As clGroups.clPayGroup,
                                   siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                   payDetUse As ObsaTo.Core.PayDetails,
                                   StartDate As Date,
                                   Batch As String,
                                   stfUse As ObsaTo.Core.StaffListItem,
                                   Columns As clSubmitted.clColumns,
                                   Group As clGroups.clGroup,
                                   useSubmit As clSubmitted,
                                   Mappings As ObsaTo.Core.Mappings,
                                   SiteName As String,
                                   RunningParallel As Boolean,
                                   SepPayrollForMainSite As String) As String

            Dim i As Integer = -1

            ' The row index from the submitted rows is what ties this staff member to their
            ' timesheet cells.
            i = useSubmit.Rows.IndexOf(stfUse.Code)

            If (i = -1) Then
                Return ""
            End If

            ' Passes the found row on, and the Mappings type selects the GetMappedColumn-based
            ' overload.
            Return ProcessNeedsWages(outNoMap,
                                         SiteGarviDex,
                                         payUse,
                                         siteCustomisedAward,
                                         payDetUse,
                                         StartDate,
                                         Batch,
                                         stfUse,
                                         Columns,
                                         Group,
                                         useSubmit.Rows.Item(i),
                                         Mappings,
                                         SiteName,
                                         RunningParallel,
                                         SepPayrollForMainSite)

        End Function

        ''' <summary>
        ''' Same as the overload above but for a list of mapping records, which selects the
        ''' GetMYOBMapped-based overload.
        ''' </summary>
        Public Function NeedsWages(ByRef outNoMap As String,
                                   SiteGarviDex As clGarviDexSettings,
                                   payUse As clGroups.clPayGroup,
                                   siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                   payDetUse As ObsaTo.Core.PayDetails,
                                   StartDate As Date,
                                   Batch As String,
                                   stfUse As ObsaTo.Core.StaffListItem,
                                   Columns As clSubmitted.clColumns,
                                   Group As clGroups.clGroup,
                                   useSubmit As clSubmitted,
                                   Mappings As List(Of clGlobalSettings.MyobSettings.clMapping),
                                   SiteName As String,
                                   RunningParallel As Boolean,
                                   SepPayrollForMainSite As String) As String

            Dim i As Integer = -1

            i = useSubmit.Rows.IndexOf(stfUse.Code)

            If (i = -1) Then
                Return ""
            End If

            Return ProcessNeedsWages(outNoMap,
                                         SiteGarviDex,
                                         payUse,
                                         siteCustomisedAward,
                                         payDetUse,
                                         StartDate,
                                         Batch,
                                         stfUse,
                                         Columns,
                                         Group,
                                         useSubmit.Rows.Item(i),
                                         Mappings,
                                         SiteName,
                                         RunningParallel,
                                         SepPayrollForMainSite)
        End Function

        ''' <summary>
        ''' Returns the new categories to add, joined by WLL.psSepStr2. Unmapped columns are
        ''' appended to the caller's outNoMap, keeping any text already there. Rates for wages
        ''' already on the card are recorded through SetNewRate as a side effect. This body must
        ''' stay in step with the overload below, which differs only in its mapping lookup.
        ''' </summary>
        Public Function ProcessNeedsWages(ByRef outNoMap As String,
                                          SiteGarviDex As clGarviDexSettings,
                                          payUse As clGroups.clPayGroup,
                                          siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                          payDetUse As ObsaTo.Core.PayDetails,
                                          StartDate As Date,
                                          Batch As String,
                                          ByVal stfUse As ObsaTo.Core.StaffListItem,
                                          Columns As clSubmitted.clColumns,
                                          Group As clGroups.clGroup,
                                          useRow As clSubmitted.clRow,
                                          ByVal Mappings As List(Of clGlobalSettings.MyobSettings.clMapping),
                                          ByVal SiteName As String,
                                          ByVal RunningParallel As Boolean,
                                          SepPayrollForMainSite As String) As String

            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim s As String
            Dim HasAmt As Boolean
            Dim useSheet As String
            Dim iPayrollCol As Integer
            Dim ChRate As Single

            Dim NewPayrollCode As String

            Dim NewWages As List(Of String)
            Dim noMap As List(Of String)
            Dim rs As String

            ' Missing staff or row means nothing to check. outNoMap is not touched.
            If IsNothing(stfUse) Then
                Return ""
            End If

            If IsNothing(useRow) Then
                Return ""

            End If

            ' NewWages feeds the return value and noMap feeds outNoMap. Both are rebuilt on each
            ' call.
            NewWages = New List(Of String)
            noMap = New List(Of String)
            ' With no Group, no column is examined, so the result is "" and outNoMap is unchanged.
            If Not Group Is Nothing Then
                For i = 0 To Columns.Count - 1
                    ' Only columns shown on the timesheet and fed to payroll can need a wage
                    ' category.
                    If Columns.Item(i).ShowOnTimesheet = True AndAlso
                        Columns.Item(i).DoNotFeedToPayroll = False Then

                        ' -1 means the pay group has no matching column, which sends the column to
                        ' the plain mapping check at the end.
                        iPayrollCol = payUse.IndexOfColumn(Columns.Item(i).Name)
                        If iPayrollCol <> -1 Then
                            ' Alternate-rate columns take their payroll code from the staff
                            ' member's alternate hourly rate instead of the mapping tables.
                            If payUse.Columns.Item(iPayrollCol).UseAltRate = True AndAlso payUse.Columns.Item(iPayrollCol).MapToMYOB = True Then
                                NewPayrollCode = StffU.GetPayrollCodeForAltHourlyRate(stfUse, Columns.Item(i).NameOrAltBaseRate, RunningParallel)
                                If WagesContains(NewPayrollCode) = False Then
                                    HasAmt = False
                                    ' A column counts as used when the row has split minutes in it
                                    ' or its cell equals True. Unused columns are never reported.
                                    If useRow.GetSplitColumnMinutes(i) <> 0 OrElse useRow.Item(i) = True Then
                                        HasAmt = True
                                    End If
                                    If HasAmt = True Then
                                        If NewPayrollCode = "" Then
                                            ' This text later gets " are needed but are not
                                            ' mapped." added, so the final message reads as name,
                                            ' the Shift Allowance note, then that suffix.
                                            noMap.Add(Columns.Item(i).NameOrAlias & ", on Timesheet, but no Payroll Hourly Rate, can be entered as ""Shift Allowance""")
                                        Else
                                            NewWages.Add(NewPayrollCode & ", on Timesheet, but no Payroll Hourly Rate, can be entered as ""Shift Allowance""")
                                        End If
                                    End If
                                End If

                            Else
                                useSheet = ""
                                ' Mapping result for this group and column, under the batch key
                                ' from MappingBatchKey.
                                useSheet = GetMYOBMapped(SiteGarviDex, Batch, SiteName, SepPayrollForMainSite,
                                                                    Mappings, Group.Name, Columns.Item(i).Name)

                                ' With no mapping, each used column name is listed in noMap once.
                                If useSheet = "" Then
                                    HasAmt = False
                                    If useRow.GetSplitColumnMinutes(i) <> 0 OrElse useRow.Item(i) = True Then
                                        HasAmt = True
                                    End If
                                    If HasAmt = True AndAlso noMap.Contains(Columns.Item(i).NameOrAlias) = False Then
                                        noMap.Add(Columns.Item(i).NameOrAlias)
                                    End If

                                Else
                                    ' The charge rate is the award base rate, then multiplied and
                                    ' loaded. Group.CasLoad and the column's NoCasLoad flag decide
                                    ' the loading.
                                    ChRate = modAPIAwardv2_0.GetBaseRate(payUse.Columns.Item(iPayrollCol), siteCustomisedAward, payDetUse, SiteGarviDex, stfUse, StartDate, True)


                                    Dim rMult As Single = modAPIAwardv2_0.GetMultiplier(payUse.Columns.Item(iPayrollCol), siteCustomisedAward)

                                    ChRate = _comodMain.GetHourlyRateLoadedAndMultiplied(ChRate, rMult, Group.CasLoad, payUse.Columns.Item(iPayrollCol).NoCasLoad)

                                    ' Recording the rate first means an existing wage always gets
                                    ' its new rate. For a missing wage, the call does nothing and
                                    ' the category is reported as new instead, except in the
                                    ' IPAYROLL format, where missing categories are never listed
                                    ' here.
                                    Me.SetNewRate(useSheet, ChRate)
                                    If Me.WagesContains(useSheet) = False AndAlso SiteGarviDex.PayrollFormat <> modEnums.enmPayrollFormat.IPAYROLL Then
                                        HasAmt = False
                                        If useRow.GetSplitColumnMinutes(i) <> 0 OrElse useRow.Item(i) = True Then
                                            HasAmt = True
                                        End If
                                        If HasAmt = True Then
                                            ' Several columns can map to the same category, so
                                            ' each is listed only once.
                                            If NewWages.Contains(useSheet) = False Then
                                                NewWages.Add(useSheet)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' The column is fed to payroll but is not in the pay group. It is
                            ' reported only when it has no mapping and is used, with the message
                            ' built from string-table text around the column name.
                            If GetMYOBMapped(SiteGarviDex, Batch, SiteName, SepPayrollForMainSite,
                                             Mappings, Group.Name, Columns.Item(i).Name) = "" AndAlso
                                (useRow.GetSplitColumnMinutes(i) <> 0 OrElse useRow.Item(i) = True) Then
                                NewWages.Add(Global.StringTable.StringTable.GetMessageText(1024554) & Columns.Item(i).NameOrAlias & Global.StringTable.StringTable.GetMessageText(1024616))
                            End If
                        End If
                    End If
                Next i
            End If

            ' Joins the entries with the separator between them only, so {"A","B"} gives "A" &
            ' WLL.psSepStr2 & "B" and an empty list gives "".
            s = ""
            For j = 0 To NewWages.Count - 1
                If s <> "" Then
                    s &= WLL.psSepStr2
                End If
                s &= NewWages(j)
            Next j

            ' Starting from outNoMap "" with noMap {"X","Y"} gives "X are needed but are not
            ' mapped." & WLL.psSepStr2 & "Y are needed but are not mapped."
            For k = 0 To noMap.Count - 1
                If outNoMap <> "" Then outNoMap &= WLL.psSepStr2
                outNoMap &= noMap(k) & " are needed but are not mapped."
            Next k
            ' Assigning to the function name sets the return value.
            ProcessNeedsWages = s
        End Function

        ''' <summary>
        ''' Same steps as the list-based overload, but mappings come from the keyed DB of
        ''' ObsaTo.Core.Mappings through GetMappedColumn. Any change to one body should be made to
        ''' the other.
        ''' </summary>
        Public Function ProcessNeedsWages(ByRef outNoMap As String,
                                         SiteGarviDex As clGarviDexSettings,
                                         payUse As clGroups.clPayGroup,
                                         siteCustomisedAward As ObsaTo.Core.CustomisedAward,
                                         payDetUse As ObsaTo.Core.PayDetails,
                                         StartDate As Date,
                                         Batch As String,
                                         ByVal stfUse As ObsaTo.Core.StaffListItem,
                                         Columns As clSubmitted.clColumns,
                                         Group As clGroups.clGroup,
                                         useRow As clSubmitted.clRow,
                                         ByVal Mappings As ObsaTo.Core.Mappings,
                                         ByVal SiteName As String,
                                         ByVal RunningParallel As Boolean,
                                         SepPayrollForMainSite As String) As String

            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim s As String
            Dim HasAmt As Boolean
            Dim useSheet As String
            Dim iPayrollCol As Integer
            Dim ChRate As Single

            Dim NewPayrollCode As String

            Dim NewWages As List(Of String)
            Dim noMap As List(Of String)
            Dim rs As String

            ' Missing staff or row gives "" and leaves outNoMap unchanged.
            If IsNothing(stfUse) Then
                Return ""
            End If

            If IsNothing(useRow) Then
                Return ""

            End If

            NewWages = New List(Of String)
            noMap = New List(Of String)
            ' With no Group, no column is checked and the result is "".
            If Not Group Is Nothing Then
                For i = 0 To Columns.Count - 1
                    If Columns.Item(i).ShowOnTimesheet = True AndAlso
                        Columns.Item(i).DoNotFeedToPayroll = False Then

                        iPayrollCol = payUse.IndexOfColumn(Columns.Item(i).Name)
                        If iPayrollCol <> -1 Then
                            ' Alternate-rate columns bypass the mapping DB and use the staff
                            ' member's alternate-rate payroll code.
                            If payUse.Columns.Item(iPayrollCol).UseAltRate = True AndAlso payUse.Columns.Item(iPayrollCol).MapToMYOB = True Then
                                NewPayrollCode = StffU.GetPayrollCodeForAltHourlyRate(stfUse, Columns.Item(i).NameOrAltBaseRate, RunningParallel)
                                If WagesContains(NewPayrollCode) = False Then
                                    HasAmt = False
                                    If useRow.GetSplitColumnMinutes(i) <> 0 OrElse useRow.Item(i) = True Then
                                        HasAmt = True
                                    End If
                                    If HasAmt = True Then
                                        If NewPayrollCode = "" Then
                                            noMap.Add(Columns.Item(i).NameOrAlias & ", on Timesheet, but no Payroll Hourly Rate, can be entered as ""Shift Allowance""")
                                        Else
                                            NewWages.Add(NewPayrollCode & ", on Timesheet, but no Payroll Hourly Rate, can be entered as ""Shift Allowance""")
                                        End If
                                    End If
                                End If

                            Else
                                useSheet = ""
                                ' Looks up the mapped category in the DB for the batch key.
                                useSheet = GetMappedColumn(SiteGarviDex, Batch, SiteName, SepPayrollForMainSite,
                                                                    Mappings, Group.Name, Columns.Item(i).Name)

                                ' Unmapped but used columns go to noMap once per name.
                                If useSheet = "" Then
                                    HasAmt = False
                                    If useRow.GetSplitColumnMinutes(i) <> 0 OrElse useRow.Item(i) = True Then
                                        HasAmt = True
                                    End If
                                    If HasAmt = True AndAlso noMap.Contains(Columns.Item(i).NameOrAlias) = False Then
                                        noMap.Add(Columns.Item(i).NameOrAlias)
                                    End If

                                Else
                                    ' The same base rate, multiplier and loading steps as the
                                    ' list-based overload, so both give equal rates for equal
                                    ' inputs.
                                    ChRate = modAPIAwardv2_0.GetBaseRate(payUse.Columns.Item(iPayrollCol), siteCustomisedAward, payDetUse, SiteGarviDex, stfUse, StartDate, True)

                                    Dim rMult As Single = modAPIAwardv2_0.GetMultiplier(payUse.Columns.Item(iPayrollCol), siteCustomisedAward)

                                    ChRate = _comodMain.GetHourlyRateLoadedAndMultiplied(ChRate, rMult, Group.CasLoad, payUse.Columns.Item(iPayrollCol).NoCasLoad)

                                    ' The rate lands on an existing wage. A wage missing from the
                                    ' card is reported as new unless the format is IPAYROLL.
                                    Me.SetNewRate(useSheet, ChRate)
                                    If Me.WagesContains(useSheet) = False AndAlso SiteGarviDex.PayrollFormat <> modEnums.enmPayrollFormat.IPAYROLL Then
                                        HasAmt = False
                                        If useRow.GetSplitColumnMinutes(i) <> 0 OrElse useRow.Item(i) = True Then
                                            HasAmt = True
                                        End If
                                        If HasAmt = True Then
                                            If NewWages.Contains(useSheet) = False Then
                                                NewWages.Add(useSheet)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Columns outside the pay group are reported only when unmapped and
                            ' used.
                            If GetMappedColumn(SiteGarviDex, Batch, SiteName, SepPayrollForMainSite,
                                               Mappings, Group.Name, Columns.Item(i).Name) = "" AndAlso
                                (useRow.GetSplitColumnMinutes(i) <> 0 OrElse useRow.Item(i) = True) Then
                                NewWages.Add(Global.StringTable.StringTable.GetMessageText(1024554) & Columns.Item(i).NameOrAlias & Global.StringTable.StringTable.GetMessageText(1024616))
                            End If
                        End If
                    End If
                Next i
            End If

            ' Joins the new categories with WLL.psSepStr2 between entries.
            s = ""
            For j = 0 To NewWages.Count - 1
                If s <> "" Then
                    s &= WLL.psSepStr2
                End If
                s &= NewWages(j)
            Next j

            ' Appends each unmapped name with its suffix, adding a separator only when outNoMap
            ' already holds text.
            For k = 0 To noMap.Count - 1
                If outNoMap <> "" Then outNoMap &= WLL.psSepStr2
                outNoMap &= noMap(k) & " are needed but are not mapped."
            Next k
            ProcessNeedsWages = s

        End Function

        ''' <summary>
        ''' Selects which mapping batch to read. When both pay group batches and batch mapping are
        ''' on, the pay batch is the key. If neither the site nor the batch setting applies, the
        ''' key is "".
        ''' </summary>
        Private Shared Function MappingBatchKey(SiteGarviDex As clGarviDexSettings, ByVal Batch As String, ByVal SiteName As String, SepPayrollForMainSite As String) As String
            ' The site setting wins over the batch setting. With MYOBBySite True,
            ' SepPayrollForMainSite "" and SiteName "North", the key is "North". A non-empty
            ' SepPayrollForMainSite replaces the site name.
            If SiteGarviDex.MYOBBySite = True Then
                If SepPayrollForMainSite <> "" Then Return SepPayrollForMainSite
                Return SiteName
            ElseIf SiteGarviDex.UsePayGroupBatches = True AndAlso SiteGarviDex.MYOBByBatch = True Then
                Return Batch
            End If
            Return ""
        End Function

        'Curently MYOB only (Ex "Consultant" from Roster shows up as "001 TR", would map to Payroll Cat "Consultant Times")
        Private Function GetMappedColumn(SiteGarviDex As clGarviDexSettings,
                                         ByVal Batch As String,
                                         ByVal SiteName As String,
                                         SepPayrollForMainSite As String,
                                         Mappings As ObsaTo.Core.Mappings,
                                         ByVal GroupName As String,
                                         ByVal RosterColName As String) As String

            Dim r As String
            Dim i As Integer
            Dim mapKey As ObsaTo.Core.DBMappingKey
            Dim mapBatch As ObsaTo.Core.DBBatchMapping
            Dim useBatch As String

            Dim icnt As Integer

            ' The same key rule as GetMYOBMapped, so both mapping sources see the same batch.
            useBatch = MappingBatchKey(SiteGarviDex, Batch, SiteName, SepPayrollForMainSite)

            r = ""
            ' Each pass performs the same lookup on useBatch, and a hit exits at once. With an
            ' empty DB the body never runs and "" is returned.
            icnt = Mappings.DB.Count - 1
            For i = 0 To icnt
                If Mappings.DB.ContainsKey(useBatch) = True Then
                    mapKey = New ObsaTo.Core.DBMappingKey
                    mapBatch = Mappings.DB.Item(useBatch)

                    ' With per-paygroup mapping the key carries the group name. Otherwise PayGroup
                    ' is "", so one entry serves every group.
                    If mapBatch.MapPerPaygroup = True Then
                        mapKey.PayGroup = GroupName
                    Else
                        mapKey.PayGroup = ""
                    End If
                    mapKey.ColName = RosterColName

                    ' An entry holding "" is treated as no mapping, so the search goes on and can
                    ' end with "".
                    If mapBatch.Items.ContainsKey(mapKey) = True AndAlso mapBatch.Items.Item(mapKey) <> "" Then
                        r = mapBatch.Items.Item(mapKey)
                        Exit For
                    End If

                    mapBatch = Nothing
                End If
            Next i

            Return r
        End Function

        ''' <summary>
        ''' Returns the pay category of the first record whose batch, pay group and column name all
        ''' equal the inputs, or "". Unlike the DB lookup, the pay group is always part of the
        ''' match.
        ''' </summary>
        Private Function GetMYOBMapped(SiteGarviDex As clGarviDexSettings,
                                         ByVal Batch As String,
                                         ByVal SiteName As String,
                                         SepPayrollForMainSite As String,
                                         Mappings As List(Of clGlobalSettings.MyobSettings.clMapping),
                                         ByVal GroupName As String,
                                         ByVal RosterColName As String) As String

            Dim i As Integer
            Dim useBatch As String

            ' Keyed by MappingBatchKey, as in GetMappedColumn, so both mapping sources are keyed
            ' the same way.
            useBatch = MappingBatchKey(SiteGarviDex, Batch, SiteName, SepPayrollForMainSite)

            ' Linear scan in list order, so an earlier duplicate record hides later ones.
            For i = 0 To Mappings.Count - 1
                If Mappings.Item(i).Batch = useBatch AndAlso
                        Mappings.Item(i).PayGroup = GroupName AndAlso
                        Mappings.Item(i).ColumnName = RosterColName Then
                    Return Mappings.Item(i).MYOBPayCategory
                End If
            Next i

            Return ""
        End Function

    End Class
    ' Records of Employees' Cards that Exist in the Body of the file read in.
    ' Despite its name, every payroll format uses clDBEmpInfo to load all the Employee Card names, IDs & current Hourly rates

End Class
End Namespace
