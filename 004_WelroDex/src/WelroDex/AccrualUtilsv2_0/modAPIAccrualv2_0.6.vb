' Each public function here runs one accrual operation against the server API for a site. It packs
' its inputs into a request object (AccrualCallResult, or AccrualListResult for the single staff
' read) and passes it with a worker delegate and the calling form to _comodLockForm.DoProcess,
' then reads the object it gets back. A Nothing result fails silently here. Otherwise a flag on
' the returned object decides success, and on failure a text field is shown in a message box
' captioned with the assembly name, unless messages are suppressed. Out parameters are written
' only on success. GetDaysHoursWeeksText separately maps an accrual basis to its display unit.
Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0
#Region "Friendly display (text)"

    ''' <summary>
    ''' Returns the plural unit word for showing an amount on the given basis. Both weekly NZ bases
    ''' give "weeks", and the UK statutory basis shares "days" with the NZ fixed-days basis.
    ''' </summary>
    Public Function GetDaysHoursWeeksText(accrualBasis As ObsaTo.Core.AccrualBasis) As String

        Select Case accrualBasis
            Case ObsaTo.Core.AccrualBasis.nz_accrue_fixed_weeks_per_year,
                 ObsaTo.Core.AccrualBasis.nz_accrue_fixed_weeks_per_year_worked

                Return "weeks"

            Case ObsaTo.Core.AccrualBasis.nz_accrue_fixed_days_per_year

                Return "days"

            Case ObsaTo.Core.AccrualBasis.nz_accrue_fixed_hours_per_year

                Return "hours"

            Case ObsaTo.Core.AccrualBasis.uk_statutory

                Return "days"

            Case Else

                ' Any other enum value, including a new one, lands here and gets a placeholder
                ' instead of throwing, so a new basis needs its own Case to display a real unit.
                Return "??????"

        End Select

    End Function

#End Region

