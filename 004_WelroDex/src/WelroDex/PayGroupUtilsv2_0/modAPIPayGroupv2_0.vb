' Fetches pay groups and pay group batches for a site through a core API object, and answers
' lookups over a loaded PayGroup's columns, roles and groups. The IndexOf functions return -1 when
' nothing matches, and GroupUsesColumn takes those indices directly, treating -1 as "not used"
' rather than failing. GroupUsesColumn checks several places in turn: the column's own flags, the
' group's settings, role rules tied to the group, and the group's accruals. RulesCoverColumn is
' the shared test for any rule list and its exceptions.
#Region "Imports"

Imports System.ServiceModel
Imports ObsaTo
Imports ObsaTo.Core

#End Region 'Imports

Namespace WelroDex.PayGroupUtilsv2_0
Partial Public Module modAPIPayGroupv2_0

#Region "GetPayGroups/Batches"
    ''' <summary>
    ''' Reads CoreApi and SiteName from the request and returns a new result. The API call fills
    ''' PayGroup and ErrorMessage on that result, and its return value becomes HasError.
    ''' </summary>
    Private Function FetchPayGroups(UpdatePercentage As _comodLockForm.delUpdatePercentage, Request As PayGroupResult) As PayGroupResult

        Dim WLRet As New PayGroupResult
        WLRet.HasError = Request.CoreApi.GetPayGroups(Request.SiteName, WLRet.PayGroup, WLRet.ErrorMessage)
        Return WLRet
    End Function
    ''' <summary>
    ''' Follows the same pattern as FetchPayGroups, but the result carries the PayGroups and
    ''' BatchNames lists filled by the batch call.
    ''' </summary>
    Private Function FetchPayGroupBatches(UpdatePercentage As _comodLockForm.delUpdatePercentage, Request As PayGroupResult) As PayGroupResult
        Dim WLRet As New PayGroupResult
        WLRet.HasError = Request.CoreApi.GetPayGroupBatches(Request.SiteName, WLRet.PayGroups, WLRet.BatchNames, _
                                                             WLRet.ErrorMessage)
        Return WLRet
    End Function

#End Region 'GetPayGroups/Batches

#Region "PayGroup"
#Region "Columns"
    ''' <summary>
    ''' Scans the columns in order and returns the first index whose name equals Name. An empty list
    ''' or no match gives -1.
    ''' </summary>
    Public Function IndexOfColumn(ByVal PayGroup As PayGroup, ByVal Name As String) As Integer
        For i = 0 To PayGroup.Columns.Count - 1
          If PayGroup.Columns(i).Name = Name Then Return i
        Next
        Return -1
    End Function
#End Region 'Columns

#Region "Roles"
    ''' <summary>
    ''' A role matches only when its name is equal and its ApplicGroups contain GroupName, so a role
    ''' with the same name that applies only to other groups is skipped.
    ''' </summary>
    Public Function IndexOfRole(ByVal PayGroup As PayGroup, ByVal RoleName As String, ByVal GroupName As String) As Integer
            For i = 0 To PayGroup.Roles.Count - 1
                If PayGroup.Roles(i).Name = RoleName AndAlso PayGroup.Roles(i).ApplicGroups.Contains(GroupName) Then Return i
        Next
            Return -1
    End Function
