' Wraps calls on an accrual API object as functions that read their inputs from a parameter object
' _P and return a new result object, and converts API accrual data into clAccruals for printing.
' Each wrapper creates an empty result, hands that result's fields to the call to be filled, and
' stores the call's return value in IncludeRoleMinutes or IsActive. The write, reverse, replace
' and set calls first fetch an audit description from _comodMain. Both printing conversions build
' one clEntry per staff member and one clAccrual per accrual name: the first copies a full
' adjustment history, and the second turns each current balance into a single set-to adjustment.
' Small Friend helpers forward to other modules or cast loosely typed values.
Imports ObsaTo
Imports ObsaTo.Core
Imports ObsaTo.Endpoints
Imports System.ServiceModel

Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0

#Region "API Call Wrappers"

#Region "write accrual entries from timesheet"
    ''' <summary>
    ''' Sends the accruals in _P.Accruals for _P.StaffCode with _P.AfterDate. Because the result
    ''' starts empty, only IncludeRoleMinutes and whatever the call puts in SiteCode carry
    ''' information back.
    ''' </summary>
    Private Function WriteAccrualEntries(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualCallResult) As AccrualCallResult
        Dim result As New AccrualCallResult
        ' The audit description is fetched at call time, so each call carries the description that
        ' is current at that moment.
        result.IncludeRoleMinutes = _P.Api.WriteAccrualEntriesFromTimesheet(_comodMain.GetAuditDescription(), _P.StaffCode, _P.AfterDate, _P.Accruals, result.SiteCode)
        Return result
    End Function
#End Region

#Region "get accrual balances at end date of last ts processed"
    ''' <summary>
    ''' Only StaffCode is read from _P. SiteBalances, AfterDate and SiteCode are the new result's
    ''' own fields, handed to the call to receive its outputs, so AfterDate comes back from the API
    ''' here instead of going in.
    ''' </summary>
    Private Function LoadBalancesAtEndDate(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualCallResult) As AccrualCallResult
        Dim result As New AccrualCallResult
        result.IncludeRoleMinutes = _P.Api.GetAccrualBalancesAtEndDateOfLastTSProcessed(_P.StaffCode, _
                                                                                        result.SiteBalances, _
                                                                                        result.AfterDate, _
                                                                                        result.SiteCode)
        Return result
    End Function
#End Region

#Region "get accrual balances at end date of last ts processed AND staff and garvidex settings"
    ''' <summary>
    ''' Works like LoadBalancesAtEndDate, but the call also fills StaffList and GarviDexSettings on
    ''' the result. The caller gets balances, staff and settings from one call.
    ''' </summary>
    Private Function LoadBalancesAndSettingsAtEndDate(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualCallResult) As AccrualCallResult
        Dim result As New AccrualCallResult
        result.IncludeRoleMinutes = _P.Api.GetAccrualBalancesAtEndDateOfLastTSProcessedAndStaffAndGarviDexSettings(_P.StaffCode, _
                                                                                                                    result.SiteBalances, _
                                                                                                                    result.AfterDate, _
                                                                                                                    result.StaffList, _
                                                                                                                    result.GarviDexSettings, _
                                                                                                                    result.SiteCode)
        Return result
    End Function
#End Region

#Region "reverse accrual entries from timesheet"
    ''' <summary>
    ''' Mirrors WriteAccrualEntries without an accrual list: only the staff code and _P.AfterDate
    ''' identify what is reversed.
    ''' </summary>
    Private Function ReverseAccrualEntries(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualCallResult) As AccrualCallResult
        Dim result As New AccrualCallResult
        result.IncludeRoleMinutes = _P.Api.ReverseAccrualEntriesFromTimesheet(_comodMain.GetAuditDescription(), _P.StaffCode, _P.AfterDate, result.SiteCode)
        Return result
    End Function
#End Region

