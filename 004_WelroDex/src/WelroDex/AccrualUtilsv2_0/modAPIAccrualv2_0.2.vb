Option Strict Off
Option Explicit On

Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0


    ''' <summary>
    ''' Returns clAccruals with one entry per staff member, each balance set as at the end of the last timesheet processed for accruals
    ''' </summary>
    ''' <param name="SiteAccruals"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertToclAccrualsForPrinting(ByVal SiteAccruals As ObsaTo.Core.SiteAccrualBalances, ByVal groups As clGroups.clPayGroup, ByVal staffList As ObsaTo.Core.StaffList, ByVal EndDateOfLastTSProcessedForAccruals As DateTime) As clAccruals
        Dim rtn As New clAccruals
        ' With no balances, the result has no entries and EndDateOfLastTSProcessed is not set.
        If SiteAccruals Is Nothing Then Return rtn
        rtn.EndDateOfLastTSProcessed = EndDateOfLastTSProcessedForAccruals
        ' One entry is made per balance item, in source order. Repeated staff ids are not merged.
        For FOR_EACH_SITE As Integer = 0 To SiteAccruals.Items.Count - 1
            Dim clEntry As New clAccruals.clEntry
            Dim lStaffId As Long = SiteAccruals.Items(FOR_EACH_SITE).StaffId
            ' The staff code is the id as text, for example 42 becomes "42".
            clEntry.StaffCode = CStr(lStaffId)
            Dim iStaffIndex As Integer = IndexOfStaff(staffList, CStr(lStaffId), True)
            Dim lGroupIndex As Integer = -1
            ' If the staff member is missing from staffList, or their pay group is not found,
            ' lGroupIndex stays -1. The adjustment then gets neither IsDay nor IsWeek set here.
            If iStaffIndex <> -1 Then lGroupIndex = groups.IndexOfGroup(staffList.Items(iStaffIndex).PayGroup)
            For FOR_EACH_ACCRUAL As Integer = 0 To SiteAccruals.Items(FOR_EACH_SITE).Accruals.Count - 1
                With SiteAccruals.Items(FOR_EACH_SITE).Accruals(FOR_EACH_ACCRUAL)
                    Dim clAccrual As New clAccruals.clAccrual
                    clAccrual.Name = .Name
                    Dim adjust As New clAccruals.clAdjust
                    adjust.Type = enmAdjustType.SET_TO_VALUE
                    adjust.Minutes = .Balance
                    ' Effective is the last second of the end date, so a 14:30 timestamp on any
                    ' day becomes 23:59:59 that same day. The balance then applies to the whole
                    ' final day of the timesheet.
                    adjust.Effective = EndDateOfLastTSProcessedForAccruals.Date.AddDays(1).AddSeconds(-1)
                    If lGroupIndex <> -1 Then
                        'New 22/10/2014
                        Dim grp As clGroups.clGroup = groups.Groups(lGroupIndex)
                        For BASIS_FOR_ACCRUAL As Integer = 0 To grp.Accruals.Count - 1
                            Dim groupAccrual As clGroups.clAccrual = grp.Accruals(BASIS_FOR_ACCRUAL)
                            ' Accruals are matched to the group by exact name. Only the first
                            ' match is used, because the loop exits after it.
                            If groupAccrual.Name = .Name Then
                                Select Case groupAccrual.Basis
                                    ' Fixed and variable days-per-year bases both mark the balance
                                    ' as days. Any basis not listed here leaves both flags unset.
                                    Case enmAccrualBasis.nz_accrue_fixed_days_per_year_worked, enmAccrualBasis.nz_accrue_variable_days_per_year_worked
                                        adjust.IsDay = True
                                    Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                                        adjust.IsWeek = True
                                End Select
                                Exit For
                            End If
                        Next
                    End If
                    clAccrual.Adjustments.Add(adjust)
                    clEntry.Accruals.Add(clAccrual)
                End With
            Next
            ' The entry is added even when the staff member has no accruals.
            rtn.Entries.Add(clEntry)
        Next
        Return rtn
    End Function


    Public Function ConvertToclAccrualsclAccrualListForPrinting(ByVal accruals As ObsaTo.Core.AccrualsListItem) As List(Of clAccruals.clAccrual)
        Dim rtn As New List(Of clAccruals.clAccrual)
        For FOR_EACH_ACCRUAL As Integer = 0 To accruals.Items.Count - 1
            Dim AccrualName As String = accruals.Items.Keys(FOR_EACH_ACCRUAL)
            Dim AccrualItem As List(Of ObsaTo.Core.AccrualAdjustment) = accruals.Items(AccrualName)
            Dim clAccrual As New clAccruals.clAccrual
            clAccrual.Name = AccrualName
            For FOR_EACH_ADJUST As Integer = 0 To AccrualItem.Count - 1
                Dim AccrualAdjust As ObsaTo.Core.AccrualAdjustment = AccrualItem.Item(FOR_EACH_ADJUST)
                Dim clAdjust As New clAccruals.clAdjust
                clAdjust.Comment = AccrualAdjust.Comment
                clAdjust.Effective = AccrualAdjust.Effective
                clAdjust.FromTimesheet = AccrualAdjust.TSEndDate.Set
                ' The end date is copied even when TSEndDate.Set is False, so check FromTimesheet
                ' before using it.
                clAdjust.TimesheetEndDate = AccrualAdjust.TSEndDate.Value
                clAdjust.IsDay = AccrualAdjust.IsDay
                clAdjust.IsWeek = AccrualAdjust.IsWeek
                If AccrualAdjust.IsSetTo Then
                    ' A set-to value keeps its sign, because it replaces the balance rather than
                    ' moving it.
                    clAdjust.Minutes = AccrualAdjust.Minutes
                    clAdjust.Type = enmAdjustType.SET_TO_VALUE
                Else
                    ' Non-set adjustments keep their magnitude, and the sign chooses the type. For
                    ' example, -90 becomes SUBTRACT_VALUE 90, and 0 becomes ADD_VALUE 0.
                    clAdjust.Minutes = Math.Abs(AccrualAdjust.Minutes)
                    If AccrualAdjust.Minutes < 0 Then
                        clAdjust.Type = enmAdjustType.SUBTRACT_VALUE
                    Else
                        clAdjust.Type = enmAdjustType.ADD_VALUE
                    End If
                End If
                clAccrual.Adjustments.Add(clAdjust)
                AccrualAdjust = Nothing
            Next
            rtn.Add(clAccrual)
            AccrualItem = Nothing
        Next
        Return rtn
    End Function

    ''' <summary>
    ''' Removes all empty staff/accruals. Relies on integrity of object (should be safe but can also be called manually)
    ''' would only need to be called manually if user has intentionally set items in CLX but left with no adjustments (kind of equivalent of empty accrual delete??)
    ''' </summary>
    ''' <param name="accrualItem"></param>
    ''' <remarks></remarks>
    Private Sub RemoveUngroupedAccruals(ByRef accrualItem As ObsaTo.Core.AccrualsListItem, ByVal staff As clStaff, ByVal payGroup As clGroups.clPayGroup)
        With accrualItem
            ' When no pay group is found for the staff member, the accrual list is left unchanged.
            Dim AccrualList As clGroups.clGroup = _comodMain.GetPayGroup(staff, CStr(.StaffId), payGroup)
            If AccrualList IsNot Nothing Then
                ' The loop walks backwards so that removing a key does not shift the keys still to
                ' be visited.
                For x = .Items.Count - 1 To 0 Step -1
                    Dim accrualName As String = .Items.Keys(x)
                    'if there is no accrual for the person:passcode, remove it as well.
                    If AccrualList.IndexOfAccrual(accrualName) = -1 AndAlso .Items(accrualName).Count = 0 Then .Items.Remove(accrualName)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes all empty staff/accruals. Relies on integrity of object (should be safe but can also be called manually)
    ''' would only need to be called manually if user has intentionally set items in CLX but left with no adjustments (kind of equivalent of empty accrual delete??)
    ''' </summary>
    ''' <param name="accrualItem"></param>
    ''' <remarks></remarks>
    Private Sub RemoveAccrualsNotInGroup(ByRef accrualItem As ObsaTo.Core.AccrualsListItem, ByVal staff As ObsaTo.Core.StaffList, ByVal payGroup As clGroups.clPayGroup)
        With accrualItem
            Dim AccrualList As clGroups.clGroup = _comodMain.GetPayGroup(staff, CStr(.StaffId), payGroup)
            If AccrualList IsNot Nothing Then
                ' The loop walks backwards so that removing a key does not shift the keys still to
                ' be visited.
                For x = .Items.Count - 1 To 0 Step -1
                    Dim accrualName As String = .Items.Keys(x)
                    'if there is no accrual for the person:passcode, remove it as well.
                    If AccrualList.IndexOfAccrual(accrualName) = -1 AndAlso .Items(accrualName).Count = 0 Then .Items.Remove(accrualName)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes all empty staff/accruals. Relies on integrity of object (should be safe but can also be called manually)
    ''' would only need to be called manually if user has intentionally set items in CLX but left with no adjustments (kind of equivalent of empty accrual delete??)
    ''' </summary>
    ''' <param name="accrualItem"></param>
    ''' <remarks></remarks>
    Private Sub RemoveAccrualsNotInStateGroup(ByRef accrualItem As ObsaTo.Core.AccrualsListItem, ByVal staff As ObsaTo.Core.StaffListWithStates, ByVal payGroup As clGroups.clPayGroup)
        With accrualItem
            Dim groupAccrual As clGroups.clGroup = _comodMain.GetPayGroup(staff, CStr(.StaffId), payGroup)
            If groupAccrual IsNot Nothing Then
                ' The loop walks backwards so that removing a key does not shift the keys still to
                ' be visited.
                For intAccrual = .Items.Count - 1 To 0 Step -1
                    Dim accrualName As String = .Items.Keys(intAccrual)
                    'if there is no accrual for the person:passcode, remove it as well.
                    If groupAccrual.IndexOfAccrual(accrualName) = -1 AndAlso .Items(accrualName).Count = 0 Then .Items.Remove(accrualName)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes all empty staff/accruals. Relies on integrity of object (should be safe but can also be called manually)
    ''' would only need to be called manually if user has intentionally set items in CLX but left with no adjustments (kind of equivalent of empty accrual delete??)
    ''' </summary>
    ''' <param name="accrualItem"></param>
    ''' <remarks></remarks>
    Private Sub RemoveUnmatchedAccruals(ByRef accrualItem As ObsaTo.Core.AccrualsListItem, ByVal staff As ObsaTo.Core.StaffList, ByVal payGroup As ObsaTo.Core.PayGroup)
        With accrualItem
            Dim groupAccrual As ObsaTo.Core.Group = _comodMain.GetPayGroup(staff, CStr(.StaffId), payGroup)
            If groupAccrual IsNot Nothing Then
                ' The loop walks backwards so that removing a key does not shift the keys still to
                ' be visited.
                For intAccrual = .Items.Count - 1 To 0 Step -1
                    Dim accrualName As String = .Items.Keys(intAccrual)
                    'if there is no accrual for the person:passcode, remove it as well.
                    If PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfAccrual(groupAccrual, accrualName) = -1 AndAlso .Items(accrualName).Count = 0 Then .Items.Remove(accrualName)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes all empty staff/accruals. Relies on integrity of object (should be safe but can also be called manually)
    ''' would only need to be called manually if user has intentionally set items in CLX but left with no adjustments (kind of equivalent of empty accrual delete??)
    ''' </summary>
    ''' <param name="accrualItem"></param>
    ''' <remarks></remarks>
    Private Sub RemoveMissingAccruals(ByRef accrualItem As ObsaTo.Core.AccrualsListItem, ByVal staff As ObsaTo.Core.StaffListWithStates, ByVal payGroup As ObsaTo.Core.PayGroup)
        With accrualItem
            Dim groupAccrual As ObsaTo.Core.Group = _comodMain.GetPayGroup(staff, CStr(.StaffId), payGroup)
            If groupAccrual IsNot Nothing Then
                ' The loop walks backwards so that removing a key does not shift the keys still to
                ' be visited.
                For intAccrual = .Items.Count - 1 To 0 Step -1
                    Dim accrualName As String = .Items.Keys(intAccrual)
                    'if there is no accrual for the person:passcode, remove it as well.
                    If PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfAccrual(groupAccrual, accrualName) = -1 AndAlso .Items(accrualName).Count = 0 Then .Items.Remove(accrualName)
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' This is a linear search. It returns the first item with a matching StaffId, or -1 when there
    ''' is none.
    ''' </summary>
    Public Function IndexOf(ByVal AccrualBalances As ObsaTo.Core.SiteAccrualBalances, ByVal StaffId As Long) As Integer
        For x = 0 To AccrualBalances.Items.Count - 1
            If AccrualBalances.Items(x).StaffId = StaffId Then
                Return x
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' This is a linear search. It returns the first item with a matching StaffId, or -1 when there
    ''' is none.
    ''' </summary>
    Public Function IndexOf(ByVal Accruals As ObsaTo.Core.AccrualsList, ByVal StaffId As Long) As Integer
        For x = 0 To Accruals.Items.Count - 1
            If Accruals.Items(x).StaffId = StaffId Then
                Return x
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Assumes you want to add a single day, hour, or a week sometimes - not setup for lists support [although it is easy to add]
    ''' </summary>
    ''' <param name="toAccruals"></param>
    ''' <param name="staffId"></param>
    ''' <param name="accrualName"></param>
    ''' <param name="isSetTo"></param>
    ''' <param name="minutes"></param>
    ''' <param name="effective"></param>
    ''' <param name="comment"></param>
    ''' <param name="fromTimesheet"></param>
    ''' <param name="timesheetEndDate"></param>
    ''' <param name="isDay"></param>
    ''' <param name="isWeek"></param>
    ''' <remarks></remarks>
    Public Sub AddAdjustment(ByRef toAccruals As ObsaTo.Core.AccrualsList, ByVal staffId As Long, ByVal accrualName As String, ByVal isSetTo As Boolean, ByVal minutes As Single, ByVal effective As DateTime, ByVal comment As String, ByVal fromTimesheet As Boolean, ByVal timesheetEndDate As DateTime, ByVal isDay As Boolean, ByVal isWeek As Boolean)
        Dim index As Integer = IndexOf(toAccruals, staffId)
        ' A staff member with no item yet gets a new one appended. The new item is at the last
        ' index, which becomes the target.
        If index = -1 Then
            Dim accrualListItem As New ObsaTo.Core.AccrualsListItem
            accrualListItem.StaffId = staffId
            toAccruals.Items.Add(accrualListItem)
            index = toAccruals.Items.Count - 1
        End If
        ' The adjustment goes into the list held under accrualName for this staff member. Earlier
        ' adjustments in that list are kept, and the new one goes after them.
        Dim accrualAdjusts As List(Of ObsaTo.Core.AccrualAdjustment) = toAccruals.Items(index).Items(accrualName)
        Dim adjustment As New ObsaTo.Core.AccrualAdjustment
        adjustment.Comment = comment
        adjustment.Effective = effective
        adjustment.Minutes = minutes
        adjustment.IsSetTo = isSetTo
        adjustment.IsDay = isDay
        adjustment.IsWeek = isWeek
        adjustment.TSEndDate.Set = fromTimesheet
        ' timesheetEndDate is only stored when fromTimesheet is True. Otherwise it is ignored.
        If Not fromTimesheet Then
        Else
            adjustment.TSEndDate.Value = timesheetEndDate
        End If
        accrualAdjusts.Add(adjustment)
    End Sub

    ''' <summary>
    ''' Assumes you want to add a single day, hour, or a week sometimes - not setup for lists support [although it is easy to add]
    ''' </summary>
    ''' <param name="toAccruals"></param>
    ''' <param name="staffId"></param>
    ''' <param name="accrualName"></param>
    ''' <param name="isSetTo"></param>
    ''' <param name="minutes"></param>
    ''' <param name="effective"></param>
    ''' <param name="comment"></param>
    ''' <param name="fromTimesheet"></param>
    ''' <param name="timesheetEndDate"></param>
    ''' <param name="isDay"></param>
    ''' <param name="isWeek"></param>
    ''' <remarks></remarks>
    Public Sub AddAdjustment(ByRef toAccruals As SortedList(Of String, ObsaTo.Core.AccrualsListItem), ByVal staffId As Long, ByVal accrualName As String, ByVal isSetTo As Boolean, ByVal minutes As Single, ByVal effective As DateTime, ByVal comment As String, ByVal fromTimesheet As Boolean, ByVal timesheetEndDate As DateTime, ByVal isDay As Boolean, ByVal isWeek As Boolean)
        Dim AccrualListItem As ObsaTo.Core.AccrualsListItem
        ' Items are keyed by the id as text. Because a SortedList of strings orders its keys as
        ' text, "100" sorts before "42".
        If Not toAccruals.ContainsKey(CStr(staffId)) Then
            AccrualListItem = New ObsaTo.Core.AccrualsListItem
            AccrualListItem.StaffId = staffId
            toAccruals.Add(CStr(staffId), AccrualListItem)
        End If
        ' After the check above, the key is always present, so this lookup finds either the
        ' existing item or the one just added.
        Dim accrualAdjusts As List(Of ObsaTo.Core.AccrualAdjustment) = toAccruals(CStr(staffId)).Items(accrualName)
        Dim adjustment As New ObsaTo.Core.AccrualAdjustment
        adjustment.Comment = comment
        adjustment.Effective = effective
        adjustment.Minutes = minutes
        adjustment.IsSetTo = isSetTo
        adjustment.IsDay = isDay
        adjustment.IsWeek = isWeek
        adjustment.TSEndDate.Set = fromTimesheet
        ' timesheetEndDate is only stored when fromTimesheet is True. Otherwise it is ignored.
        If fromTimesheet Then
            adjustment.TSEndDate.Value = timesheetEndDate
        End If
        accrualAdjusts.Add(adjustment)
    End Sub

End Module
End Namespace
