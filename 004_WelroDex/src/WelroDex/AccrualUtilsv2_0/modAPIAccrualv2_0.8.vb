' Public wrappers that pack the caller's arguments into an AccrualCallResult or AccrualListResult
' and hand it, with a worker delegate, to _comodLockForm.DoProcess. Each wrapper then replaces its
' local object with the one DoProcess returns, so all results are read from that returned object.
' Success is judged by a flag on the result: IncludeRoleMinutes on call results and IsActive on
' list results. On failure, a text field of the result is copied into outError. A Nothing result
' yields False without touching any ByRef output.
Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0

    ''' <summary>
    ''' Reads the site balances, staff list, settings and the end date of the last processed
    ''' timesheet in one worker pass.
    ''' </summary>
    Public Function GetAccrualBalancesAtEndDateOfLastTSProcessedAndStaffAndGarviDexSettings(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByRef outBalances As ObsaTo.Core.SiteAccrualBalances, ByRef outEndDateOfLastTSProcessed As Date, ByRef outStaffList As ObsaTo.Core.StaffList, ByRef outGarviDexSettings As ObsaTo.Core.GarviDexSettings, ByRef outError As String) As Boolean

        Dim myP As New AccrualCallResult
        Dim RetVal As Boolean

        ' SiteName travels in the StaffCode field. AfterDate is left unset here and is read back
        ' afterwards as the end date.
        myP.StaffCode = SiteName
        myP.Api = BridaToAPIv2_0
        ' The returned object replaces myP and is the only one carrying the worker's results, so
        ' every output must be read after this assignment.
        myP = _comodLockForm.DoProcess(Nothing, AddressOf LoadBalancesAndSettingsAtEndDate, myP, "", "", False, True, False)

        If myP IsNot Nothing Then
            ' For AccrualCallResult-based calls, IncludeRoleMinutes serves as the success flag and
            ' SiteCode as the error text.
            If myP.IncludeRoleMinutes Then
                outBalances = myP.SiteBalances
                outStaffList = myP.StaffList
                outGarviDexSettings = myP.GarviDexSettings
                outEndDateOfLastTSProcessed = myP.AfterDate

                RetVal = True
            Else
                outError = myP.SiteCode

                RetVal = False
            End If
        Else
            ' outError and the other outputs keep whatever values the caller passed in.
            RetVal = False
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Reverses the accrual entries tied to the timesheet ending on TimesheetEndDate; only success
    ''' and error text come back.
    ''' </summary>
    Public Function ReverseEntriesFromTimesheet(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal TimesheetEndDate As Date, ByRef outError As String) As Boolean

        Dim myP As New AccrualCallResult
        Dim RetVal As Boolean

        myP.StaffCode = SiteName
        ' The timesheet end date is carried to the worker in AfterDate.
        myP.AfterDate = TimesheetEndDate
        myP.Api = BridaToAPIv2_0
        myP = _comodLockForm.DoProcess(Nothing, AddressOf ReverseAccrualEntries, myP, "", "", False, True, False)

        If myP IsNot Nothing Then
            If myP.IncludeRoleMinutes Then
                RetVal = True
            Else
                outError = myP.SiteCode

                RetVal = False
            End If
        Else
            RetVal = False
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Site-wide overload that returns balances at the end of AtEndOfDay, passed to the worker in
    ''' AfterDate.
    ''' </summary>
    Public Function GetAccrualBalances(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal AtEndOfDay As Date, ByRef outBalances As ObsaTo.Core.SiteAccrualBalances, ByRef outError As String) As Boolean

        Dim myP As New AccrualCallResult
        Dim RetVal As Boolean

        myP.StaffCode = SiteName
        myP.AfterDate = AtEndOfDay
        myP.Api = BridaToAPIv2_0
        myP = _comodLockForm.DoProcess(Nothing, AddressOf LoadBalancesAtDate, myP, "", "", False, True, False)

        If myP IsNot Nothing Then
            If myP.IncludeRoleMinutes Then
                outBalances = myP.SiteBalances

                RetVal = True
            Else
                outError = myP.SiteCode

                RetVal = False
            End If
        Else
            RetVal = False
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Per-staff overload: StaffId goes in ItemId, and the filtered worker fills StaffBalances
    ''' instead of SiteBalances.
    ''' </summary>
    Public Function GetAccrualBalances(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal StaffId As Long, ByVal AtEndOfDay As Date, ByRef outBalances As ObsaTo.Core.StaffAccrualBalances, ByRef outError As String) As Boolean

        Dim myP As New AccrualCallResult
        Dim RetVal As Boolean

        myP.StaffCode = SiteName
        myP.ItemId = StaffId
        myP.AfterDate = AtEndOfDay
        myP.Api = BridaToAPIv2_0
        myP = _comodLockForm.DoProcess(Nothing, AddressOf LoadBalancesAtDateFiltered, myP, "", "", False, True, False)

        If myP IsNot Nothing Then
            If myP.IncludeRoleMinutes Then
                outBalances = myP.StaffBalances

                RetVal = True
            Else
                outError = myP.SiteCode

                RetVal = False
            End If
        Else
            RetVal = False
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Loads a staff member's accruals as two items: the original in CurrentItem and the editable
    ''' one in PreviousItem.
    ''' </summary>
    Public Function ReadForStaffMember(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal StaffId As Long, ByVal ForDisplay As Boolean, ByVal stfUse As ObsaTo.Core.StaffList, ByVal payUse As ObsaTo.Core.PayGroup, ByRef outOrigAccruals As ObsaTo.Core.AccrualsListItem, ByRef outAccrualsToChange As ObsaTo.Core.AccrualsListItem, ByRef outError As String) As Boolean

        Dim myP As New AccrualListResult
        Dim RetVal As Boolean

        ' AccrualListResult reuses PayGroupName for the site name and IsRefreshed for the display
        ' flag.
        myP.PayGroupName = SiteName
        myP.Id = StaffId
        myP.IsRefreshed = ForDisplay
        myP.Api = BridaToAPIv2_0
        myP = _comodLockForm.DoProcess(Nothing, AddressOf LoadStaffAccruals, myP, "", "", False, True, False)

        If myP IsNot Nothing Then
            If myP.IsActive Then
                outOrigAccruals = myP.CurrentItem
                outAccrualsToChange = myP.PreviousItem
                ' Only the editable item is passed to RemoveUnmatchedAccruals along with stfUse
                ' and payUse; outOrigAccruals comes back as the worker left it.
                RemoveUnmatchedAccruals(outAccrualsToChange, stfUse, payUse)

                RetVal = True
            Else
                ' On list results, SiteName carries the error text.
                outError = myP.SiteName

                RetVal = False
            End If
        Else
            RetVal = False
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Same as the StaffList overload, except that it takes a StaffListWithStates and prunes the
    ''' editable item through RemoveMissingAccruals.
    ''' </summary>
    Public Function ReadForStaffMember(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal StaffId As Long, ByVal ForDisplay As Boolean, ByVal stfUse As ObsaTo.Core.StaffListWithStates, ByVal payUse As ObsaTo.Core.PayGroup, ByRef outOrigAccruals As ObsaTo.Core.AccrualsListItem, ByRef outAccrualsToChange As ObsaTo.Core.AccrualsListItem, ByRef outError As String) As Boolean

        Dim myP As New AccrualListResult
        Dim RetVal As Boolean

        myP.PayGroupName = SiteName
        myP.Id = StaffId
        myP.IsRefreshed = ForDisplay
        myP.Api = BridaToAPIv2_0
        myP = _comodLockForm.DoProcess(Nothing, AddressOf LoadStaffAccruals, myP, "", "", False, True, False)

        If myP IsNot Nothing Then
            If myP.IsActive Then
                outOrigAccruals = myP.CurrentItem
                outAccrualsToChange = myP.PreviousItem
                RemoveMissingAccruals(outAccrualsToChange, stfUse, payUse)

                RetVal = True
            Else
                outError = myP.SiteName

                RetVal = False
            End If
        Else
            RetVal = False
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Sends both versions back in the same slots ReadForStaffMember reads them from: the original
    ''' in CurrentItem and the changed one in PreviousItem.
    ''' </summary>
    Public Function WriteForStaffMember(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal StaffId As Long, ByVal OrigAccruals As ObsaTo.Core.AccrualsListItem, ByVal ChangedAccruals As ObsaTo.Core.AccrualsListItem, ByRef outError As String) As Boolean

        Dim myP As New AccrualListResult
        Dim RetVal As Boolean

        myP.PayGroupName = SiteName
        myP.Id = StaffId
        myP.CurrentItem = OrigAccruals
        myP.PreviousItem = ChangedAccruals
        myP.Api = BridaToAPIv2_0
        ' A LocalCopyRefresh built with True is attached before the replace; none of the read
        ' wrappers set one.
        myP.LocalCopy = New ObsaTo.Core.LocalCopyRefresh(True)
        myP = _comodLockForm.DoProcess(Nothing, AddressOf ReplaceStaffAccruals, myP, "", "", False, True, False)

        If myP IsNot Nothing Then
            If myP.IsActive Then
                ' Staff codes reported by the worker still count as success: the function returns
                ' True and places the codes in outError.
                If myP.StaffCodes.Count > 0 Then
                    Dim sCodes As String = ""
                    For i As Integer = 0 To myP.StaffCodes.Count - 1
                        ' Both branches of the If add an empty string, so the codes are joined
                        ' with nothing between them; for example, codes A and B become AB.
                        sCodes = sCodes & If(sCodes = "", "", "") & myP.StaffCodes(i)
                    Next
                    outError = sCodes
                End If

                RetVal = True
            Else
                outError = myP.SiteName

                RetVal = False
            End If
        Else
            RetVal = False
        End If

        Return RetVal

    End Function

    ''' <summary>
    ''' Writes SetTo as the site balances effective at the end of EffectiveAtEndOfDay, which is
    ''' carried to the worker in StartDate.
    ''' </summary>
    Public Function SetAccrualBalances(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, ByVal EffectiveAtEndOfDay As Date, ByVal SetTo As ObsaTo.Core.SiteAccrualBalances, ByRef outError As String) As Boolean

        Dim myP As New AccrualListResult
        Dim RetVal As Boolean

        myP.PayGroupName = SiteName
        myP.StartDate = EffectiveAtEndOfDay
        myP.SiteBalances = SetTo
        myP.Api = BridaToAPIv2_0
        myP = _comodLockForm.DoProcess(Nothing, AddressOf SetBalances, myP, "", "", False, True, False)

        If myP IsNot Nothing Then
            If myP.IsActive Then
                ' As in WriteForStaffMember, any returned staff codes are joined into outError
                ' while the result stays True.
                If myP.StaffCodes.Count > 0 Then
                    Dim sCodes As String = ""
                    For i As Integer = 0 To myP.StaffCodes.Count - 1
                        sCodes = sCodes & If(sCodes = "", "", "") & myP.StaffCodes(i)
                    Next
                    outError = sCodes
                End If

                RetVal = True
            Else
                outError = myP.SiteName

                RetVal = False
            End If
        Else
            RetVal = False
        End If

        Return RetVal

    End Function

End Module
End Namespace
