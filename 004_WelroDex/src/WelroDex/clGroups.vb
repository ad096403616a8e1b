' Holds a site's pay-group configuration as plain serializable classes: clGroups keeps a current
' and a future clPayGroup and picks one for a pay period by its start date. Each clPayGroup owns
' lists of columns, groups, roles and flags, which its query methods search by name in list order,
' giving the first match or -1. Whether a group pays into a column is worked out in layers: the
' group's own overtime allocation, rules and calculations, then the rules of roles whose
' ApplicGroups name the group, then its accruals' timesheet columns. The rule and exception column
' checks at each layer go through the shared RulesCoverColumn. clRule turns a worked period, in
' minutes from midnight, into the spans its time type covers.
Namespace WelroDex

''' <summary>
''' The site's pay-group settings in the format that precedes API v2.0: the current set, and a
''' future set that takes over from FutureFullPayPeriodStartDate. Filled from ObsaTo.Core.PayGroups
''' by modAPIPayGroupv2_0.ConvertToOldPayGroupsFormat.
''' </summary>
<Serializable()> _
Public Class clGroups
    ''' <summary>
    ''' The set returned for every period while UseFuture is False, and for periods starting before
    ''' the future start day.
    ''' </summary>
    Public Current As clPayGroup
    ''' <summary>
    ''' Reached through At(Date) only when UseFuture is set; At(Integer) returns it for any index
    ''' other than 0.
    ''' </summary>
    Public Future As clPayGroup
    Public UseFuture As Boolean
    ''' <summary>
    ''' Only its date part is compared in At, so a time of day stored here has no effect on which
    ''' set is chosen.
    ''' </summary>
    Public FutureFullPayPeriodStartDate As Date

    ''' <summary>
    ''' Both sets start as empty pay groups, so a new clGroups hands back an empty clPayGroup from
    ''' At, not Nothing.
    ''' </summary>
    Public Sub New()
        Current = New clPayGroup
        Future = New clPayGroup
    End Sub

    ''' <summary>
    ''' The pay group in force for a pay period starting on the given date, compared by day: the
    ''' future set from its start date on, when one is set, else the current set.
    ''' </summary>
    Public Function At(ByVal PeriodStartDate As Date) As clPayGroup
        ' The future start day itself already counts as future, at any hour: a period starting on
        ' that day at 23:00 gets Future, one starting the day before gets Current. Without
        ' UseFuture the date is never looked at.
        If UseFuture AndAlso PeriodStartDate.Date >= FutureFullPayPeriodStartDate.Date Then Return Future
        Return Current
    End Function

    ''' <summary>
    ''' The pay-group sets by position: 0 is the current set, 1 the future one.
    ''' </summary>
    Public Function At(ByVal Index As Integer) As clPayGroup
        ' Only 0 picks Current; 1, 2 or -1 all give Future, so a caller looping over both sets
        ' should use 0 and 1.
        Return If(Index = 0, Current, Future)
    End Function

    ''' <summary>
    ''' Same result as At(Date); kept as a named method beside the default property.
    ''' </summary>
    Public Function GetPayGroupAt(ByVal PeriodStartDate As Date) As clPayGroup
        Return At(PeriodStartDate)
    End Function

    ''' <summary>
    ''' As the default property, groups(periodStart) reads the set in force for that date through
    ''' At(Date).
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal PeriodStartDate As Date) As clPayGroup
        Get
            Return At(PeriodStartDate)
        End Get
    End Property

    ''' <summary>
    ''' One complete pay-group set. Groups and roles refer to columns by name, and roles refer to
    ''' groups by name through ApplicGroups, so renaming a column or group without updating those
    ''' strings breaks the lookups below.
    ''' </summary>
    <Serializable()> _
    Public Class clPayGroup
        ''' <summary>
        ''' Searched by Name through IndexOfColumn; with duplicate names only the first is found.
        ''' </summary>
        Public Columns As List(Of clColumn)
        Public Groups As List(Of clGroup)
        ''' <summary>
        ''' A role name may appear more than once, each copy applying to different groups, which is
        ''' why role lookups take both names.
        ''' </summary>
        Public Roles As List(Of clRole)
        Public Flags As List(Of String)

        ''' <summary>
        ''' Each multi-week overtime option pairs an on switch with its own start date.
        ''' </summary>
        Public UseTwoWkOT As Boolean
        Public TwoWkOTStart As Date
        Public UseFourWkOT As Boolean
        Public FourWkOTStart As Date
        Public UseEightWkOT As Boolean
        Public EightWkOTStart As Date

        ''' <summary>
        ''' Starts at 2 in the constructor.
        ''' </summary>
        Public RoundAccrualsToDP As Integer
        Public DSTOpt As enmDaylightSaving
        Public Shifts24Hr As Boolean
        Public KeepWrappedPenaltiesOnSameDay As Boolean
        ''' <summary>
        ''' Seven entries, indexes 0 to 6, sized in the constructor.
        ''' </summary>
        Public KeepWrapOnDayIndex() As Boolean
        Public KeepWrapOnPubHols As Boolean
        Public UseMajorityDayForPenalties As Boolean
        Public WhenThereIsNoMajorityUseNextDay As Boolean
        Public MajorityNextDayOnDayIndex() As Boolean
        Public ApplyWrapRulesToOT As Boolean
        Public UseNewPHRules As Boolean
        Public UsesTravelLog As Boolean
        Public LogBookTSCol As String
        ''' <summary>
        ''' Whether the pay group applies location-wide, so that the accrual mapping form lists the
        ''' pay group batches under it. The API's pay group carries no such setting, so nothing sets
        ''' it and it stays False.
        ''' </summary>
        Public SiteLocationWide As Boolean

        ''' <summary>
        ''' Every list starts empty rather than Nothing, so the search loops below run on a new
        ''' object; the ReDim to 6 gives each day array seven Boolean entries, all False.
        ''' </summary>
        Public Sub New()
            Columns = New List(Of clColumn)
            Groups = New List(Of clGroup)
            Roles = New List(Of clRole)
            Flags = New List(Of String)
            RoundAccrualsToDP = 2
            ReDim KeepWrapOnDayIndex(6)
            ReDim MajorityNextDayOnDayIndex(6)
            UseNewPHRules = True
            LogBookTSCol = ""
        End Sub

        ''' <summary>
        ''' Linear search in list order; -1 when no column has this exact name.
        ''' </summary>
        Public Function IndexOfColumn(ByVal Name As String) As Integer
            For i As Integer = 0 To Columns.Count - 1
                If Columns(i).Name = Name Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' The first role with this name that applies to the given group, or -1.
        ''' </summary>
        Public Function IndexOfRole(ByVal RoleName As String, ByVal GroupName As String) As Integer
            ' Both conditions must hold: a role with the right name that does not list the group
            ' is skipped and the search goes on to later roles.
            For i As Integer = 0 To Roles.Count - 1
                If Roles(i).Name = RoleName AndAlso Roles(i).ApplicGroups.Contains(GroupName) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Linear search; the first group with the name wins, -1 when there is none.
        ''' </summary>
        Public Function IndexOfGroup(ByVal GroupName As String) As Integer
            For i As Integer = 0 To Groups.Count - 1
                If Groups(i).Name = GroupName Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' True when any group holds an accrual.
        ''' </summary>
        Public Function UsesAccruals() As Boolean
            ' Looks only at groups' accrual lists; a role's Accrue setting alone does not make
            ' this True.
            For i As Integer = 0 To Groups.Count - 1
                If Groups(i).Accruals.Count > 0 Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Whether the named group pays into the named column: manual columns and alternate base
        ''' rates of their own always; else the group's overtime, rules and calculations, the rules
        ''' of roles that apply to it (unless IgnoreUsedOnlyByRoles), and its accruals.
        ''' </summary>
        Public Function GroupUsesColumn(ByVal GroupName As String, ByVal ColumnName As String, Optional ByVal IgnoreUsedOnlyByRoles As Boolean = False) As Boolean
            ' An unknown group or an unknown column gives False before any configuration is looked
            ' at.
            Dim g As Integer = IndexOfGroup(GroupName)
            Dim c As Integer = IndexOfColumn(ColumnName)
            If g = -1 OrElse c = -1 Then Return False
            With Columns(c)
                ' A manual column counts as used by every group of the pay group, whatever the
                ' group's settings.
                If .IsManual Then Return True
                ' A column whose alternate base rate names the column itself is also used by every
                ' group.
                If .UseAltRate AndAlso .AltBaseRate = .Name Then Return True
            End With
            ' The group's own overtime allocation, advanced overtime, rules and calculations come
            ' first.
            If Groups(g).UsesColumnExceptForOnlyInRoleOrManual(ColumnName) Then Return True
            ' With IgnoreUsedOnlyByRoles set, a column reached only through role rules is reported
            ' as unused, though accrual columns still count.
            If Not IgnoreUsedOnlyByRoles Then
                For i As Integer = 0 To Roles.Count - 1
                    With Roles(i)
                        If .ApplicGroups.Contains(GroupName) Then
                            ' Any role option not in this list adds nothing here. Unlike
                            ' clRole.UsesColumn, the overtime rule lists of a matching role are
                            ' checked whatever its InOT setting holds.
                            Select Case .RoleOpt
                                Case enmRoleOptions.USE_RULES, _
                                     enmRoleOptions.PROCESS_NORMALLY, _
                                     enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY, _
                                     enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY, _
                                     enmRoleOptions.USE_RULES_AND_ACCOUNT_FOR_PENALTIES, _
                                     enmRoleOptions.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE, _
                                     enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY, _
                                     enmRoleOptions.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY, _
                                     enmRoleOptions.MARK_AS_OT_AND_USE_RULES
                                    ' Public-holiday lists count only when their switch is on; the
                                    ' ordinary and overtime lists count whenever the role option
                                    ' matches.
                                    If .UsePHRules AndAlso RulesCoverColumn(.PHRules, ColumnName) Then Return True
                                    If RulesCoverColumn(.Rules, ColumnName) Then Return True
                                    If .UseOTPHRules AndAlso RulesCoverColumn(.OTPHRules, ColumnName) Then Return True
                                    If RulesCoverColumn(.OTRules, ColumnName) Then Return True
                            End Select
                        End If
                    End With
                Next
            End If
            ' Last layer: a column that one of the group's accruals adds to the timesheet through
            ' AddTSCol.
            For a As Integer = 0 To Groups(g).Accruals.Count - 1
                If Groups(g).Accruals(a).AddTSCol = ColumnName Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The first role with this name applying to the group, or Nothing.
        ''' </summary>
        Public Function GetRole(ByVal RoleName As String, ByVal GroupName As String) As clRole
            ' Wraps IndexOfRole, so the same first-match rule and the same name and group test
            ' apply.
            Dim i As Integer = IndexOfRole(RoleName, GroupName)
            If i = -1 Then Return Nothing
            Return Roles(i)
        End Function

        ''' <summary>
        ''' Accrual names across all groups, each once, in order of first use.
        ''' </summary>
        Public Function GetAllAccrualNames() As List(Of String)
            ' Names are kept once each; an accrual name shared by two groups appears at its first
            ' group's position.
            Dim ret As New List(Of String)
            For g As Integer = 0 To Groups.Count - 1
                For a As Integer = 0 To Groups(g).Accruals.Count - 1
                    If Not ret.Contains(Groups(g).Accruals(a).Name) Then ret.Add(Groups(g).Accruals(a).Name)
                Next
            Next
            Return ret
        End Function

        ''' <summary>
        ''' The accrual names of the named group; empty when there is no such group.
        ''' </summary>
        Public Function AccrualsForGroup(ByVal GroupName As String) As List(Of String)
            ' Duplicate accrual names within the group collapse to one entry; an unknown group
            ' gives an empty list rather than Nothing.
            Dim ret As New List(Of String)
            Dim g As Integer = IndexOfGroup(GroupName)
            If g <> -1 Then
                For a As Integer = 0 To Groups(g).Accruals.Count - 1
                    If Not ret.Contains(Groups(g).Accruals(a).Name) Then ret.Add(Groups(g).Accruals(a).Name)
                Next
            End If
            Return ret
        End Function

        ''' <summary>
        ''' The roles applying to the group whose hours accrue into the named accrual.
        ''' </summary>
        Public Function AccrualLink(ByVal GroupName As String, ByVal AccrualName As String) As List(Of String)
            ' Each role name is added once, even when several same-named roles accrue into this
            ' accrual for the group.
            Dim ret As New List(Of String)
            For i As Integer = 0 To Roles.Count - 1
                If Roles(i).Accrue = AccrualName AndAlso Roles(i).ApplicGroups.Contains(GroupName) AndAlso Not ret.Contains(Roles(i).Name) Then ret.Add(Roles(i).Name)
            Next
            Return ret
        End Function

        Public Function GroupsThatUseFixedHours() As List(Of String)
            Dim ret As New List(Of String)
            For i As Integer = 0 To Groups.Count - 1
                ' Groups are tested by clGroup.UsesFixedHours, which also counts salaried and
                ' public-holiday calculation types.
                If Groups(i).UsesFixedHours() Then ret.Add(Groups(i).Name)
            Next
            Return ret
        End Function

        ''' <summary>
        ''' True when no group or role touches public holidays.
        ''' </summary>
        Public Function NoPubHols() As Boolean
            ' Any one public-holiday setting on any group is enough to return False; a MinsOnPH
            ' other than -1 counts as set, including 0.
            For Each g As clGroup In Groups
                If g.UsePHRules Then Return False
                If g.MinEngage.MinsOnPH <> -1 Then Return False
                If g.OT.PHRules.Use Then Return False
                If g.OT.AdvancedAlloc.UsePHRules Then Return False
            Next
            For Each r As clRole In Roles
                ' A role limited to public holidays, or kept off them, also counts as touching
                ' public holidays.
                If r.UsePHRules OrElse r.UseOTPHRules OrElse r.ApplicNotPH OrElse r.ApplicPHOnly Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' True when a rule of any group or role has a "worked this day in the last 4 weeks"
        ''' exception.
        ''' </summary>
        Public Function ExceptionUses4WeeksWorked() As Boolean
            ' Collects four rule lists from each group and four from each role, taken whether or
            ' not their use switches are on, then scans every exception of every rule in them.
            Dim lists As New List(Of List(Of clRule))
            For Each g As clGroup In Groups
                lists.Add(g.Rules)
                lists.Add(g.PHRules)
                lists.Add(g.OT.AdvancedAlloc.Rules)
                lists.Add(g.OT.AdvancedAlloc.PHRules)
            Next
            For Each r As clRole In Roles
                lists.Add(r.Rules)
                lists.Add(r.PHRules)
                lists.Add(r.OTRules)
                lists.Add(r.OTPHRules)
            Next
            For Each l As List(Of clRule) In lists
                For Each rule As clRule In l
                    For Each e As clExcept In rule.Excep
                        If e.Type = enmExceptType.WORKED_THIS_DAY_LAST_4_WEEKS Then Return True
                    Next
                Next
            Next
            Return False
        End Function

        ''' <summary>
        ''' The optional columns of the pay group, or with OnlyListEntitlementsInGroup only those
        ''' the named group uses; empty for an unknown group.
        ''' </summary>
        Public Function GroupEntitlements(ByVal GroupName As String, Optional ByVal OnlyListEntitlementsInGroup As Boolean = False) As List(Of clEntitle)
            ' An unknown group gives an empty list, whatever the second argument.
            Dim ret As New List(Of clEntitle)
            If IndexOfGroup(GroupName) = -1 Then Return ret
            For Each c As clColumn In Columns
                ' Only columns marked IsOpt are entitlements. The filter passes False to
                ' GroupUsesColumn, so columns reached through role rules count as used by the
                ' group.
                If c.IsOpt Then
                    If Not OnlyListEntitlementsInGroup OrElse GroupUsesColumn(GroupName, c.Name, False) Then ret.Add(New clEntitle(c.Name, c.Alias, c.DefChecked))
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Summary of list sizes, for display or debugging.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Columns.Count & " columns, " & Groups.Count & " groups, " & Roles.Count & " roles"
        End Function
    End Class

    ''' <summary>
    ''' A rule covers a column through its own column or any of its exceptions.
    ''' </summary>
    Friend Shared Function RulesCoverColumn(ByVal Rules As List(Of clRule), ByVal ColName As String) As Boolean
        ' A rule matches on its own column or on the column of any of its exceptions; a rule whose
        ' Excep is Nothing is judged on its own column only.
        For r As Integer = 0 To Rules.Count - 1
            If Rules(r).Col = ColName Then Return True
            If Rules(r).Excep IsNot Nothing Then
                For e As Integer = 0 To Rules(r).Excep.Count - 1
                    If Rules(r).Excep(e).Col = ColName Then Return True
                Next
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' One timesheet column of a pay group, known to groups, roles, rules and calculations by Name.
    ''' </summary>
    <Serializable()> _
    Public Class clColumn
        Public Name As String
        Public [Alias] As String
        Public Mult As Single
        Public IsManual As Boolean
        Public InBudget As Boolean
        Public InclInHrsTot As Boolean
        Public ExclFromHrsPaid As Boolean
        Public PayrollCode As String
        Public FixRate As Single
        Public UseAltRate As Boolean
        Public NotToPayroll As Boolean
        Public IsDollars As Boolean
        Public NegForPayroll As Boolean
        Public MapToMYOB As Boolean
        Public LMFixRate As Boolean
        Public IsOpt As Boolean
        Public DefChecked As Boolean
        Public HideCentral As Boolean
        Public NoCasLoad As Boolean
        Public MinHrs As Single
        Public MinIsPerPay As Boolean
        Public MinIsPerWeek As Boolean
        Public MaxHrs As Single
        Public MaxIsPerPay As Boolean
        Public MaxIsPerWeek As Boolean
        Public RoundUp As Boolean
        Public IsLeave As Boolean
        Public AddPCToCol As String
        Public PCToAdd As Single
        ''' <summary>
        ''' One flag per user flag of the site settings, in their order.
        ''' </summary>
        Public rawFlags As List(Of Boolean)
        Public AltBaseRate As String
        Public WLPayrollOnly As Boolean

        ''' <summary>
        ''' Defaults: empty strings for the names and codes, FixRate -1, and InBudget and
        ''' InclInHrsTot True; every other flag starts False.
        ''' </summary>
        Public Sub New()
            Name = ""
            [Alias] = ""
            PayrollCode = ""
            AddPCToCol = ""
            AltBaseRate = ""
            FixRate = -1
            InBudget = True
            InclInHrsTot = True
            rawFlags = New List(Of Boolean)
        End Sub

        Public Function NameOrAlias() As String
            ' An empty alias falls back to the name.
            If [Alias] = "" Then Return Name
            Return [Alias]
        End Function

        ''' <summary>
        ''' The alternate base rate when the column uses one, else the name.
        ''' </summary>
        Public Function NameOrAltBaseRate() As String
            ' UseAltRate with an empty AltBaseRate still gives the name.
            If UseAltRate AndAlso AltBaseRate <> "" Then Return AltBaseRate
            Return Name
        End Function

        ''' <summary>
        ''' The alternate base rate when the column uses one, else the alias, else the name.
        ''' </summary>
        Public Function NameOrAliasOrAltBaseRate() As String
            ' Example: UseAltRate True, AltBaseRate empty and Alias "Late" gives "Late"; with
            ' AltBaseRate "Base" it gives "Base" instead.
            If UseAltRate AndAlso AltBaseRate <> "" Then Return AltBaseRate
            Return NameOrAlias()
        End Function

        ''' <summary>
        ''' Returns the same list object as rawFlags, so changes made through Flags change the
        ''' column's flags too.
        ''' </summary>
        Public ReadOnly Property Flags As List(Of Boolean)
            Get
                Return rawFlags
            End Get
        End Property

        ''' <summary>
        ''' The user flag at this index; a flag the column does not hold is not set.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Boolean
            Get
                ' Example: a column holding 3 flags reads index 5, or -1, as False instead of
                ' throwing, so a column saved with fewer flags than the site now has reads the
                ' extra ones as unset.
                If Index < 0 OrElse Index >= rawFlags.Count Then Return False
                Return rawFlags(Index)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' A role a shift can be worked under. It applies only to the groups named in ApplicGroups, and
    ''' its four rule lists decide which columns it pays into.
    ''' </summary>
    <Serializable()> _
    Public Class clRole
        Public Name As String
        Public IsWorked As Boolean
        Public IsLeave As Boolean
        ''' <summary>
        ''' Read by clPayGroup.GroupUsesColumn, where only the options it lists let the role's rules
        ''' count.
        ''' </summary>
        Public RoleOpt As enmRoleOptions
        Public UsePHRules As Boolean
        Public PHRules As List(Of clRule)
        Public Rules As List(Of clRule)
        Public InOT As enmRoleOTOptions
        Public UseOTPHRules As Boolean
        Public OTPHRules As List(Of clRule)
        Public OTRules As List(Of clRule)
        ''' <summary>
        ''' Seven entries, indexes 0 to 6, sized in the constructor.
        ''' </summary>
        Public NADays() As Boolean
        Public ApplicNotPH As Boolean
        Public ApplicPHOnly As Boolean
        Public LoadPC As Single
        Public LoadAddToBase As Single
        Public LoadAddToTot As Single
        Public SendOnSMS As Boolean
        Public OnTopOfSalary As Boolean
        Public StretchWholeDay As Boolean
        Public CountsToOTDaily As Boolean
        Public CountsToOTWeekly As Boolean
        Public CountsToOTFN As Boolean
        Public CountsToOT2Wkly As Boolean
        Public CountsToOT4Wkly As Boolean
        Public CountsToOT8Wkly As Boolean
        Public NoRosterPrint As Boolean
        ''' <summary>
        ''' Group names matched exactly by IndexOfRole, GroupUsesColumn and AccrualLink.
        ''' </summary>
        Public ApplicGroups As List(Of String)
        ''' <summary>
        ''' The accrual name AccrualLink looks for; empty by default.
        ''' </summary>
        Public Accrue As String
        Public AccrueAdd As Boolean
        Public AccrueMult As Single
        Public AllowBook As Boolean
        Public NoHourlyAccrual As Boolean
        Public WageEasyPayRateCode As String
        Public ExcludeFromTimesheets As Boolean
        Public NAExceptions As Boolean
        Public AltMappings As List(Of clAltMap)
        Public IsOptAllowance As Boolean
        Public OptAllowanceIsInput As Boolean

        ''' <summary>
        ''' A new role counts as worked, counts toward every overtime period, accrues at a
        ''' multiplier of 1, and starts with empty lists and seven False day entries.
        ''' </summary>
        Public Sub New()
            Name = ""
            IsWorked = True
            PHRules = New List(Of clRule)
            Rules = New List(Of clRule)
            OTPHRules = New List(Of clRule)
            OTRules = New List(Of clRule)
            ReDim NADays(6)
            CountsToOTDaily = True
            CountsToOTWeekly = True
            CountsToOTFN = True
            CountsToOT2Wkly = True
            CountsToOT4Wkly = True
            CountsToOT8Wkly = True
            ApplicGroups = New List(Of String)
            Accrue = ""
            AccrueMult = 1
            WageEasyPayRateCode = ""
            AltMappings = New List(Of clAltMap)
        End Sub

        ''' <summary>
        ''' Whether the role's rules pay into the column: overtime rules only when InOT uses rules,
        ''' public-holiday rules only when enabled, ordinary rules always.
        ''' </summary>
        Public Function UsesColumn(ByVal ColumnName As String) As Boolean
            ' The overtime lists count only for the two InOT options that use rules, with the
            ' public-holiday overtime list needing UseOTPHRules as well.
            If InOT = enmRoleOTOptions.USE_RULES OrElse InOT = enmRoleOTOptions.USE_RULES_AND_PROCESS_NORMAL_OT_RULES Then
                If UseOTPHRules AndAlso RulesCoverColumn(OTPHRules, ColumnName) Then Return True
                If RulesCoverColumn(OTRules, ColumnName) Then Return True
            End If
            If UsePHRules AndAlso RulesCoverColumn(PHRules, ColumnName) Then Return True
            Return RulesCoverColumn(Rules, ColumnName)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' A pair of column names, the original and its replacement; both start empty.
        ''' </summary>
        <Serializable()> _
        Public Class clAltMap
            Public OrigCol As String = ""
            Public NewCol As String = ""
        End Class
    End Class

    ''' <summary>
    ''' One rule: over the part of a worked period its time type and span cover, pay goes to Col,
    ''' with exceptions that may name other columns.
    ''' </summary>
    <Serializable()> _
    Public Class clRule
        Public NADays() As Boolean
        Public IncludeOT As Boolean
        Public OnlyCountInOT As Boolean
        Public TimeType As enmApplicTimeTypes
        Public Span As clPeriod
        Public Col As String
        ''' <summary>
        ''' Each exception's Col is also checked by RulesCoverColumn, so a column reached only
        ''' through an exception still counts as used.
        ''' </summary>
        Public Excep As List(Of clExcept)
        Public NotCore As Boolean
        Public Subtract As Boolean

        ''' <summary>
        ''' Starts with seven False day entries, an empty column, an empty exception list and a span
        ''' built from zeros.
        ''' </summary>
        Public Sub New()
            ReDim NADays(6)
            Span = New clPeriod(0, 0, 0, 0)
            Col = ""
            Excep = New List(Of clExcept)
        End Sub

        ''' <summary>
        ''' The parts of Period (times of one day, past 24:00 for the next) that the rule's time
        ''' type and span cover. With Split24HrWrapOntoNextDay only the part before midnight is
        ''' taken, or with ProcessNextDayPortionOnly too, only the part after it, tested against
        ''' the rule's span on the next day.
        ''' </summary>
        Public Function GetApplicableSpans(ByVal Period As clPeriod, Optional ByVal Split24HrWrapOntoNextDay As Boolean = False, Optional ByVal ProcessNextDayPortionOnly As Boolean = False) As List(Of clPeriod)
            Dim ret As New List(Of clPeriod)
            ' Minutes from midnight; a shift crossing midnight has an end above 1440.
            Dim st As Integer = Period.StartTime.MinutesSinceMidnight
            Dim en As Integer = Period.EndTime.MinutesSinceMidnight
            Dim rs As Integer = 0
            Dim re As Integer = 0
            ' With no span or a span missing a time, both bounds stay 0.
            If Span IsNot Nothing AndAlso Span.StartTime IsNot Nothing AndAlso Span.EndTime IsNot Nothing Then
                rs = Span.StartTime.MinutesSinceMidnight
                re = Span.EndTime.MinutesSinceMidnight
            End If
            If Split24HrWrapOntoNextDay Then
                If ProcessNextDayPortionOnly Then
                    ' Next-day portion only: a period from 1320 to 1560 (22:00 to 02:00) becomes 0
                    ' to 120, and one starting at 1500 becomes 60 onward, so it can be tested
                    ' against the rule's span as a day of its own.
                    st = If(st < 1440, 0, st - 1440)
                    en -= 1440
                ElseIf en > 1440 Then
                    en = 1440
                End If
            End If
            ' An empty or inverted period gives an empty list; for example, the next-day portion
            ' of a shift that ends before midnight has a negative end and stops here.
            If en <= st Then Return ret
            Dim parts As New List(Of Integer())
            Select Case TimeType
                ' ALL_DAY takes the whole period.
                Case enmApplicTimeTypes.ALL_DAY
                    parts.Add(New Integer() {st, en})
                ' BEFORE and AFTER both measure against the span's start time only.
                Case enmApplicTimeTypes.BEFORE
                    If st < rs Then parts.Add(New Integer() {st, Math.Min(en, rs)})
                Case enmApplicTimeTypes.AFTER
                    If en > rs Then parts.Add(New Integer() {Math.Max(st, rs), en})
                ' Example with a span of 360 to 1080: a period of 300 to 1200 gives one part, 360
                ' to 1080, and a period of 1100 to 1200 gives none.
                Case enmApplicTimeTypes.BETWEEN
                    If st < re AndAlso en > rs Then parts.Add(New Integer() {Math.Max(st, rs), Math.Min(en, re)})
                ' With the same span, a period of 300 to 1200 gives two parts, 300 to 360 and 1080
                ' to 1200, so the list can hold more than one span.
                Case enmApplicTimeTypes.OUTSIDE
                    If st < rs Then parts.Add(New Integer() {st, Math.Min(en, rs)})
                    If en > re Then parts.Add(New Integer() {Math.Max(st, re), en})
            End Select
            ' Next-day parts are moved back past midnight so they are in the same frame as the
            ' original period: 0 to 120 is returned as 1440 to 1560.
            Dim shift As Integer = If(Split24HrWrapOntoNextDay AndAlso ProcessNextDayPortionOnly, 1440, 0)
            For Each p As Integer() In parts
                ret.Add(New clPeriod(New clTime(p(0) + shift), New clTime(p(1) + shift)))
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Sums the minutes of the spans GetApplicableSpans returns with the same options, so an
        ''' empty result gives 0.
        ''' </summary>
        Public Function GetApplicableMinutes(ByVal Period As clPeriod, Optional ByVal Split24HrWrapOntoNextDay As Boolean = False, Optional ByVal ProcessNextDayPortionOnly As Boolean = False) As Integer
            Dim mins As Integer = 0
            For Each p As clPeriod In GetApplicableSpans(Period, Split24HrWrapOntoNextDay, ProcessNextDayPortionOnly)
                mins += p.Minutes
            Next
            Return mins
        End Function
    End Class

    ''' <summary>
    ''' An exception of a rule; its Type is what ExceptionUses4WeeksWorked tests, and its Col is
    ''' what RulesCoverColumn checks.
    ''' </summary>
    <Serializable()> _
    Public Class clExcept
        Public Type As enmExceptType
        Public Time As clTime
        Public Time2 As clTime
        Public Hours As Single
        Public Hours2 As Single
        Public Col As String
        Public AddAlso As Boolean

        Public Sub New()
            Time = New clTime
            Time2 = New clTime
            Col = ""
        End Sub
    End Class

    ''' <summary>
    ''' One pay group's settings: minimum engagement, overtime, public-holiday and ordinary rules,
    ''' calculations, casual loading, automatic inserts and accruals.
    ''' </summary>
    <Serializable()> _
    Public Class clGroup
        Public Name As String
        Public MinEngage As clMinEngage
        Public BreakBetweenShifts As Boolean
        Public BreakBetweenShiftsFirstHour As Single
        Public BreakBetweenShiftsSecondHour As Single
        Public OT As Overtime
        Public UsePHRules As Boolean
        Public PHRules As List(Of clRule)
        Public Rules As List(Of clRule)
        Public Calc As List(Of clCalc)
        Public CasLoad As clCasLoad
        Public AutoIns As clAutoIns
        Public NotToPayroll As Boolean
        Public ShowOnPayrollReports As Boolean
        Public Accruals As List(Of clAccrual)
        Public PHHoursDoNotCountAsWorked As Boolean

        ''' <summary>
        ''' Every nested setting and list is created here, so the checks in clPayGroup can read a
        ''' new group's OT, MinEngage and lists without testing for Nothing.
        ''' </summary>
        Public Sub New()
            Name = ""
            MinEngage = New clMinEngage
            OT = New Overtime
            PHRules = New List(Of clRule)
            Rules = New List(Of clRule)
            Calc = New List(Of clCalc)
            CasLoad = New clCasLoad
            AutoIns = New clAutoIns
            Accruals = New List(Of clAccrual)
        End Sub

        ''' <summary>
        ''' Linear search; -1 when the group has no accrual with this name.
        ''' </summary>
        Public Function IndexOfAccrual(ByVal AccrualName As String) As Integer
            For i As Integer = 0 To Accruals.Count - 1
                If Accruals(i).Name = AccrualName Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' True when any calculation's type is one of those passed; with no calculations it is
        ''' False.
        ''' </summary>
        Private Function UsesCalc(ByVal ParamArray Types() As enmCalcType) As Boolean
            For Each c As clCalc In Calc
                If Array.IndexOf(Types, c.Type) <> -1 Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' True when a calculation pays fixed hours or a salary.
        ''' </summary>
        Public Function UsesFixedHours() As Boolean
            ' Besides the fixed-amount types, both salaried types and both public-holiday add-on
            ' types count, so a salaried group is reported by GroupsThatUseFixedHours.
            Return UsesCalc(enmCalcType.Fixed_each_day_plus_roles_at, enmCalcType.Fixed_each_week_plus_roles_at, enmCalcType.Fixed_each_fortnight_plus_roles_at,
                            enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles, enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles, enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles,
                            enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles, enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles, enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles,
                            enmCalcType.Fixed_each_day_less_roles_at, enmCalcType.Fixed_each_week_less_roles_at, enmCalcType.Fixed_each_fortnight_less_roles_at,
                            enmCalcType.Add_this_to_each_public_holiday_worked, enmCalcType.Salaried_weekly, enmCalcType.Salaried_fortnightly, enmCalcType.Add_this_to_each_public_holiday_not_worked)
        End Function

        ''' <summary>
        ''' True when a calculation pays fixed hours at an amount set per employee.
        ''' </summary>
        Public Function UsesFixedHoursByEmployee() As Boolean
            ' A subset of the UsesFixedHours types: only those set per employee, whether plus or
            ' less roles.
            Return UsesCalc(enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_less_roles, enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_less_roles, enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_less_roles,
                            enmCalcType.Fixed_each_day_at_an_amount_specified_per_employee_plus_roles, enmCalcType.Fixed_each_week_at_an_amount_specified_per_employee_plus_roles, enmCalcType.Fixed_each_fortnight_at_an_amount_specified_per_employee_plus_roles)
        End Function

        Public Function UsesWeeklySalary() As Boolean
            Return UsesCalc(enmCalcType.Salaried_weekly)
        End Function

        Public Function UsesFortnightlySalary() As Boolean
            Return UsesCalc(enmCalcType.Salaried_fortnightly)
        End Function

        ''' <summary>
        ''' True when an accrual is worked out from the employee's average weekly hours (weeks per
        ''' year by state).
        ''' </summary>
        Public Function AccrualsUseAvgWeeklyHrs() As Boolean
            For Each a As clAccrual In Accruals
                ' Only the state-based weeks-per-year basis counts; that basis reads StateWeeks.
                If a.Basis = enmAccrualBasis.state_based_accrue_weeks_per_year_worked Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' The overtime columns, each once in the order first met; empty when overtime is off.
        ''' </summary>
        Public Function GetAllOTColNames() As List(Of String)
            Dim cols As New List(Of String)
            ' With overtime off the list is empty, whatever the allocation settings hold.
            If Not OT.Use Then Return cols
            Dim add = Sub(c As String)
                          If Not cols.Contains(c) Then cols.Add(c)
                      End Sub
            With OT.Alloc
                ' The standard column is added unconditionally, so the list may start with an
                ' empty name.
                add(.Col)
                If .AftMins <> -1 Then add(.ColAftMins)
                If .Standard.UseCritTime Then add(.Standard.ColAftCritTime)
                ' Saturday, Sunday and public-holiday allocations add their columns only when that
                ' day's Use is on, each column once.
                For Each d As clAllocDay In New clAllocDay() {.Sat, .Sun, .PH}
                    If d.Use Then
                        add(d.Col)
                        If d.AftMins <> -1 Then add(d.ColAftMins)
                        If d.UseCritTime Then add(d.ColAftCritTime)
                    End If
                Next
            End With
            ' Only each advanced rule's own column is added; columns named by its exceptions are
            ' not.
            If OT.AdvancedAlloc.Use Then
                For Each r As clRule In OT.AdvancedAlloc.Rules
                    add(r.Col)
                Next
            End If
            If OT.AdvancedAlloc.UsePHRules Then
                For Each r As clRule In OT.AdvancedAlloc.PHRules
                    add(r.Col)
                Next
            End If
            Return cols
        End Function

        ''' <summary>
        ''' The group's own configuration only: overtime allocation, advanced overtime, rules and
        ''' calculations.
        ''' </summary>
        Public Function UsesColumnExceptForOnlyInRoleOrManual(ByVal ColumnName As String) As Boolean
            ' Overtime columns count only when overtime is on. Unlike GetAllOTColNames, a day
            ' allocation's columns match here whatever that day's Use and AftMins settings hold.
            If OT.Use Then
                With OT.Alloc
                    If .Col = ColumnName OrElse .ColAftMins = ColumnName Then Return True
                    If .Standard.UseCritTime AndAlso .Standard.ColAftCritTime = ColumnName Then Return True
                    For Each d As clAllocDay In New clAllocDay() {.Sat, .Sun, .PH}
                        If d.Col = ColumnName OrElse d.ColAftMins = ColumnName Then Return True
                        If d.UseCritTime AndAlso d.ColAftCritTime = ColumnName Then Return True
                    Next
                End With
                ' Advanced rules count only when advanced allocation is on, and their
                ' public-holiday rules need UsePHRules too.
                With OT.AdvancedAlloc
                    If .Use Then
                        If .UsePHRules AndAlso RulesCoverColumn(.PHRules, ColumnName) Then Return True
                        If RulesCoverColumn(.Rules, ColumnName) Then Return True
                    End If
                End With
            End If
            If UsePHRules AndAlso RulesCoverColumn(PHRules, ColumnName) Then Return True
            If RulesCoverColumn(Rules, ColumnName) Then Return True
            ' Only a calculation's Col is compared; names in Cols and Cols2 do not make the column
            ' used.
            For c As Integer = 0 To Calc.Count - 1
                If Calc(c).Col = ColumnName Then Return True
            Next
            Return False
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Minimum engagement minutes; MinsOnDay has seven entries, indexes 0 to 6.
    ''' </summary>
    <Serializable()> _
    Public Class clMinEngage
        ''' <summary>
        ''' -1 means not included.
        ''' </summary>
        Public MinsOnPH As Integer = -1
        Public MinsOnDay(6) As Integer
    End Class

    ''' <summary>
    ''' A group's overtime settings. The constructor sets every minute threshold and the day index
    ''' to -1, and creates the nested allocation, public-holiday, start-time and start-limit
    ''' settings.
    ''' </summary>
    <Serializable()> _
    Public Class Overtime
        Public Use As Boolean
        Public PHRules As clOTPHRules
        Public Rules As List(Of clOTRule)
        ''' <summary>
        ''' Thresholds in minutes; -1 means not included.
        ''' </summary>
        Public AftMinsWk As Integer
        Public AftMinsWk2 As Integer
        Public AftMinsFN As Integer
        Public AftMins2Wk As Integer
        Public AftMins4Wk As Integer
        Public AftMins8Wk As Integer
        ''' <summary>
        ''' -1 by default.
        ''' </summary>
        Public CalcOTFromDayIndex As Integer
        ''' <summary>
        ''' -1 by default.
        ''' </summary>
        Public OverSecondMins As Integer
        Public AllowOverride As Boolean
        Public Alloc As clAlloc
        Public AdvancedAlloc As clAdvancedAlloc
        Public MaxIsPerShift As Boolean
        Public DailyOTDoesNotContributeToWeeklyLimit As Boolean
        Public FromNonRosterHours As Boolean
        Public NonRosterHoursRole As String
        Public AfterStartTime As clAfterStartTime
        Public MaxStarts As clMaxStarts

        Public Sub New()
            PHRules = New clOTPHRules
            Rules = New List(Of clOTRule)
            AftMinsWk = -1
            AftMinsWk2 = -1
            AftMinsFN = -1
            AftMins2Wk = -1
            AftMins4Wk = -1
            AftMins8Wk = -1
            CalcOTFromDayIndex = -1
            OverSecondMins = -1
            Alloc = New clAlloc
            AdvancedAlloc = New clAdvancedAlloc
            NonRosterHoursRole = ""
            AfterStartTime = New clAfterStartTime
            MaxStarts = New clMaxStarts
        End Sub
    End Class

    <Serializable()> _
    Public Class clMaxStarts
        Public PerWeek As Integer
        Public AllowBal As Boolean
    End Class

    <Serializable()> _
    Public Class clAfterStartTime
        Public Use As Boolean
        Public Minutes As Integer
    End Class

    ''' <summary>
    ''' Public-holiday overtime, switched on by either a time span or a minute threshold.
    ''' </summary>
    <Serializable()> _
    Public Class clOTPHRules
        Public UseSpan As Boolean
        Public TimeType As enmApplicTimeTypes
        Public Span As clPeriod = New clPeriod(0, 0, 0, 0)
        ''' <summary>
        ''' Minutes worked on public holidays after which overtime applies; -1 means none.
        ''' </summary>
        Public AfterMins As Integer = -1

        Public ReadOnly Property Use As Boolean
            Get
                ' AfterMins of 0 already counts as in use, since only -1 means none.
                Return UseSpan OrElse AfterMins > -1
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One overtime trigger; a new rule has no trigger set, so Use is False.
    ''' </summary>
    <Serializable()> _
    Public Class clOTRule
        Public UseSpan As Boolean
        Public NADays() As Boolean
        Public TimeType As enmApplicTimeTypes
        Public Span As clPeriod
        Public AfterMins As Integer
        Public AfterMinsNoBreak As Integer
        Public MinsBetweenShiftsLessThan As Integer
        Public UseStartsAfter As Boolean
        Public StartsAfter As clTime

        Public Sub New()
            ReDim NADays(6)
            Span = New clPeriod(0, 0, 0, 0)
            AfterMins = -1
            MinsBetweenShiftsLessThan = -1
            StartsAfter = New clTime
        End Sub

        ''' <summary>
        ''' A rule is in use when any one of its triggers is set.
        ''' </summary>
        Public ReadOnly Property Use As Boolean
            Get
                ' AfterMinsNoBreak must be above 0, while AfterMins counts from 0 upward; the
                ' default 0 of AfterMinsNoBreak leaves that trigger off.
                Return UseSpan OrElse AfterMins > -1 OrElse AfterMinsNoBreak > 0 OrElse UseStartsAfter
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Overtime allocation. The standard day's column, minutes and next-day setting stand at this
    ''' level; its critical time stands in Standard.
    ''' </summary>
    <Serializable()> _
    Public Class clAlloc
        ''' <summary>
        ''' -1 means no after-minutes column, as GetAllOTColNames tests.
        ''' </summary>
        Public AftMins As Integer
        Public Col As String
        Public ColAftMins As String
        Public NextDay As Boolean
        Public Standard As clAllocDay
        Public PH As clAllocDay
        Public Sat As clAllocDay
        Public Sun As clAllocDay
        Public PerPay As Boolean
        Public PerWeek As Boolean

        Public Sub New()
            AftMins = -1
            Col = ""
            ColAftMins = ""
            Standard = New clAllocDay
            PH = New clAllocDay
            Sat = New clAllocDay
            Sun = New clAllocDay
        End Sub
    End Class

    ''' <summary>
    ''' Allocation for one kind of day; Use, AftMins -1 and UseCritTime decide which of its columns
    ''' GetAllOTColNames lists.
    ''' </summary>
    <Serializable()> _
    Public Class clAllocDay
        Public Use As Boolean
        Public Col As String = ""
        Public AftMins As Integer = -1
        Public ColAftMins As String = ""
        Public UseCritTime As Boolean
        Public CritTime As clTime = New clTime
        Public ColAftCritTime As String = ""
    End Class

    ''' <summary>
    ''' Advanced overtime allocation by rules; both lists start empty.
    ''' </summary>
    <Serializable()> _
    Public Class clAdvancedAlloc
        Public Use As Boolean
        Public UsePHRules As Boolean
        Public PHRules As New List(Of clRule)
        Public Rules As New List(Of clRule)
    End Class

    ''' <summary>
    ''' One calculation of a group; its Type is matched by the clGroup calculation checks and its
    ''' Col by UsesColumnExceptForOnlyInRoleOrManual.
    ''' </summary>
    <Serializable()> _
    Public Class clCalc
        Public Col As String = ""
        Public Cols As New List(Of String)
        Public Cols2 As New List(Of String)
        Public Type As enmCalcType
        Public Figure As Single
        Public Figure2 As Single
        Public ByDay As Boolean
        ''' <summary>
        ''' -1 leaves no flag column set.
        ''' </summary>
        Public FlagColIndex As Integer = -1
    End Class

    <Serializable()> _
    Public Class clCasLoad
        Public Use As Boolean
        Public InBase As Boolean
        Public Percent As Single
        Public AddToCalc As Boolean
        Public BeforeCalc As Boolean
    End Class

    <Serializable()> _
    Public Class clAutoIns
        Public Use As Boolean
        Public Mins As Integer
        Public Type As String = ""
        Public OverMins As Integer
    End Class

    ''' <summary>
    ''' One accrual of a group; Basis is tested by AccrualsUseAvgWeeklyHrs and AddTSCol by
    ''' GroupUsesColumn.
    ''' </summary>
    <Serializable()> _
    Public Class clAccrual
        Public Name As String = ""
        Public Basis As enmAccrualBasis
        Public AccrueDay As Integer
        Public AccrueMonth As Integer
        Public Minutes As Single
        Public AllowNegativeBalance As Boolean
        Public NegativeBalanceValue As Single
        Public NoPromptOnNegativeBalance As Boolean
        Public AddTSCol As String = ""
        Public MaxMins As Single
        ''' <summary>
        ''' Weeks per year by state, indexed by States (1 to 9); element 0 is not used.
        ''' </summary>
        Public StateWeeks(9) As Single

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' An optional column a group's staff may be entitled to.
    ''' </summary>
    <Serializable()> _
    Public Class clEntitle
        ''' <summary>
        ''' Built by GroupEntitlements from a column's name, alias and DefChecked.
        ''' </summary>
        Public Name As String
        Public [Alias] As String
        Public DefChecked As Boolean

        Public Sub New()
            Name = ""
            [Alias] = ""
        End Sub

        Public Sub New(ByVal Name As String, ByVal [Alias] As String, ByVal DefChecked As Boolean)
            Me.Name = Name
            Me.Alias = [Alias]
            Me.DefChecked = DefChecked
        End Sub

        ''' <summary>
        ''' Shows the alias when set, else the name, as clColumn.NameOrAlias does.
        ''' </summary>
        Public Overrides Function ToString() As String
            If [Alias] = "" Then Return Name
            Return [Alias]
        End Function
    End Class
End Class

''' <summary>
''' The index of each state in clGroups.clAccrual.StateWeeks.
''' </summary>
Public Enum States
    ''' <summary>
    ''' Members after the first count up by one, so WA is 9, the top index of StateWeeks.
    ''' </summary>
    AAT = 1
    ACT
    NSW
    NT
    QLD
    SA
    TAS
    VIC
    WA
End Enum

End Namespace
