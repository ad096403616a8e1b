' Reads, writes and resets staff accrual data and timesheet accrual adjustments for a named site
' through the BridaToAPIv2_0 core held by _comodMain or passed in by the caller. Every public
' function follows the same pattern: fill a work object with inputs, hand it with a worker routine
' to _comodLockForm.DoProcess, cast the returned object back, and read the outcome from its
' fields. A Nothing result always means failure. On form-based calls, failure text comes back in
' the result's SiteName and is shown with Show unless suppressed. The two functions that take an
' explicit core pass Nothing as the form and return failure text through outError instead of
' showing it.
#Region " Imports "

Imports ObsaTo
Imports WelroDex.MessageBox

#End Region

Namespace WelroDex.AccrualUtilsv2_0

Partial Public Module modAPIAccrualv2_0

#Region " Read Write Accruals "

    ''' <summary>
    ''' Loads one staff member's accruals and returns them as two items: the original set untouched
    ''' and a second set filtered for editing. This overload filters against a StaffList and a
    ''' clGroups.clPayGroup.
    ''' </summary>
    Public Function ReadForStaffMember(ByVal Form As Windows.Forms.Form, _
                                        ByVal SiteName As String, _
                                        ByVal StaffId As Long, _
                                        ByVal ForDisplay As Boolean, _
                                        ByVal stfUse As Core.StaffList, _
                                        ByVal payUse As clGroups.clPayGroup, _
                                        ByRef outOrigAccruals As Core.AccrualsListItem, _
                                        ByRef outAccrualsToChange As Core.AccrualsListItem, _
                                        Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                                        Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim oWork As New AccrualListResult

        With oWork

            ' The site name travels in PayGroupName; ForDisplay travels in IsRefreshed for
            ' LoadStaffAccruals to use.
            .PayGroupName = SiteName
            .Id = StaffId
            .IsRefreshed = ForDisplay
            .Api = _comodMain.BridaToAPIv2_0

        End With

        ' The same work object goes in and comes back, so it must be cast back to
        ' AccrualListResult; a Nothing return means the call gave no usable result.
        oWork = CType(_comodLockForm.DoProcess(Form, AddressOf LoadStaffAccruals, oWork, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualListResult)

        If oWork Is Nothing Then

            Return False

        End If

        With oWork

            If .IsActive = True Then

                ' Only the copy meant for change is filtered below; outOrigAccruals keeps the
                ' unfiltered list so the two can later be handed to WriteForStaffMember as a
                ' before/after pair.
                outOrigAccruals = .CurrentItem

                outAccrualsToChange = .PreviousItem

                Call RemoveAccrualsNotInGroup(outAccrualsToChange, stfUse, payUse)

                Return True

            Else

                ' When suppression is on, the empty branch skips the message box but still returns
                ' False.
                If SuppressAllErrorMessages = True Then

                Else

                    Call Show(Form, .SiteName, My.Application.Info.AssemblyName)

                End If


                Return False

            End If

        End With

    End Function


    ''' <summary>
    ''' Same as the overload above, but the pay group is a Core.PayGroup, so RemoveUnmatchedAccruals
    ''' does the filtering.
    ''' </summary>
    Public Function ReadForStaffMember(ByVal Form As Windows.Forms.Form, _
                                        ByVal SiteName As String, _
                                        ByVal StaffId As Long, _
                                        ByVal ForDisplay As Boolean, _
                                        ByVal stfUse As Core.StaffList, _
                                        ByVal payUse As Core.PayGroup, _
                                        ByRef outOrigAccruals As Core.AccrualsListItem, _
                                        ByRef outAccrualsToChange As Core.AccrualsListItem, _
                                        Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                                        Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim oWork As New AccrualListResult

        With oWork

            .PayGroupName = SiteName
            .Id = StaffId
            .IsRefreshed = ForDisplay
            .Api = _comodMain.BridaToAPIv2_0

        End With

        oWork = CType(_comodLockForm.DoProcess(Form, AddressOf LoadStaffAccruals, oWork, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualListResult)

        If oWork Is Nothing Then

            Return False

        End If

        With oWork

            If .IsActive = True Then

                outOrigAccruals = .CurrentItem

                outAccrualsToChange = .PreviousItem

                ' The edit copy is filtered against the staff list and Core.PayGroup; the original
                ' item stays as loaded.
                Call RemoveUnmatchedAccruals(outAccrualsToChange, stfUse, payUse)

                Return True

            Else

                If SuppressAllErrorMessages = True Then

                Else

                    Call Show(Form, .SiteName, My.Application.Info.AssemblyName)

                End If

                Return False

            End If

        End With

    End Function


    ''' <summary>
    ''' Same as the first overload, but the staff list is a StaffListWithStates, so filtering goes
    ''' through RemoveAccrualsNotInStateGroup.
    ''' </summary>
    Public Function ReadForStaffMember(ByVal Form As Windows.Forms.Form, _
                                        ByVal SiteName As String, _
                                        ByVal StaffId As Long, _
                                        ByVal ForDisplay As Boolean, _
                                        ByVal stfUse As Core.StaffListWithStates, _
                                        ByVal payUse As clGroups.clPayGroup, _
                                        ByRef outOrigAccruals As Core.AccrualsListItem, _
                                        ByRef outAccrualsToChange As Core.AccrualsListItem, _
                                        Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                                        Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim oWork As New AccrualListResult

        With oWork

            .PayGroupName = SiteName
            .Id = StaffId
            .IsRefreshed = ForDisplay
            .Api = _comodMain.BridaToAPIv2_0

        End With

        oWork = CType(_comodLockForm.DoProcess(Form, AddressOf LoadStaffAccruals, oWork, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualListResult)

        If oWork Is Nothing Then

            Return False

        End If

        With oWork

            If .IsActive = True Then

                outOrigAccruals = .CurrentItem

                outAccrualsToChange = .PreviousItem

                Call RemoveAccrualsNotInStateGroup(outAccrualsToChange, stfUse, payUse)

                Return True

            Else

                If SuppressAllErrorMessages = True Then

                Else

                    Call Show(Form, .SiteName, My.Application.Info.AssemblyName)

                End If
                Return False

            End If

        End With

    End Function

    ''' <summary>
    ''' Saves edited accruals for one staff member by passing both the original and the changed item
    ''' to ReplaceStaffAccruals. Returns True when the call reports IsActive, even if it also
    ''' returned per-item messages.
    ''' </summary>
    Public Function WriteForStaffMember(ByVal Form As Windows.Forms.Form, _
                                        ByVal SiteName As String, _
                                        ByVal StaffId As Long, _
                                        ByVal OrigAccruals As Core.AccrualsListItem, _
                                        ByVal ChangedAccruals As Core.AccrualsListItem, _
                                        Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                                        Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean

        Dim oWork As New AccrualListResult
        Dim strErrs As String = ""
        Dim iCount As Integer
        Dim iCountMax As Integer

        With oWork

            .PayGroupName = SiteName
            .Id = StaffId

            ' The pairing mirrors ReadForStaffMember: the original goes in CurrentItem and the
            ' edited set in PreviousItem.
            .CurrentItem = OrigAccruals
            .PreviousItem = ChangedAccruals
            .Api = _comodMain.BridaToAPIv2_0
            .LocalCopy = New Core.LocalCopyRefresh(True)

        End With

        oWork = CType(_comodLockForm.DoProcess(Form, AddressOf ReplaceStaffAccruals, oWork, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), AccrualListResult)

        If oWork Is Nothing Then

            Return False

        End If

        With oWork

            If .IsActive = True Then

                ' StaffCodes carries messages from a write that still succeeded. They are shown
                ' even when SuppressAllErrorMessages is True, because that flag only governs the
                ' failure branch.
                If .StaffCodes.Count > 0 Then
                    iCountMax = .StaffCodes.Count - 1

                    For iCount = 0 To iCountMax
                        ' Joins the messages with a newline only between entries, e.g. {"A","B"}
                        ' gives "A" & vbNewLine & "B", with no leading or trailing break.
                        strErrs = strErrs & If(strErrs = "", "", vbNewLine) & .StaffCodes(iCount)
                    Next

                    Show(Form, strErrs, My.Application.Info.AssemblyName)

                End If

                Return True

            Else

                If SuppressAllErrorMessages = True Then

                Else

                    Show(Form, .SiteName, My.Application.Info.AssemblyName)

                End If

                Return False

            End If

        End With

    End Function

#End Region

#Region " Set Accruals Balances "


    ''' <summary>
    ''' Sets a site's accrual balances, effective at the end of the given day, through SetBalances.
    ''' Unlike the read and write functions, it has no suppression option, so its failure message is
    ''' always shown.
    ''' </summary>
    Public Function SetAccrualBalances(ByVal Form As Windows.Forms.Form, _
                                   ByVal SiteName As String, _
                                   ByVal EffectiveAtEndOfDay As DateTime, _
                                   ByVal SetTo As Core.SiteAccrualBalances, _
                                   Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim oWork As New AccrualListResult
        Dim strErrs As String
        Dim iCount As Integer

        With oWork

            .PayGroupName = SiteName
            ' The effective moment travels in StartDate and the target balances in SiteBalances.
            .StartDate = EffectiveAtEndOfDay
            .SiteBalances = SetTo
            .Api = _comodMain.BridaToAPIv2_0

        End With

        oWork = CType(_comodLockForm.DoProcess(Form, AddressOf SetBalances, oWork, "", "", False, ReEnableControlsOnSuccess), AccrualListResult)

        If oWork Is Nothing Then

            Return False

        End If

        With oWork

            If .IsActive = True Then

                ' As in WriteForStaffMember, success can still carry per-item messages in
                ' StaffCodes; these are joined one per line and shown before returning True.
                If .StaffCodes.Count > 0 Then

                    strErrs = ""
                    For iCount = 0 To .StaffCodes.Count - 1

                        strErrs = strErrs & If(strErrs = "", "", vbNewLine) & .StaffCodes.Item(iCount)

                    Next

                    ' show error
                    Call Show(Form, strErrs, My.Application.Info.AssemblyName)

                End If

                Return True

            Else

                ' show error
                Show(Form, .SiteName, My.Application.Info.AssemblyName)

                Return False

            End If

        End With

    End Function

#End Region

#Region " Timesheet Adjustments "


    ''' <summary>
    ''' Writes timesheet accrual adjustments for a site via WriteAccrualEntries, using the core
    ''' passed in rather than the one held by _comodMain. No form is passed, and any error is
    ''' returned in outError instead of being shown.
    ''' </summary>
    Public Function WriteTimesheetAdjustments(ByVal BridaToAPIv2_0 As ObsaTo.Core, ByVal SiteName As String, _
                                              ByVal Adjustments As Core.AccrualsList, ByVal TimesheetEndDate As Date, _
                                              ByRef outError As String) As Boolean

        Dim oWork As AccrualCallResult
        Dim bReturn As Boolean

        oWork = New AccrualCallResult()


        With oWork
            ' This request type uses StaffCode for the site name and AfterDate for the timesheet
            ' end date.
            .StaffCode = SiteName
            .AfterDate = TimesheetEndDate
            .Accruals = Adjustments
            .Api = BridaToAPIv2_0
        End With

        ' Nothing is passed as the form; the trailing True is the same ReEnableControlsOnSuccess
        ' position the form-based calls use.
        oWork = CType(_comodLockForm.DoProcess(Nothing, AddressOf WriteAccrualEntries, oWork, "", "", False, True), AccrualCallResult)

        If oWork Is Nothing Then

            bReturn = False

        Else

            ' For AccrualCallResult, the IncludeRoleMinutes flag is the success test and SiteCode
            ' holds the error text.
            If oWork.IncludeRoleMinutes Then


                bReturn = True


            Else

                ' outError is set only on this path; when DoProcess returns Nothing, the function
                ' returns False and leaves outError as the caller passed it.
                outError = oWork.SiteCode

                bReturn = False

            End If

        End If


        Return bReturn


    End Function

#End Region

#Region " Timesheet Adjustments "


    ''' <summary>
    ''' Fetches a site's accrual balances as of the end date of the last processed timesheet, along
    ''' with that date, via LoadBalancesAtEndDate. It uses the same success and error fields as
    ''' WriteTimesheetAdjustments.
    ''' </summary>
    Public Function GetAccrualBalancesAtEndDateOfLastTSProcessed(ByVal BridaToAPIv2_0 As ObsaTo.Core, _
                                                                ByVal SiteName As String, _
                                                                ByRef outBalances As Core.SiteAccrualBalances, ByRef outEndDateOfLastTSProcessed As Date, _
                                                                ByRef outError As String) As Boolean

        Dim oWork As AccrualCallResult
        Dim bReturn As Boolean

        oWork = New AccrualCallResult()


        With oWork
            .StaffCode = SiteName
            .Api = BridaToAPIv2_0
        End With

        oWork = CType(_comodLockForm.DoProcess(Nothing, AddressOf LoadBalancesAtEndDate, oWork, "", "", False, True), AccrualCallResult)

        If oWork Is Nothing Then

            bReturn = False

        Else

            If oWork.IncludeRoleMinutes Then

                ' Both out values are assigned only on success; on failure the caller's
                ' outBalances and outEndDateOfLastTSProcessed are left as they were.
                outBalances = oWork.SiteBalances

                ' The end date comes back in AfterDate, the same field WriteTimesheetAdjustments
                ' uses for its input date.
                outEndDateOfLastTSProcessed = oWork.AfterDate

                bReturn = True

            Else

                outError = oWork.SiteCode

                bReturn = False

            End If

        End If

        Return bReturn

    End Function

#End Region


End Module

End Namespace