#Region "get accrual balances at date"
    Private Function LoadBalancesAtDate(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualCallResult) As AccrualCallResult
        Dim result As New AccrualCallResult
        ' Unlike LoadBalancesAtEndDate, AfterDate is an input taken from _P here, and the balances
        ' land in result.SiteBalances.
        result.IncludeRoleMinutes = _P.Api.GetAccrualBalancesAtDate(_P.StaffCode, _P.AfterDate, result.SiteBalances, result.SiteCode)
        Return result
    End Function
#End Region

#Region "get accrual balances at date for item"
    Private Function LoadBalancesAtDateFiltered(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualCallResult) As AccrualCallResult
        Dim result As New AccrualCallResult
        ' Uses the GetAccrualBalancesAtDate overload that also takes _P.ItemId. Its balances go to
        ' result.StaffBalances instead of SiteBalances, so callers must read the field that
        ' matches the wrapper they used.
        result.IncludeRoleMinutes = _P.Api.GetAccrualBalancesAtDate(_P.StaffCode, _P.ItemId, _P.AfterDate, result.StaffBalances, result.SiteCode)
        Return result
    End Function
#End Region

#Region "get accruals to update for staff member"
    Private Function LoadStaffAccruals(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualListResult) As AccrualListResult
        Dim result As New AccrualListResult
        ' _P.IsRefreshed picks the API call. When it is False, the update call fills both
        ' CurrentItem and PreviousItem. When it is True, the display call fills only PreviousItem
        ' and leaves CurrentItem at the value a new AccrualListResult starts with.
        If Not _P.IsRefreshed Then
            result.IsActive = _P.Api.GetAccrualsToUpdateForStaffMember(_P.PayGroupName, _P.Id, result.CurrentItem, result.PreviousItem, result.SiteName)
        Else
            result.IsActive = _P.Api.GetAccrualsForDisplayForStaffMember(_P.PayGroupName, _P.Id, result.PreviousItem, result.SiteName)
        End If
        Return result
    End Function
#End Region

#Region "replace accruals for staff member"
    Private Function ReplaceStaffAccruals(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualListResult) As AccrualListResult
        Dim result As New AccrualListResult
        ' Sends _P.PreviousItem together with _P.LocalCopy under the pay group name. Only SiteName
        ' is passed from the result for the call to fill.
        result.IsActive = _P.Api.ReplaceAccrualsForStaffMember(_comodMain.GetAuditDescription(), _P.PayGroupName, _P.PreviousItem, _P.LocalCopy, result.SiteName)
        Return result
    End Function
#End Region

#Region "set accrual balances"
    Private Function SetBalances(CallerFunc As _comodLockForm.delUpdatePercentage, _P As AccrualListResult) As AccrualListResult
        Dim result As New AccrualListResult
        ' The inputs are the pay group, _P.StartDate and _P.SiteBalances. The call fills
        ' result.StaffCodes and result.SiteName, and its return value goes to IsActive.
        result.IsActive = _P.Api.SetAccrualBalances(_comodMain.GetAuditDescription(), _P.PayGroupName, _P.StartDate, _P.SiteBalances, result.StaffCodes, result.SiteName)
        Return result
    End Function
#End Region

#End Region