#Region "Timesheet adjustments"

    ''' <summary>
    ''' Sends the adjustment list for a site to WriteAccrualEntries, keyed by the timesheet end
    ''' date. Returns True only when the returned object's IncludeRoleMinutes flag is set, and False
    ''' both when DoProcess returns Nothing and when that flag is clear.
    ''' </summary>
    Public Function WriteTimesheetAdjustments(Form As Form,
                                              SiteName As String,
                                              Adjustments As ObsaTo.Core.AccrualsList,
                                              TimesheetEndDate As Date,
                                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                                              Optional ByVal SuppressAllErrorMessages As Boolean = False
                                              ) As Boolean

        ' Empty process text for DoProcess; only the two per-staff reads further down pass
        ' descriptive text in this slot.
        Const PROCESS_STRING As String = ""

        Dim Info As New AccrualCallResult
        ' The site name goes into StaffCode, the end date into AfterDate, and the API handle comes
        ' from _comodMain.
        With Info

            .StaffCode = SiteName

            .AfterDate = TimesheetEndDate

            .Accruals = Adjustments

            .Api = _comodMain.BridaToAPIv2_0

        End With 'Info

        ' Info is replaced by DoProcess's return value, so everything read afterwards comes from
        ' that object. CType throws if a non-null object of another type comes back; Nothing
        ' passes through to the next check.
        Info = CType(_comodLockForm.DoProcess(Form, AddressOf WriteAccrualEntries, Info, PROCESS_STRING, "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualCallResult)

        ' A Nothing result returns False without any message from this function, even when
        ' SuppressAllErrorMessages is False.
        If Info Is Nothing Then

            Return False

        ElseIf Info.IncludeRoleMinutes Then

            Return True

        Else

            If Not SuppressAllErrorMessages Then
                ' When the flag is clear, the returned object's SiteCode is used as the message
                ' text.
                MessageBox.modMessageBox.Show(Form, Info.SiteCode, My.Application.Info.AssemblyName)
            End If

            Return False

        End If

    End Function

#End Region

#Region "Accrual balances"

    ''' <summary>
    ''' Returns the accrual balances of a site as at the end of the day of the Timesheet End Date of the last Timesheet processed.
    ''' </summary>
    ''' <param name="outEndDateOfLastTSProcessed">On return, this variable holds the Timesheet End Date of the last timesheet processed for the site, in case it's of use.</param>
    Public Function GetAccrualBalancesAtEndDateOfLastTSProcessed(Form As Form,
                                                                 SiteName As String,
                                                                 ByRef outBalances As ObsaTo.Core.SiteAccrualBalances,
                                                                 ByRef outEndDateOfLastTSProcessed As Date,
                                                                 Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                                                                 Optional ByVal SuppressAllErrorMessages As Boolean = False
                                                                 ) As Boolean

        Const PROCESS_STRING As String = ""

        ' No date is set on this request; on success the date comes back in AfterDate and becomes
        ' outEndDateOfLastTSProcessed.
        Dim Info As New AccrualCallResult
        With Info

            .StaffCode = SiteName

            .Api = _comodMain.BridaToAPIv2_0

        End With 'Info

        Info = CType(_comodLockForm.DoProcess(Form, AddressOf LoadBalancesAtEndDate, Info, PROCESS_STRING, "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualCallResult)

        If Info Is Nothing Then

            Return False

        ElseIf Info.IncludeRoleMinutes Then

            ' The out parameters are assigned only on this branch; on failure the caller's
            ' variables keep whatever they held before the call.
            outBalances = Info.SiteBalances

            outEndDateOfLastTSProcessed = Info.AfterDate

            Return True

        Else

            If Not SuppressAllErrorMessages Then
                MessageBox.modMessageBox.Show(Form, Info.SiteCode, My.Application.Info.AssemblyName)
            End If

            Return False

        End If

    End Function

#End Region

#Region "Utility functions (that use the above)"

    ''' <summary>
    ''' Returns the accrual balances of a site as at the end of the day of the Timesheet End Date of the last Timesheet processed. Also returns the Timesheet End Date of the last Timesheet processed.
    ''' </summary>
    ''' <param name="outEndDateOfLastTSProcessed">On return, this variable holds the Timesheet End Date of the last timesheet processed for the site, in case it's of use.</param>
    Public Function GetAccrualBalancesAtEndDateOfLastTSProcessedAndStaffAndGarviDexSettings(Form As Form,
                                                                                            SiteName As String,
                                                                                            ByRef outBalances As ObsaTo.Core.SiteAccrualBalances,
                                                                                            ByRef outEndDateOfLastTSProcessed As Date,
                                                                                            ByRef outStaffList As ObsaTo.Core.StaffList,
                                                                                            ByRef outGarviDexSettings As ObsaTo.Core.GarviDexSettings,
                                                                                            Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                                                                                            Optional ByVal SuppressAllErrorMessages As Boolean = False
                                                                                            ) As Boolean

        Const PROCESS_STRING As String = ""

        ' Same request as the balances-only version, but it goes to
        ' LoadBalancesAndSettingsAtEndDate, and the staff list and GarviDexSettings are also read
        ' back from the returned object.
        Dim Info As New AccrualCallResult
        With Info

            .StaffCode = SiteName

            .Api = _comodMain.BridaToAPIv2_0

        End With 'Info

        Info = CType(_comodLockForm.DoProcess(Form, AddressOf LoadBalancesAndSettingsAtEndDate, Info, PROCESS_STRING, "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualCallResult)

        If Info Is Nothing Then

            Return False

        ElseIf Info.IncludeRoleMinutes Then

            ' All four outputs are copied together on success and none on failure, so a caller
            ' never gets balances with a stale staff list or stale settings from this call.
            outBalances = Info.SiteBalances

            outStaffList = Info.StaffList

            outGarviDexSettings = Info.GarviDexSettings

            outEndDateOfLastTSProcessed = Info.AfterDate

            Return True

        Else

            If Not SuppressAllErrorMessages Then
                MessageBox.modMessageBox.Show(Form, Info.SiteCode, My.Application.Info.AssemblyName)
            End If

            Return False

        End If

    End Function

    ''' <summary>
    ''' Runs ReverseAccrualEntries for the site and timesheet end date. Unlike
    ''' WriteTimesheetAdjustments no list is sent, and only a success flag is returned.
    ''' </summary>
    Public Function ReverseEntriesFromTimesheet(Form As Form,
                                                SiteName As String,
                                                TimesheetEndDate As Date,
                                                Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                                                Optional ByVal SuppressAllErrorMessages As Boolean = False
                                                ) As Boolean

        Const PROCESS_STRING As String = ""

        Dim Info As New AccrualCallResult
        With Info

            .StaffCode = SiteName

            .AfterDate = TimesheetEndDate

            .Api = _comodMain.BridaToAPIv2_0

        End With 'Info

        Info = CType(_comodLockForm.DoProcess(Form, AddressOf ReverseAccrualEntries, Info, PROCESS_STRING, "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualCallResult)

        If Info Is Nothing Then

            Return False

        ElseIf Info.IncludeRoleMinutes Then

            Return True

        Else

            If Not SuppressAllErrorMessages Then
                MessageBox.modMessageBox.Show(Form, Info.SiteCode, My.Application.Info.AssemblyName)
            End If

            Return False

        End If

    End Function


#End Region

#Region "Site & Staff accrual balances"


    ''' <summary>
    ''' Returns accrual balances for all staff members and the site.
    ''' </summary>
    Public Function GetAccrualBalances(Form As Form,
                                       SiteName As String,
                                       AtEndOfDay As Date,
                                       ByRef outBalances As ObsaTo.Core.SiteAccrualBalances,
                                       Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                                       Optional ByVal SuppressAllErrorMessages As Boolean = False
                                       ) As Boolean

        Const PROCESS_STRING As String = ""

        ' Site-wide overload: AfterDate carries the requested end-of-day date rather than a
        ' timesheet date, and only SiteBalances is read back.
        Dim Info As New AccrualCallResult
        With Info

            .StaffCode = SiteName

            .AfterDate = AtEndOfDay

            .Api = _comodMain.BridaToAPIv2_0

        End With 'Info

        Info = CType(_comodLockForm.DoProcess(Form, AddressOf LoadBalancesAtDate, Info, PROCESS_STRING, "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualCallResult)

        If Info Is Nothing Then

            Return False

        ElseIf Info.IncludeRoleMinutes Then

            outBalances = Info.SiteBalances

            Return True

        Else

            If Not SuppressAllErrorMessages Then
                MessageBox.modMessageBox.Show(Form, Info.SiteCode, My.Application.Info.AssemblyName)
            End If

            Return False

        End If

    End Function


    ''' <summary>
    ''' Returns accrual balances for the specified staff member of the site.
    ''' </summary>
    Public Function GetAccrualBalances(Form As Form,
                                       SiteName As String,
                                       StaffId As Long,
                                       AtEndOfDay As Date,
                                       ByRef outBalances As ObsaTo.Core.StaffAccrualBalances,
                                       Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                                       Optional ByVal SuppressAllErrorMessages As Boolean = False
                                       ) As Boolean

        ' Overload resolution between the two GetAccrualBalances versions relies on the extra Long
        ' StaffId and the differing out type.
        Const PROCESS_STRING As String = "getting actual accrual balances"

        Dim Info As New AccrualCallResult
        With Info

            .StaffCode = SiteName

            ' ItemId carries the staff id. The filtered worker is used, and StaffBalances rather
            ' than SiteBalances is copied out.
            .ItemId = StaffId

            .AfterDate = AtEndOfDay

            .Api = _comodMain.BridaToAPIv2_0

        End With 'Info

        Info = CType(_comodLockForm.DoProcess(Form, AddressOf LoadBalancesAtDateFiltered, Info, PROCESS_STRING, "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualCallResult)

        If Info Is Nothing Then

            Return False

        ElseIf Info.IncludeRoleMinutes Then

            outBalances = Info.StaffBalances

            Return True

        Else

            If Not SuppressAllErrorMessages Then
                MessageBox.modMessageBox.Show(Form, Info.SiteCode, My.Application.Info.AssemblyName)
            End If

            Return False

        End If

    End Function

#End Region

#Region "Staff accrual balances"

    ''' <summary>
    ''' Reads one staff member's accruals through AccrualListResult, whose IsActive flag marks
    ''' success and whose SiteName holds the failure text. It returns an original and an editable
    ''' item, and the editable one is pruned against the given staff and pay group.
    ''' </summary>
    Public Function ReadForStaffMember(Form As Form,
                                       SiteName As String,
                                       StaffId As Long,
                                       ForDisplay As Boolean,
                                       stfUse As clStaff,
                                       payUse As clGroups.clPayGroup,
                                       ByRef outOrigAccruals As ObsaTo.Core.AccrualsListItem,
                                       ByRef outAccrualsToChange As ObsaTo.Core.AccrualsListItem,
                                       Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
                                       Optional ByVal SuppressAllErrorMessages As Boolean = False
                                       ) As Boolean

        Const PROCESS_STRING As String = "getting staff accrual balances"

        Dim Info As New AccrualListResult
        With Info

            ' The site name goes into PayGroupName and the staff id into Id.
            .PayGroupName = SiteName

            .Id = StaffId

            ' ForDisplay is forwarded unchanged as IsRefreshed.
            .IsRefreshed = ForDisplay

            .Api = _comodMain.BridaToAPIv2_0

        End With 'Info

        Info = CType(_comodLockForm.DoProcess(Form, AddressOf LoadStaffAccruals, Info, PROCESS_STRING, "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualListResult)

        If Info Is Nothing Then

            Return False

        ElseIf Info.IsActive Then

            ' CurrentItem becomes the original accruals and PreviousItem the ones to change;
            ' callers can compare the two after editing.
            outOrigAccruals = Info.CurrentItem
            outAccrualsToChange = Info.PreviousItem

            ' Only outAccrualsToChange is passed to RemoveUngroupedAccruals with stfUse and
            ' payUse; outOrigAccruals is not passed and is returned as it came back.
            RemoveUngroupedAccruals(outAccrualsToChange, stfUse, payUse)

            Return True

        Else

            If Not SuppressAllErrorMessages Then
                ' Failure text here is the returned object's SiteName, not SiteCode as in the
                ' AccrualCallResult functions above.
                MessageBox.modMessageBox.Show(Form, Info.SiteName, My.Application.Info.AssemblyName)
            End If

            Return False

        End If

    End Function

#End Region

End Module
End Namespace
