' Translates pay-group data from the ObsaTo.Core API types into the older clGroups and clSubmitted
' shapes, and answers questions about a pay group: which roles count as worked or leave, which
' optional columns are entitlements, which accrual names exist, and whether any public-holiday
' rule is in use. The converters are independent one-way copies that build fresh target objects on
' each call. The query helpers walk the Roles, Columns and Groups collections by index and share
' no state. Read is the one entry point that fetches data; it runs FetchPayGroups through the
' form-locking helper and hands back the resulting pay groups.
Namespace WelroDex.PayGroupUtilsv2_0

    Partial Public Module modAPIPayGroupv2_0

        ''' <summary>
        ''' Builds a new clGroups.clRule from an API rule, copying each exception, the
        ''' non-applicable days, the flags and the time span field by field.
        ''' </summary>
        Public Function ConvertToOldRule(Rule As ObsaTo.Core.Rule) As clGroups.clRule

            ConvertToOldRule = New clGroups.clRule

            With Rule

                ConvertToOldRule.Col = .Col

                Dim Excepts As clGroups.clExcept

                For I As Integer = 0 To .Excep.Count - 1

                    ' A new clExcept is made on every pass, so each rule in the output owns its
                    ' own exception objects rather than sharing one.
                    Excepts = New clGroups.clExcept

                    With .Excep(I)
                        Excepts.AddAlso = .AddAlso
                        Excepts.Col = .Col
                        Excepts.Hours = .Hours
                        Excepts.Hours2 = .Hours2

                        ' Time and Time2 are optional on the source; when either is Nothing the
                        ' matching field on the old exception is left at whatever clExcept sets by
                        ' default.
                        If .Time IsNot Nothing Then
                            Excepts.Time = New clTime(.Time.Hour, .Time.Minute)
                        End If

                        If .Time2 IsNot Nothing Then
                            Excepts.Time2 = New clTime(.Time2.Hour, .Time2.Minute)
                        End If

                        ' CType between enum types converts by the underlying numeric value, so
                        ' both enums must keep matching numbers for the same meaning.
                        Excepts.Type = CType(.Type, modEnums.enmExceptType)
                    End With

                    ConvertToOldRule.Excep.Add(Excepts)

                Next

                ConvertToOldRule.IncludeOT = .IncludeOT

                ' ReDim to Count - 1 sizes the array exactly; with zero NADays this is ReDim(-1),
                ' which gives an empty array rather than Nothing.
                ReDim ConvertToOldRule.NADays(.NADays.Count - 1)

                For I As Integer = 0 To .NADays.Count - 1

                    ConvertToOldRule.NADays(I) = .NADays(I)

                Next

                ConvertToOldRule.NotCore = .NotCore
                ConvertToOldRule.OnlyCountInOT = .OnlyCountInOT

                ' The span is only rebuilt when present; it is flattened into the start and end
                ' hour and minute that clPeriod takes.
                If .Span IsNot Nothing Then
                    ConvertToOldRule.Span = New clPeriod(.Span.StartTime.Hour, .Span.StartTime.Minute, .Span.EndTime.Hour, .Span.EndTime.Minute)
                End If

                ConvertToOldRule.Subtract = .Subtract
                ConvertToOldRule.TimeType = CType(.TimeType, modEnums.enmApplicTimeTypes)

            End With

        End Function

        ''' <summary>
        ''' Flattens every column of the pay group, in order, into a clSubmitted.clColumns
        ''' collection. Several fields are renamed on the way, for example NotToPayroll becomes
        ''' DoNotFeedToPayroll, Mult becomes Multiplier and InBudget becomes UseInBudgetCalcs.
        ''' </summary>
        Public Function ConvertToOldColumnFormat(PayGroup As ObsaTo.Core.PayGroup) As clSubmitted.clColumns

            ConvertToOldColumnFormat = New clSubmitted.clColumns

            For I As Integer = 0 To PayGroup.Columns.Count - 1

                With PayGroup.Columns(I)

                    Dim NewColumn As New clSubmitted.clColumn

                    ' No source field is read here; every converted column is marked as shown on
                    ' the timesheet.
                    NewColumn.ShowOnTimesheet = True
                    NewColumn.AddPCToCol = .AddPCToCol
                    NewColumn.Alias = .Alias
                    NewColumn.DoNotFeedToPayroll = .NotToPayroll
                    NewColumn.ExclFromHrsPaid = .ExclFromHrsPaid
                    NewColumn.InclInHrsTot = .InclInHrsTot
                    NewColumn.isLeave = .IsLeave
                    NewColumn.IsManual = .IsManual
                    NewColumn.IsOpt = .IsOpt
                    NewColumn.LMFixRate = .LMFixRate
                    NewColumn.MaxHrs = .MaxHrs
                    NewColumn.MaxIsPerPay = .MaxIsPerPay
                    NewColumn.MaxIsPerWeek = .MaxIsPerWeek
                    NewColumn.MinHrs = .MinHrs
                    NewColumn.MinIsPerPay = .MinIsPerPay
                    NewColumn.MinIsPerWeek = .MinIsPerWeek
                    NewColumn.Multiplier = .Mult
                    NewColumn.Name = .Name
                    NewColumn.NegateForPayroll = .NegForPayroll
                    NewColumn.NoCasLoad = .NoCasLoad
                    NewColumn.PayrollCode = .PayrollCode
                    NewColumn.PCToAdd = .PCToAdd
                    NewColumn.RoundUp = .RoundUp
                    NewColumn.UseAltRate = .UseAltRate
                    NewColumn.UseInBudgetCalcs = .InBudget
                    NewColumn.AltBaseRate = .AltBaseRate

                    ConvertToOldColumnFormat.Add(NewColumn)

                End With

            Next

        End Function

        ''' <summary>
        ''' Converts a single column to the clGroups.clColumn shape, which keeps the API field names
        ''' except that IsLeave maps to IsLeave on the old side and the timesheet flag is not set.
        ''' </summary>
        Public Function ConvertToOldColumnFormat(Column As ObsaTo.Core.PayGroup.Column) As clGroups.clColumn

            ConvertToOldColumnFormat = New clGroups.clColumn

            With Column

                ConvertToOldColumnFormat.AddPCToCol = .AddPCToCol
                ConvertToOldColumnFormat.Alias = .Alias
                ConvertToOldColumnFormat.NotToPayroll = .NotToPayroll
                ConvertToOldColumnFormat.ExclFromHrsPaid = .ExclFromHrsPaid
                ConvertToOldColumnFormat.InclInHrsTot = .InclInHrsTot
                ConvertToOldColumnFormat.IsLeave = .IsLeave
                ConvertToOldColumnFormat.IsManual = .IsManual
                ConvertToOldColumnFormat.IsOpt = .IsOpt
                ConvertToOldColumnFormat.LMFixRate = .LMFixRate
                ConvertToOldColumnFormat.MaxHrs = .MaxHrs
                ConvertToOldColumnFormat.MaxIsPerPay = .MaxIsPerPay
                ConvertToOldColumnFormat.MaxIsPerWeek = .MaxIsPerWeek
                ConvertToOldColumnFormat.MinHrs = .MinHrs
                ConvertToOldColumnFormat.MinIsPerPay = .MinIsPerPay
                ConvertToOldColumnFormat.MinIsPerWeek = .MinIsPerWeek
                ConvertToOldColumnFormat.Mult = .Mult
                ConvertToOldColumnFormat.Name = .Name
                ConvertToOldColumnFormat.NegForPayroll = .NegForPayroll
                ConvertToOldColumnFormat.NoCasLoad = .NoCasLoad
                ConvertToOldColumnFormat.PayrollCode = .PayrollCode
                ConvertToOldColumnFormat.PCToAdd = .PCToAdd
                ConvertToOldColumnFormat.RoundUp = .RoundUp
                ConvertToOldColumnFormat.UseAltRate = .UseAltRate
                ConvertToOldColumnFormat.InBudget = .InBudget
                ConvertToOldColumnFormat.AltBaseRate = .AltBaseRate

            End With

        End Function

        ''' <summary>
        ''' Returns the role names first, then every allowance key from the site user settings.
        ''' Nothing is removed, so a name used both as a role and as an allowance appears twice.
        ''' </summary>
        Public Function GetAllRoles(payUse As ObsaTo.Core.PayGroup, SiteUserSettings As ObsaTo.Core.UserSettings) As List(Of String)

            GetAllRoles = New List(Of String)

            For I As Integer = 0 To payUse.Roles.Count - 1
                GetAllRoles.Add(payUse.Roles(I).Name)
            Next

            For I As Integer = 0 To SiteUserSettings.Allowances.Count - 1
                GetAllRoles.Add(SiteUserSettings.Allowances.Keys(I))
            Next

        End Function

        ''' <summary>
        ''' Lists role names that count toward worked hours, then appends every allowance key.
        ''' Worked roles are always included. Leave roles are included only when includeLeave is
        ''' True, and, if IncludePaidHoursInLeave is False, only when none of the role's rules
        ''' targets a column flagged ExclFromHrsPaid.
        ''' </summary>
        Public Function GetRolesCountedInWorkedHours(payUse As ObsaTo.Core.PayGroup, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), Optional includeLeave As Boolean = False, Optional IncludePaidHoursInLeave As Boolean = True) As List(Of String)

            GetRolesCountedInWorkedHours = New List(Of String)

            For I As Integer = 0 To payUse.Roles.Count - 1
                Dim ExcludeFromPaidHours As Boolean = False
                ' The scan ends on the first rule whose column is excluded from paid hours, so
                ' ExcludeFromPaidHours ends True if any such column exists. Rules whose column
                ' cannot be found (index -1) are ignored.
                If IncludePaidHoursInLeave = False Then
                    For R As Integer = 0 To payUse.Roles(I).Rules.Count - 1
                        Dim Col As String = payUse.Roles(I).Rules(R).Col
                        Dim ColIndex As Integer = IndexOfColumn(payUse, Col)
                        If ColIndex <> -1 Then
                            ExcludeFromPaidHours = payUse.Columns(ColIndex).ExclFromHrsPaid
                            If ExcludeFromPaidHours = True Then
                                Exit For
                            End If
                        End If
                    Next
                End If
                ' Example: with includeLeave True and IncludePaidHoursInLeave False, a leave-only
                ' role with one rule on an ExclFromHrsPaid column is skipped. The same role is
                ' still added if it is also IsWorked.
                If payUse.Roles(I).IsWorked OrElse (includeLeave AndAlso payUse.Roles(I).IsLeave AndAlso (IncludePaidHoursInLeave OrElse Not ExcludeFromPaidHours)) Then GetRolesCountedInWorkedHours.Add(payUse.Roles(I).Name)
            Next

            For I As Integer = 0 To Allowances.Count - 1
                GetRolesCountedInWorkedHours.Add(Allowances.Keys(I))
            Next

        End Function

        ''' <summary>
        ''' Collects the names of leave roles in first-seen order, dropping repeated names with the
        ''' list's default case-sensitive string comparison.
        ''' </summary>
        Public Function GetLeaveRoles(payUse As ObsaTo.Core.PayGroup) As List(Of String)

            GetLeaveRoles = New List(Of String)

            For I As Integer = 0 To payUse.Roles.Count - 1
                If payUse.Roles(I).IsLeave AndAlso GetLeaveRoles.Contains(payUse.Roles(I).Name) = False Then GetLeaveRoles.Add(payUse.Roles(I).Name)
            Next

        End Function

        ''' <summary>
        ''' Returns False on the first sign of public-holiday handling in any group or role, and
        ''' True only after every group and role has been checked without finding one.
        ''' </summary>
        Public Function NoPubHols(SitePayGroup As ObsaTo.Core.PayGroup) As Boolean
            '/ No groups use pubic holidays rules and no roles to counted as being on a public holidays and no roles counted as public holidays only

            Dim Group As ObsaTo.Core.Group
            Dim Role As ObsaTo.Core.Role

            For G As Integer = 0 To SitePayGroup.Groups.Count - 1
                Group = SitePayGroup.Groups(G)
                '% Group uses PH rules
                If Group.UsePHRules = True Then NoPubHols = False : Exit Function
                '% Group has PH rules defined
                If Group.MinEngage.MinsOnPH <> -1 Then NoPubHols = False : Exit Function
                '% Group has PH overtime rules 
                If ArrayLenInitialized(Group.OT.PHRules) Then NoPubHols = False : Exit Function
                '% Group overtime uses PH rules 
                If Group.OT.Advanced.UsePHRules = True Then NoPubHols = False : Exit Function
            Next

            For R As Integer = 0 To SitePayGroup.Roles.Count - 1
                Role = SitePayGroup.Roles(R)
                ' Any one of the four role flags is enough to make the site use public holidays.
                If Role.UsePHRules = True Then NoPubHols = False : Exit Function
                If Role.UseOTPHRules = True Then NoPubHols = False : Exit Function
                '% role can be counted on public holiday only or on some days but not others
                If Role.ApplicNotPH = True Then NoPubHols = False : Exit Function
                '% can be counted on a public holiday 
                If Role.ApplicPHOnly = True Then NoPubHols = False : Exit Function
            Next

            NoPubHols = True

        End Function

        ''' <summary>
        ''' Lists the optional (IsOpt) columns as entitlements with their name, alias and
        ''' default-checked state. If the group name is not found the list comes back empty. With
        ''' OnlyListEntitlementsInGroup set, columns that GroupUsesColumn rejects for this group are
        ''' left out.
        ''' </summary>
        Public Function GroupEntitlements(PayGroup As ObsaTo.Core.PayGroup, GroupName As String, Optional OnlyListEntitlementsInGroup As Boolean = False) As List(Of clGroups.clEntitle)

            GroupEntitlements = New List(Of clGroups.clEntitle)

            Dim GIndex As Integer = IndexOfGroup(PayGroup, GroupName)

            If GIndex <> -1 Then

                For C As Integer = 0 To PayGroup.Columns.Count - 1

                    If PayGroup.Columns(C).IsOpt Then

                        If OnlyListEntitlementsInGroup = False OrElse GroupUsesColumn(PayGroup, GIndex, C, False) Then GroupEntitlements.Add(New clGroups.clEntitle(PayGroup.Columns(C).Name, PayGroup.Columns(C).Alias, PayGroup.Columns(C).DefChecked))

                    End If

                Next

            End If

        End Function

        ''' <summary>
        ''' Gathers accrual names across all groups, keeping each name once in the order first met,
        ''' so a name shared by two groups is listed under the first group's position.
        ''' </summary>
        Public Function GetAllAccrualNames(PayGroup As ObsaTo.Core.PayGroup) As List(Of String)

            GetAllAccrualNames = New List(Of String)
            Dim Accrual As String

            For G As Integer = 0 To PayGroup.Groups.Count - 1

                For A As Integer = 0 To PayGroup.Groups(G).Accruals.Count - 1
                    Accrual = PayGroup.Groups(G).Accruals(A).Name
                    If GetAllAccrualNames.Contains(Accrual) = False Then GetAllAccrualNames.Add(Accrual)
                Next

            Next

        End Function

        ''' <summary>
        ''' Same de-duplication as GetAllAccrualNames, but for one group chosen by its position in
        ''' PayGroup.Groups.
        ''' </summary>
        Public Function GetAccrualsForGroup(PayGroup As ObsaTo.Core.PayGroup, iGrp As Integer) As List(Of String)

            GetAccrualsForGroup = New List(Of String)
            Dim Accrual As String

            For A As Integer = 0 To PayGroup.Groups(iGrp).Accruals.Count - 1
                Accrual = PayGroup.Groups(iGrp).Accruals(A).Name
                If GetAccrualsForGroup.Contains(Accrual) = False Then GetAccrualsForGroup.Add(Accrual)
            Next

        End Function

        ''' <summary>
        ''' Returns the position of the first accrual in the indexed group whose name equals
        ''' AccrualName, or -1 when none does.
        ''' </summary>
        Public Function IndexOfAccrual(PayGroup As ObsaTo.Core.PayGroup, iGrp As Integer, AccrualName As String) As Integer

            For I As Integer = 0 To PayGroup.Groups(iGrp).Accruals.Count - 1
                If PayGroup.Groups(iGrp).Accruals(I).Name <> AccrualName Then Continue For
                Return I
            Next

            Return -1

        End Function

        ''' <summary>
        ''' Overload that searches an already chosen Group object instead of looking it up by index;
        ''' the result is likewise the first match or -1.
        ''' </summary>
        Public Function IndexOfAccrual(Group As ObsaTo.Core.Group, AccrualName As String) As Integer

            For I As Integer = 0 To Group.Accruals.Count - 1
                If Group.Accruals(I).Name <> AccrualName Then Continue For
                Return I
            Next

            Return -1

        End Function

        ''' <summary>
        ''' True as soon as any role is a leave role; False for a pay group with no roles.
        ''' </summary>
        Public Function UseLeave(PayGroup As ObsaTo.Core.PayGroup) As Boolean

            For I As Integer = 0 To PayGroup.Roles.Count - 1
                If PayGroup.Roles(I).IsLeave = False Then Continue For
                Return True
            Next

            Return False

        End Function

        ''' <summary>
        ''' Fetches the pay groups for one site by packaging the site name and core API into a
        ''' PayGroupResult task and running FetchPayGroups through _comodLockForm.DoProcess on the
        ''' given form. Returns True and fills outPayGroups only when the run gets past both checks
        ''' below.
        ''' </summary>
        Public Function Read(Form As System.Windows.Forms.Form, SiteName As String, ByRef outPayGroups As ObsaTo.Core.PayGroups, Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean

            Dim Task As New PayGroupResult
            Task.SiteName = SiteName
            Task.CoreApi = BridaToAPIv2_0

            Dim Response As PayGroupResult = _comodLockForm.DoProcess(Form, AddressOf FetchPayGroups, Task, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            ' A Nothing response ends the call with False and leaves outPayGroups unchanged.
            If Response Is Nothing Then Return False

            If Response.HasError = False Then
                If SuppressAllErrorMessages = False Then MessageBox.Show(Form, Response.ErrorMessage, My.Application.Info.AssemblyName)
                Return False
            End If

            ' The caller's variable is only overwritten here, after both early returns, so on any
            ' False result it keeps its previous value.
            outPayGroups = Response.PayGroup

            Read = True

        End Function

    End Module

End Namespace