#Region "ConvertToclAccrualsForPrinting"

    ''' <summary>
    ''' Copies each staff member's full adjustment history into the printing model, keeping the
    ''' timesheet origin, effective time, unit flags and comment of every adjustment.
    ''' </summary>
    Public Function ConvertToclAccrualsForPrinting(ByVal Accruals As AccrualsList, ByVal EndDateOfLastTSProcessedForAccruals As OptionalDate) As clAccruals
        Dim result As New clAccruals
        ' An unset OptionalDate leaves the printed end date as Nothing instead of a real date.
        If EndDateOfLastTSProcessedForAccruals.Set Then
            result.EndDateOfLastTSProcessed = EndDateOfLastTSProcessedForAccruals.Value
        Else
            result.EndDateOfLastTSProcessed = Nothing
        End If
        For staff As Integer = 0 To Accruals.Items.Count - 1
            Dim entry As New clAccruals.clEntry
            entry.StaffCode = CStr(Accruals.Items(staff).StaffId)
            For acc As Integer = 0 To Accruals.Items(staff).Items.Count - 1
                ' Accrual names are read by position through Keys and then used to look up their
                ' adjustment list, so each name of that staff member is visited once.
                Dim name As String = Accruals.Items(staff).Items.Keys(acc)
                Dim adjustmentsList As List(Of AccrualAdjustment) = Accruals.Items(staff).Items(name)
                Dim accrual As New clAccruals.clAccrual
                accrual.Name = name
                For Each adjust As AccrualAdjustment In adjustmentsList
                    Dim adjustment As New clAccruals.clAdjust
                    ' FromTimesheet follows whether the adjustment carries a timesheet end date.
                    ' The date itself is copied only when it is set.
                    adjustment.FromTimesheet = adjust.TSEndDate.Set
                    If adjust.TSEndDate.Set Then adjustment.TimesheetEndDate = adjust.TSEndDate.Value
                    adjustment.Effective = adjust.Effective
                    adjustment.IsDay = adjust.IsDay
                    adjustment.IsWeek = adjust.IsWeek
                    ' Set-to values keep their stored sign, while relative changes are split into
                    ' size and direction. For example, Minutes -90 becomes 90 with SUBTRACT_VALUE,
                    ' +30 stays 30 with ADD_VALUE, and 0 counts as ADD_VALUE.
                    If adjust.IsSetTo Then
                        adjustment.Minutes = adjust.Minutes
                        adjustment.Type = enmAdjustType.SET_TO_VALUE
                    Else
                        adjustment.Minutes = Math.Abs(adjust.Minutes)
                        If adjust.Minutes < 0 Then
                            adjustment.Type = enmAdjustType.SUBTRACT_VALUE
                        Else
                            adjustment.Type = enmAdjustType.ADD_VALUE
                        End If
                    End If
                    adjustment.Comment = adjust.Comment
                    accrual.Adjustments.Add(adjustment)
                Next
                entry.Accruals.Add(accrual)
            Next
            result.Entries.Add(entry)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds printable data from current balances instead of history. Each balance becomes one
    ''' SET_TO_VALUE adjustment, and its day or week flag comes from the accrual's basis in the
    ''' staff member's pay group.
    ''' </summary>
    Public Function ConvertToclAccrualsForPrinting(ByVal SiteAccruals As SiteAccrualBalances, ByVal groups As PayGroup, ByVal staffList As StaffList, ByVal EndDateOfLastTSProcessedForAccruals As Date) As clAccruals
        Dim result As New clAccruals
        ' A Nothing balance set returns an empty clAccruals whose end date was never assigned.
        If SiteAccruals Is Nothing Then Return result
        result.EndDateOfLastTSProcessed = EndDateOfLastTSProcessedForAccruals
        For siteIndex As Integer = 0 To SiteAccruals.Items.Count - 1
            Dim staff As AccrualBalanceList = SiteAccruals.Items(siteIndex)
            ' add a new item to result.Entries for this staffmember
            Dim entry As New clAccruals.clEntry
            Dim staffId As Long = staff.StaffId
            entry.StaffCode = CStr(staffId)
            ' now we have a staff member, we need the payGroup index, so we have access to accrual settings
            Dim staffIndexForStaffList As Integer = IndexOfStaff(staffList, CStr(staffId), True)
            ' payGroupIndex stays -1 when the staff member is absent from staffList. This skips
            ' the basis lookup below, so the adjustment keeps its default day and week flags.
            Dim payGroupIndex As Integer = -1
            If staffIndexForStaffList <> -1 Then 'we know the staffmember may be missing.
                payGroupIndex = WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfGroup(groups, staffList.Items(staffIndexForStaffList).PayGroup)
            End If
            For accIndex As Integer = 0 To staff.Accruals.Count - 1
                Dim aBalance As AccrualBalance = staff.Accruals(accIndex)
                Dim accrual As New clAccruals.clAccrual
                accrual.Name = aBalance.Name

                Dim adjust As New clAccruals.clAdjust
                adjust.Type = enmAdjustType.SET_TO_VALUE
                ' The balance is narrowed to Single to fit the printing model's Minutes field.
                adjust.Minutes = CSng(aBalance.Balance)
                ' effective at the last second of the end date
                adjust.Effective = EndDateOfLastTSProcessedForAccruals.Date.AddDays(1).AddSeconds(-1)

                If payGroupIndex <> -1 Then
                    ' The accrual is matched to its group setting by name. A balance with no
                    ' matching setting in the group is still printed, only without unit flags.
                    Dim accrualBasisIndex As Integer = IndexOfGroupAccrual(groups.Groups(payGroupIndex), aBalance.Name)
                    If accrualBasisIndex <> -1 Then
                        Dim basis As AccrualBasis = groups.Groups(payGroupIndex).Accruals(accrualBasisIndex).Basis
                        ' Both day-based bases set IsDay and the fixed-weeks basis sets IsWeek.
                        ' Any other basis leaves both flags at their defaults.
                        Select Case basis
                            Case AccrualBasis.nz_accrue_fixed_days_per_year_worked, AccrualBasis.nz_accrue_by_days_per_annum
                                adjust.IsDay = True
                            Case AccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                adjust.IsWeek = True
                        End Select
                    End If
                End If

                accrual.Adjustments.Add(adjust)
                entry.Accruals.Add(accrual)
            Next
            result.Entries.Add(entry)
        Next
        Return result
    End Function

#End Region


    ''' <summary>
    ''' Forwards both arguments unchanged to RosterPrintHelper.FindGroupIndex and returns its index.
    ''' </summary>
    Friend Function FindGroupIndex(ByVal a As Object, ByVal b As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindGroupIndex(a, b)
    End Function

    ''' <summary>
    ''' Parsing is delegated to frmSMSSend.ParseLong, so blank or non-numeric text gets whatever
    ''' handling that method gives it.
    ''' </summary>
    Friend Function ParseLong(ByVal text As Object) As Long
        Return Global.WelroDex.frmSMSSend.ParseLong(text)
    End Function

    ''' <summary>
    ''' DirectCast requires a StaffListItemWithState: any other type throws InvalidCastException,
    ''' and Nothing fails when OldStaffCode is read.
    ''' </summary>
    Friend Function GetStaffCode(ByVal target As Object) As Object
        Return DirectCast(target, StaffListItemWithState).OldStaffCode
    End Function

    ''' <summary>
    ''' Both list helpers treat target as an APIUnorderedUniqueList(Of String). Paired with
    ''' GetListItem, the count lets a caller walk the list with indices 0 to Count - 1.
    ''' </summary>
    Friend Function GetListCount(ByVal target As Object) As Integer
        Return DirectCast(target, APIUnorderedUniqueList(Of String)).Count
    End Function

    Friend Function GetListItem(ByVal target As Object, ByVal index As Integer) As Object
        Return DirectCast(target, APIUnorderedUniqueList(Of String))(index)
    End Function

    ''' <summary>
    ''' Returns the number of API accrual entries in the submitted list as it stands.
    ''' </summary>
    Friend Function GetAdjustmentCount(ByVal target As List(Of clSubmitted.clAPIAccrual)) As Integer
        Return target.Count
    End Function

    ''' <summary>
    ''' Passes includeRolesInOT straight through to clDay.RoleMinutes and adds no rule of its own.
    ''' </summary>
    Friend Function GetRoleMinutes(ByVal target As clSubmitted.clDay, ByVal roleName As String, ByVal includeRolesInOT As Boolean) As Integer
        Return target.RoleMinutes(roleName, includeRolesInOT)
    End Function

    ''' <summary>The unit word of the basis, which leads the comment of a role accrual.</summary>
    Friend Function GetBasisText(ByVal accrualBasis As ObsaTo.Core.AccrualBasis) As String
        Return GetDaysHoursWeeksText(accrualBasis)
    End Function
End Module
End Namespace
