' Turns submitted timesheet data into accrual adjustments, and provides thin late-bound helpers
' for the rest of the module. Group-level adjustments walk each group and accrual of a pay group
' against the staff of one site. They ask the submitted data for each staff member's accrual
' entries in the period, cap them by the accrual's maximum minutes and append them to the caller's
' adjustment list. Role-level adjustments handle one staff member for one working week and convert
' minutes worked in each role into the accrual linked to that role. The remaining functions take
' Object arguments, cast them to concrete types and forward to staff, pay-group, messaging or
' runtime helpers, so a wrong argument type fails with a cast error at the call.
Option Explicit On

Namespace WelroDex.AccrualUtilsv2_0
Partial Public Module modAPIAccrualv2_0

    ''' <summary>
    ''' Appends group-level accrual adjustments to AdjList for every staff member whose first site
    ''' matches tmpName and who is employed at some point between StartDate and EndDate. Each entry
    ''' returned by Submitted.GetAPIAccrualInfo becomes one adjustment, dated at the entry's
    ''' effective date. For worked, paid and fixed-weeks bases the entries are limited by the
    ''' accrual's MaxMins.
    ''' </summary>
    Private Sub ApplyGroupAccrualAdjustments(ByVal tmpName As String, _
                                         ByRef AdjList As ObsaTo.Core.AccrualsList, _
                                         ByVal Submitted As clSubmitted, _
                                         ByVal pg As clGroups.clPayGroup, _
                                         ByVal slWithStates As ObsaTo.Core.StaffListWithStates, _
                                         ByVal StartDate As Date, _
                                         ByVal EndDate As Date, _
                                         ByVal WithMimicRDO As Boolean)

        '----------------------------------------------------------------------------------------------------------------------------
        'Calculate payroll group-level accruals for the staff of a site
        '----------------------------------------------------------------------------------------------------------------------------

        For Each Group As clGroups.clGroup In pg.Groups
            For Each Acc As clGroups.clAccrual In Group.Accruals
                ' The staff list is rescanned for every group and accrual, so the work grows with
                ' groups × accruals × staff.
                For Each sli As ObsaTo.Core.StaffListItemWithState In slWithStates.Items
                    ' A staff member with no sites is skipped, and only the first site in the list
                    ' is compared with tmpName.
                    If GetListCount(sli.Sites) <= 0 Then Continue For
                    If Not CompareObjectsEqual(GetListItem(sli.Sites, 0), tmpName, False) Then Continue For

                    'Check entry/termination dates
                    If WasStaffTerminatedBefore(sli, StartDate) Then Continue For
                    If StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WillStartAfter(sli, EndDate) Then Continue For
                    ' This pay group filter means each staff member only receives the accruals of
                    ' the group whose name matches their own PayGroup.
                    If Group.Name <> sli.PayGroup Then Continue For

                    Dim IsWorkedBasis As Boolean = False
                    Dim IsFixedWeeksBasis As Boolean = False
                    ' Worked and paid bases are handled identically. Any other basis leaves both
                    ' flags False, so its entries are passed through with no MaxMins cap.
                    Select Case Acc.Basis
                        Case enmAccrualBasis.nz_accrue_worked, enmAccrualBasis.nz_accrue_paid
                            IsWorkedBasis = True
                        Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                            IsFixedWeeksBasis = True
                    End Select

                    'Get accruals per staff in period
                    Dim sts As List(Of clSubmitted.clAPIAccrual) = Submitted.GetAPIAccrualInfo(CStr(GetStaffCode(sli)), sli.StartDate.Set, sli.StartDate.Value, sli.State, sli.AvgWeeklyHrs, pg, Group.Name, Acc, StartDate, EndDate, WithMimicRDO)

                    ' Running total of minutes across this staff member's entries for this
                    ' accrual. It is never reduced after trimming, so once it passes the cap it
                    ' stays at or above it.
                    Dim AANH As Double = 0
                    For AANHIdx As Integer = 0 To GetAdjustmentCount(sts) - 1
                        If IsWorkedBasis OrElse IsFixedWeeksBasis Then
                            ' Once the total has reached a non-zero cap, later entries are skipped
                            ' entirely. Under a fixed-weeks basis nothing is trimmed, so the entry
                            ' that crosses the cap is added in full.
                            If Acc.MaxMins <> 0 AndAlso AANH >= Acc.MaxMins Then Continue For
                        End If

                        Dim AANHItem As clSubmitted.clAPIAccrual = sts(AANHIdx)
                        AANH += AANHItem.Minutes

                        If IsWorkedBasis AndAlso Acc.MaxMins > 0 Then
                            If Not (AANH <= Acc.MaxMins) Then
                                ' Only the overshoot is removed from the entry that crosses the
                                ' cap. For example, with MaxMins 100 and entries of 60 and 70, the
                                ' running total becomes 130 and the second entry is cut to 70 - 30
                                ' = 40; any third entry is then skipped at the check above.
                                AANHItem.Minutes = AANHItem.Minutes - (AANH - Acc.MaxMins)
                            End If
                        End If
                        ' Trimming writes to the entry object itself before its minutes are used
                        ' here. The period EndDate is passed alongside the entry's own effective
                        ' date.
                        AddAdjustment(AdjList, ParseLong(GetStaffCode(sli)), Acc.Name, False, AANHItem.Minutes, AANHItem.EffectiveDate.Date, AANHItem.Comment, True, EndDate.Date, IsWorkedBasis, IsFixedWeeksBasis)
                        AANHItem = Nothing
                    Next

                Next 'sli

            Next
        Next

    End Sub

    ''' <summary>
    ''' Appends role-based accrual adjustments for one staff member in one working week, all dated
    ''' at EndDate. Nothing is added if the staff member's pay group is not found in pg.
    ''' </summary>
    Private Sub ApplyRoleAccrualAdjustments(ByVal d As ObsaTo.Core.StaffListItemWithState, ByRef AdjList As ObsaTo.Core.AccrualsList, ByVal Submitted As clSubmitted, ByVal pg As clGroups.clPayGroup, ByVal WorkingWeek As Integer, ByVal EndDate As Date)

        Dim PayGp As String = d.PayGroup
        Dim iGrp As Integer = FindGroupIndex(pg, PayGp)
        If iGrp <> -1 Then
            ' Role minutes come from the row indexed by WorkingWeek, with the submitted
            ' day-confirmation state passed through.
            Dim rms As List(Of clSubmitted.clRoleMinutes) = Submitted.Rows(WorkingWeek).GetRoleMinutes(False, Submitted.DayIsConfirmed, -1)
            For Each r As clGroups.clRole In pg.Roles
                ' A role contributes only if it applies to this staff member's pay group and names
                ' an accrual to feed.
                If Not r.ApplicGroups.Contains(PayGp) Then Continue For
                If r.Accrue = "" Then Continue For

                Dim Idx As Integer = rms.Count - 1
                For i As Integer = 0 To Idx
                    If rms(i).RoleName <> r.Name Then Continue For

                    Dim TotMins As Single = 0
                    ' InOT = 0 counts only non-overtime minutes. Any other value adds overtime
                    ' minutes as well.
                    If r.InOT = 0 Then
                        TotMins = rms(i).NonOTMinutes 'Non-OT only
                    Else
                        TotMins = rms(i).NonOTMinutes + rms(i).OTMinutes 'Both OT & non-OT
                    End If
                    If TotMins = 0 Then Continue For

                    ' The role's accrual must exist in the staff member's own group, not just
                    ' somewhere in the pay group.
                    Dim iRole As Integer = pg.Groups(iGrp).IndexOfAccrual(r.Accrue)
                    If iRole = -1 Then Continue For

                    Dim IsWorkedBasis As Boolean = False
                    Dim IsFixedWeeksBasis As Boolean = False

                    ' AccrueAdd chooses whether the role earns (+1) or uses up (-1) the accrual.
                    Dim mult As Integer = 0
                    If r.AccrueAdd Then
                        mult = 1
                    Else
                        mult = -1
                    End If

                    'Get the number of mins that are accrued
                    Dim AccrueMins As Double = mult * TotMins * r.AccrueMult

                    ' The minute-based value computed above only survives for bases other than
                    ' worked, paid or fixed weeks. For example, 120 minutes with AccrueMult 0.5
                    ' and AccrueAdd False gives -60.
                    Dim AccrualBasis As enmAccrualBasis = pg.Groups(iGrp).Accruals(iRole).Basis

                    Select Case AccrualBasis

                        Case enmAccrualBasis.nz_accrue_worked, enmAccrualBasis.nz_accrue_paid
                            IsWorkedBasis = True

                        Case enmAccrualBasis.nz_accrue_fixed_weeks_per_year_worked
                            IsFixedWeeksBasis = True

                    End Select

                    ' For worked, paid and fixed-weeks bases the role's minutes are replaced by a
                    ' count of the days on which the role was worked.
                    If IsWorkedBasis OrElse IsFixedWeeksBasis Then
                        'Count the days on which the role was worked
                        Dim DaysWorked As Integer = 0
                        For iH As Integer = 0 To Submitted.Rows(WorkingWeek).Days.Count - 1
                            ' A day counts when it has any minutes for the role, with overtime
                            ' included only if the role counts overtime.
                            If GetRoleMinutes(Submitted.Rows(WorkingWeek).Days(iH), r.Name, r.InOT <> 0) > 0 Then
                                DaysWorked += 1
                            End If
                        Next

                        If IsWorkedBasis Then
                            AccrueMins = mult * DaysWorked
                        Else
                            ' Fixed-weeks accrual is a fraction of a five-day week; for example, 3
                            ' days worked with AccrueAdd True gives 3 / 5 = 0.6.
                            AccrueMins = mult * DaysWorked / 5 'per day
                        End If
                    End If

                    ' The comment is the basis text followed by the role name. The staff code must
                    ' convert to Long, or CLng raises an error.
                    AddAdjustment(AdjList, CLng(CStr(GetStaffCode(d))), r.Accrue, False, CSng(AccrueMins), EndDate.Date, GetBasisText(CType(AccrualBasis, ObsaTo.Core.AccrualBasis)) & " " & r.Name, True, EndDate.Date, IsWorkedBasis, IsFixedWeeksBasis)

                Next

            Next
        End If

    End Sub

    Friend Function GetAuditDescription() As Object
        Return _comodMain.GetAuditDescription()
    End Function

    ''' <summary>
    ''' Only valid when the argument really is an APIDictionaryList of adjustment lists. Any other
    ''' type throws on the cast.
    ''' </summary>
    Friend Function CountAdjustmentLists(ByVal a As Object) As Integer
        Return CType(a, ObsaTo.Core.APIDictionaryList(Of String, List(Of ObsaTo.Core.AccrualAdjustment))).Count
    End Function

    Friend Function LongToText(ByVal a As Long) As Object
        Return CStr(a)
    End Function

    Friend Function AbsoluteValue(ByVal a As Single) As Single
        Return Math.Abs(a)
    End Function

    ''' <summary>
    ''' IncludeTerminated is forwarded unchanged to decide whether terminated staff can match the
    ''' code.
    ''' </summary>
    Friend Function IndexOfStaff(ByVal a As Object, ByVal b As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(CType(a, ObsaTo.Core.StaffList), CStr(b), IncludeTerminated)
    End Function

    Friend Function CountAccrualBalances(ByVal a As Object) As Integer
        Return CType(a, List(Of ObsaTo.Core.AccrualBalance)).Count
    End Function

    Friend Function IndexOfGroupAccrual(ByVal a As Object, ByVal b As Object) As Integer
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfAccrual(CType(a, ObsaTo.Core.Group), CStr(b))
    End Function

    Friend Function CountAccrualBalanceLists(ByVal a As Object) As Integer
        Return CType(a, List(Of ObsaTo.Core.AccrualBalanceList)).Count
    End Function

    Friend Function CountAccruals(ByVal a As Object) As Integer
        Return CType(a, List(Of clGroups.clAccrual)).Count
    End Function

    Friend Function GetStaffPayGroup(ByVal a As Object, ByVal b As Object, ByVal c As Object) As Object
        Return _comodMain.GetPayGroup(CType(a, clStaff), CStr(b), CType(c, clGroups.clPayGroup))
    End Function

    Friend Function GetAccrualIndex(ByVal a As Object, ByVal b As Object) As Integer
        Return CType(a, clGroups.clGroup).IndexOfAccrual(CStr(b))
    End Function

    Friend Function GetStaffListPayGroup(ByVal a As Object, ByVal b As Object, ByVal c As Object) As Object
        Return _comodMain.GetPayGroup(CType(a, ObsaTo.Core.StaffList), CStr(b), CType(c, clGroups.clPayGroup))
    End Function

    Friend Function GetStaffListPayGroupDetail(ByVal a As Object, ByVal b As Object, ByVal c As Object) As Object
        Return _comodMain.GetPayGroup(CType(a, ObsaTo.Core.StaffList), CStr(b), CType(c, ObsaTo.Core.PayGroup))
    End Function

    Friend Function GetStaffListWithStatesPayGroup(ByVal a As Object, ByVal b As Object, ByVal c As Object) As Object
        Return _comodMain.GetPayGroup(CType(a, ObsaTo.Core.StaffListWithStates), CStr(b), CType(c, ObsaTo.Core.PayGroup))
    End Function

    ''' <summary>
    ''' Looks up the accrual list entry for a numeric staff id, unlike the string-coded staff
    ''' lookups nearby.
    ''' </summary>
    Friend Function IndexOfAccrualsByStaffId(ByVal a As Object, ByVal StaffId As Long) As Integer
        Return IndexOf(CType(a, ObsaTo.Core.AccrualsList), StaffId)
    End Function

    Friend Function CountAccrualsListItems(ByVal a As Object) As Integer
        Return CType(a, ObsaTo.Core.APICustomMongoList(Of ObsaTo.Core.AccrualsListItem)).Count
    End Function

    ''' <summary>
    ''' Uses Visual Basic Format, so the result follows the current culture and the format string in
    ''' b.
    ''' </summary>
    Friend Function FormatValue(ByVal a As Object, ByVal b As Object) As Object
        Return Format(a, CStr(b))
    End Function

    ''' <summary>
    ''' The value is converted to text first and then parsed as Single under the current culture.
    ''' Non-numeric text raises an InvalidCastException.
    ''' </summary>
    Friend Function StringToSingle(ByVal a As Object) As Single
        Return CSng(CStr(a))
    End Function

    Friend Function GetApplicationInfo(ByVal a As Object) As Object
        Return CType(a, Microsoft.VisualBasic.ApplicationServices.ApplicationBase).Info
    End Function

    Friend Function GetAssemblyName(ByVal a As Object) As Object
        Return CType(a, Microsoft.VisualBasic.ApplicationServices.AssemblyInfo).AssemblyName
    End Function

    ''' <summary>
    ''' Shows the message through the program's own message box module, with a as the owner window,
    ''' b as the text and c as the caption.
    ''' </summary>
    Friend Function ShowMessage(ByVal a As Object, ByVal b As Object, ByVal c As Object) As System.Windows.Forms.DialogResult
        Return Global.WelroDex.MessageBox.modMessageBox.Show(CType(a, System.Windows.Forms.IWin32Window), CStr(b), CStr(c))
    End Function

    ''' <summary>
    ''' Returns My.Application as an Object so that GetApplicationInfo and then GetAssemblyName can
    ''' be chained from it.
    ''' </summary>
    Friend Function GetHostApplication() As Object
        Return My.Application
    End Function

    Friend Function CountStrings(ByVal a As Object) As Integer
        Return CType(a, List(Of String)).Count
    End Function

    ''' <summary>
    ''' c True compares text case-insensitively; False compares binary character codes. The result
    ''' is -1, 0 or 1.
    ''' </summary>
    Friend Function CompareStrings(ByVal a As Object, ByVal b As Object, ByVal c As Boolean) As Integer
        Return StrComp(CStr(a), CStr(b), If(c, CompareMethod.Text, CompareMethod.Binary))
    End Function

    Friend Function ConcatStrings(ByVal a As Object, ByVal b As Object, ByVal c As Object) As Object
        Return CStr(a) & CStr(b) & CStr(c)
    End Function

    ''' <summary>
    ''' Narrows the pay groups to those active at the period start date.
    ''' </summary>
    Friend Function GetPayGroupsActiveAt(ByVal a As Object, ByVal AtPeriodStartDate As Date) As Object
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(CType(a, ObsaTo.Core.PayGroups), AtPeriodStartDate)
    End Function

    Friend Function CheckPayGroup(ByVal a As Object) As Boolean
        Return Global.RosterComparisons.RosterComparison.HasGroupAccruals(CType(a, ObsaTo.Core.PayGroup))
    End Function

    ''' <summary>
    ''' Returns a negative number, zero or a positive number as a is earlier than, equal to or later
    ''' than b.
    ''' </summary>
    Friend Function CompareDates(ByVal a As Date, ByVal b As Date) As Integer
        Return Date.Compare(a, b)
    End Function

    Friend Function IndexOfAccrualInPayGroup(ByVal a As Object, ByVal iGrp As Integer, ByVal b As Object) As Integer
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.IndexOfAccrual(CType(a, ObsaTo.Core.PayGroup), iGrp, CStr(b))
    End Function

    Friend Function IndexOfStaffWithStates(ByVal a As Object, ByVal b As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(CType(a, ObsaTo.Core.StaffListWithStates), CStr(b), IncludeTerminated)
    End Function

    ''' <summary>
    ''' Used by the group-level accrual loop to drop staff whose termination falls before the period
    ''' start.
    ''' </summary>
    Friend Function WasStaffTerminatedBefore(ByVal a As Object, ByVal BeforeDate As Date) As Boolean
        Return StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.WasTerminatedBefore(CType(a, ObsaTo.Core.StaffListItem), BeforeDate)
    End Function

End Module
End Namespace