#End Region 'Roles
#Region "Groups"
    ''' <summary>
    ''' Returns the first group with the given name, or -1 if there is none.
    ''' </summary>
    Public Function IndexOfGroup(ByVal PayGroup As PayGroup, ByVal GroupName As String) As Integer
        For i = 0 To PayGroup.Groups.Count - 1
            If PayGroup.Groups(i).Name = GroupName Then Return i
        Next
        Return -1
    End Function
#End Region 'Groups
#Region "UsesColumn"
    Public Function GroupUsesColumn(ByVal PayGroup As PayGroup, ByVal GroupIndex As Integer, ByVal ColumnIndex As Integer, Optional ByVal IgnoreUsedOnlyByRoles As Boolean = False) As Boolean
        ' Passing the -1 returned by a failed IndexOfGroup or IndexOfColumn falls through to
        ' False.
        If GroupIndex <> -1 AndAlso ColumnIndex <> -1 Then
            If GroupIndex <= PayGroup.Groups.Count - 1 Then
                Dim GroupName As String = PayGroup.Groups(GroupIndex).Name
                ' A manual column counts as used by every group that exists, before any settings
                ' are checked.
                If PayGroup.Columns(ColumnIndex).IsManual Then Return True
                Dim ColName As String
                ' A column on an alternate rate whose AltBaseRate names itself counts as used.
                ' Otherwise its own name is searched for in the settings below.
                If PayGroup.Columns(ColumnIndex).UseAltRate AndAlso PayGroup.Columns(ColumnIndex).AltBaseRate = PayGroup.Columns(ColumnIndex).Name Then
                    Return True
                Else
                    ColName = PayGroup.Columns(ColumnIndex).Name
                End If
                ' Group-level settings are checked first, and a match there ends the search.
                If GroupUsesColumnExceptForOnlyInRoleOrManual(PayGroup.Groups(GroupIndex), ColName) Then Return True
                With PayGroup.Groups(GroupIndex)
                    ' With IgnoreUsedOnlyByRoles set, role rules are skipped, so only group
                    ' settings and accruals count.
                    If Not IgnoreUsedOnlyByRoles Then
                        For i = 0 To PayGroup.Roles.Count - 1
                            With PayGroup.Roles(i)
                                If .ApplicGroups.Contains(GroupName) Then
                                    ' Only the role options listed here have their rules searched;
                                    ' roles with any other option never make the column used. For
                                    ' example, a USE_RULES role that applies to the group and has
                                    ' a rule with Col equal to ColName returns True.
                                    Select Case .RoleOpt
                                        Case RoleOption.USE_RULES, _
                                             RoleOption.PROCESS_NORMALLY, _
                                             RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY, _
                                             RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY, _
                                             RoleOption.USE_RULES_AND_ACCOUNT_FOR_PENALTIES, _
                                             RoleOption.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE, _
                                             RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY, _
                                             RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY, _
                                             RoleOption.MARK_AS_OT_AND_USE_RULES
                                            ' PHRules and OTPHRules count only when their flags
                                            ' are on, while Rules and OTRules are always searched.
                                            If .UsePHRules Then
                                                If RulesCoverColumn(.PHRules, ColName) Then Return True
                                            End If
                                            If RulesCoverColumn(.Rules, ColName) Then Return True
                                            If .UseOTPHRules Then
                                                If RulesCoverColumn(.OTPHRules, ColName) Then Return True
                                            End If
                                            If RulesCoverColumn(.OTRules, ColName) Then Return True
                                    End Select
                                End If
                            End With
                        Next
                    End If
                    ' Accrual time-sheet columns are checked even when role rules are ignored.
                    For a = 0 To .Accruals.Count - 1
                        If .Accruals(a).AddTSCol = ColName Then Return True
                    Next
                End With
                Return False
            Else
                Return False
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Overtime allocation columns for standard days, Sunday, Saturday and public holidays are
    ''' checked only when OT.Use is set. Each ColAftCritTime counts only when that day's UseCritTime
    ''' is on, and advanced rules count only when Advanced.Use is set.
    ''' </summary>
    Public Function GroupUsesColumnExceptForOnlyInRoleOrManual(ByVal Group As Group, ByVal ColumnName As String) As Boolean
        With Group
            If .OT.Use Then
                If .OT.Alloc.Standard.UseCritTime Then
                    If .OT.Alloc.Standard.ColAftCritTime = ColumnName Then Return True
                End If
                If .OT.Alloc.Standard.Col = ColumnName Then Return True
                If .OT.Alloc.Standard.ColAftMins = ColumnName Then Return True
                If .OT.Alloc.Sun.Col = ColumnName Then Return True
                If .OT.Alloc.Sun.ColAftMins = ColumnName Then Return True
                If .OT.Alloc.Sun.UseCritTime Then
                    If .OT.Alloc.Sun.ColAftCritTime = ColumnName Then Return True
                End If
                If .OT.Alloc.Sat.Col = ColumnName Then Return True
                If .OT.Alloc.Sat.ColAftMins = ColumnName Then Return True
                If .OT.Alloc.Sat.UseCritTime Then
                    If .OT.Alloc.Sat.ColAftCritTime = ColumnName Then Return True
                End If
                If .OT.Alloc.PH.Col = ColumnName Then Return True
                If .OT.Alloc.PH.ColAftMins = ColumnName Then Return True
                If .OT.Alloc.PH.UseCritTime Then
                    If .OT.Alloc.PH.ColAftCritTime = ColumnName Then Return True
                End If
                If .OT.Advanced.Use Then
                    If .OT.Advanced.UsePHRules Then
                        If RulesCoverColumn(.OT.Advanced.PHRules, ColumnName) Then Return True
                    End If
                    If RulesCoverColumn(.OT.Advanced.Rules, ColumnName) Then Return True
                End If
            End If
            ' The group's own rules are checked whether or not overtime is in use.
            If .UsePHRules Then
                If RulesCoverColumn(.PHRules, ColumnName) Then Return True
            End If
            If RulesCoverColumn(.Rules, ColumnName) Then Return True
            ' A calculation that writes to the column also counts as a use.
            For c = 0 To .Calc.Count - 1
                If .Calc(c).Col = ColumnName Then Return True
            Next
        End With

        Return False
    End Function
    ''' <summary>
    ''' Returns True if any rule's Col, or any Col among that rule's exceptions, equals ColName. A
    ''' Nothing exception list is skipped, but Rules itself must not be Nothing, because reading
    ''' Count on it would throw.
    ''' </summary>
    Private Function RulesCoverColumn(ByVal Rules As List(Of Rule), ByVal ColName As String) As Boolean
        For r = 0 To Rules.Count - 1
            If Rules(r).Col = ColName Then Return True
            If Rules(r).Excep IsNot Nothing Then
                For e = 0 To Rules(r).Excep.Count - 1
                    If Rules(r).Excep(e).Col = ColName Then Return True
                Next
            End If
        Next
        Return False
    End Function

#End Region 'UsesColumn
#End Region 'PayGroup
End Module
End Namespace
