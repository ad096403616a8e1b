' Converts staff records from the ObsaTo.Core staff list types into this module's own shapes, and
' looks them up by code or mobile number. BuildStaffEntry flattens one member into a
' clStaffExt.Entry, taking the per-site fields from the SiteInfo entry for the given site code.
' StaffName resolves a display name by calling IndexOf to find the member, adds the terminated
' prefix when needed, and passes the naming flags on to modAPIStaffListItem.FullName. The lookups
' all scan linearly and return -1 when nothing matches, and callers must check for that value
' before indexing Items.
Imports SolriNia
Imports WelroDex.BridaToServiceReference
Imports WelroDex.BridaTo_V1_0
Imports WelroDex.Utility
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex.StaffUtilsv2_0
    Partial Public Module modAPIStaffv2_0
        ''' <summary>
        ''' Copies one member's global and per-site data into a new Entry. Every site-specific value
        ''' comes from SiteInfo(strSiteCode), which is looked up again at each use, so the site code
        ''' must identify an entry the member actually has. Lists are rebuilt item by item rather
        ''' than assigned, so the Entry holds its own List instances.
        ''' </summary>
        Private Function BuildStaffEntry(ByVal strSiteCode As String,
                                         ByVal stfMember As ObsaTo.Core.StaffListItem) As clStaffExt.Entry

            Dim entMember As New clStaffExt.Entry

            With entMember
                .Code = stfMember.Code
                .Password = stfMember.Password
                .ClockWithPassword = stfMember.ClockWithPassword
                .Email = stfMember.Email
                .MobileNo = stfMember.MobileNo
                .MobileClockUsername = stfMember.MobileClockUsername
                .MobileClockPassword = stfMember.MobileClockPassword
                .ScannerID = stfMember.ScannerId
                .AllowMobileClock = stfMember.AllowMobileClock
                ' From here on, the hide flags, departments, display name, templates, locations
                ' and qualifications all come from the selected site's record, not from the member
                ' itself.
                .HideOnPrintedRoster = stfMember.SiteInfo(strSiteCode).HideOnPrintedRoster
                .HideOnClockList = stfMember.SiteInfo(strSiteCode).HideOnClockList
                .KeyTagID = stfMember.KeyTagID
                .RateLastTS = stfMember.RateLastTS
                .EmailLastTS = stfMember.EmailLastTS

                ' Departments are copied into a fresh List(Of String) in source order.
                Dim lstDepartments As New List(Of String)

                For j As Integer = 0 To stfMember.SiteInfo(strSiteCode).Departments.Count - 1
                    lstDepartments.Add(stfMember.SiteInfo(strSiteCode).Departments(j))
                Next
                .Departments = lstDepartments
                .DispName = stfMember.SiteInfo(strSiteCode).DispName
                ' Each min/max hours pair has a Set flag and a Value, and they are carried across
                ' unchanged as a Do flag plus a number. A Value is copied even when Set is False,
                ' so readers should test the Do flag first.
                .DoMinHours = stfMember.MinHours.Set
                .MinHoursValue = stfMember.MinHours.Value
                .DoLimitHours = stfMember.MaxHours.Set
                .LimitHoursValue = stfMember.MaxHours.Value
                .AlwaysShowOnEOD = stfMember.SiteInfo(strSiteCode).AlwaysShowOnEOD

                ' Rebuilds the shift template hierarchy of week, days and splits level by level.
                ' Each level gets a new list before its loop, so a member with no templates ends
                ' up with an empty list rather than Nothing.
                .ShiftTemplate = New List(Of clStaffExt.clShiftTemplate)
                For intTemplateCount As Integer = 0 To stfMember.SiteInfo(strSiteCode).ShiftTemplates.Count - 1
                    Dim entSTAFFxSITETemplate As New clStaffExt.clShiftTemplate
                    With entSTAFFxSITETemplate
                        .TemplateWeekNumber = stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Week
                        .Days = New List(Of clStaffExt.clDay)
                        For I As Integer = 0 To stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Days.Count - 1
                            Dim entDay As New clStaffExt.clDay

                            With entDay
                                ' DayIndex is the day's position in the source Days list, so a
                                ' template whose Days holds 7 entries yields DayIndex values 0 to
                                ' 6 in that order. No day number is read from the source.
                                .DayIndex = I
                                .Splits = New List(Of clStaffExt.clSplit)
                                For X As Integer = 0 To stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Days(I).Splits.Count - 1
                                    Dim entSplit As New clStaffExt.clSplit
                                    With entSplit
                                        .Department = stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Days(I).Splits(X).Department
                                        .Role = stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Days(I).Splits(X).Role
                                        ' Span is written into, not created, so a newly
                                        ' constructed clSplit must already carry a Span object for
                                        ' these assignments to work.
                                        With .Span
                                            ' Start and end times are rebuilt as new clTime values
                                            ' from hour and minute only. For example, a source
                                            ' start of 09:30 becomes clTime(9, 30), and any
                                            ' seconds in the source are dropped.
                                            .StartTime = New clTime(stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Days(I).Splits(X).Span.StartTime.Hour,
                                                                    stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Days(I).Splits(X).Span.StartTime.Minute)
                                            .EndTime = New clTime(stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Days(I).Splits(X).Span.EndTime.Hour,
                                                                  stfMember.SiteInfo(strSiteCode).ShiftTemplates(intTemplateCount).Days(I).Splits(X).Span.EndTime.Minute)
                                        End With
                                    End With
                                    .Splits.Add(entSplit)
                                Next
                            End With

                            .Days.Add(entDay)
                        Next
                    End With
                    .ShiftTemplate.Add(entSTAFFxSITETemplate)
                Next

                ' Location IDs are copied one at a time into a new integer list, keeping the
                ' source order.
                .LocIDs = New List(Of Integer)
                For intLocIDCount As Integer = 0 To stfMember.SiteInfo(strSiteCode).LocIDs.Count - 1
                    .LocIDs.Add(stfMember.SiteInfo(strSiteCode).LocIDs(intLocIDCount))
                Next

                .EmployeeQualifications = New List(Of clStaffExt.clEmployeeQualifications)
                ' Qualifications are read as a keyed collection. The loop walks Keys by position
                ' and then looks up each entry by its key, so the output order follows the source
                ' collection's key order.
                For intQualCount As Integer = 0 To stfMember.SiteInfo(strSiteCode).Qualifications.Count - 1
                    Dim entEmployeeQualification As New clStaffExt.clEmployeeQualifications

                    With entEmployeeQualification

                        Dim strQualCode As String = stfMember.SiteInfo(strSiteCode).Qualifications.Keys(intQualCount)
                        .QualificationCode = strQualCode
                        ' Each date is copied only when its Set flag is True. Otherwise the result
                        ' is Nothing, the default of the property's type, so an unset date cannot
                        ' be told apart from that default.
                        .QualificationAttained = If(stfMember.SiteInfo(strSiteCode).Qualifications(strQualCode).Attained.Set, stfMember.SiteInfo(strSiteCode).Qualifications(strQualCode).Attained.Value, Nothing)
                        .QualificationExpire = If(stfMember.SiteInfo(strSiteCode).Qualifications(strQualCode).Expiry.Set, stfMember.SiteInfo(strSiteCode).Qualifications(strQualCode).Expiry.Value, Nothing)

                    End With

                    .EmployeeQualifications.Add(entEmployeeQualification)
                Next

                .ExcludeFromBudget = stfMember.SiteInfo(strSiteCode).ExcludeFromBudget
                ' Unlike the site fields around it, this flag is taken from the member itself
                ' rather than from SiteInfo.
                .hideFromNonAdminUsers = stfMember.HideFromNonAdminUsers

                .ShiftTemplateStartDate = stfMember.SiteInfo(strSiteCode).ShiftTemplateStartDate

            End With

            Return entMember
        End Function

        ''' <summary>
        ''' Returns the position of the first item whose MobileNo equals the given string, or -1
        ''' when none does. Terminated members are not skipped here, unlike IndexOf with
        ''' IncludeTerminated False.
        ''' </summary>
        Public Function IndexOfMobileNo(ByVal StaffList As ObsaTo.Core.StaffList, ByVal MobileNo As String) As Integer

            Dim intReturn As Integer = -1
            For I As Integer = 0 To StaffList.Items.Count - 1
                If StaffList.Items(I).MobileNo = MobileNo Then
                    intReturn = I
                    Exit For
                End If
            Next

            Return intReturn
        End Function

        ''' <summary>
        ''' Builds a name for a staff code looked up in a list. The lookup passes IncludeTerminated
        ''' True, so terminated members still resolve to a name. When the code is not found at all,
        ''' the result is the terminated prefix followed by the raw code, and
        ''' outExternallyPayrollCode is left as the caller passed it.
        ''' </summary>
        Public Function StaffName(ByVal SiteCode As String,
                                  ByVal stfUse As ObsaTo.Core.StaffList,
                                  ByVal UseDisplayName As Boolean,
                                  ByVal ShowSurnameLast As Boolean,
                                  ByVal StaffCode As String,
                                  ByVal IsUseXero As Boolean,
                                  ByVal IsPayroll As Boolean,
                                  Optional ForceSurnameLast As Boolean = False,
                                  Optional ForceSurnameFirst As Boolean = False,
                                  Optional ByRef outExternallyPayrollCode As String = "",
                                  Optional IncludePayrollCode As Boolean = False,
                                  Optional ParallelPayrun As Boolean = False) As String

            Dim intStaffMember As Integer = IndexOf(stfUse, StaffCode, True)

            ' This default is what gets returned when no member matches, because the branches
            ' below only overwrite it on a successful lookup.
            StaffName = constPrefixTerminated & StaffCode

            If intStaffMember <> -1 Then
                ' ParallelPayrun decides which of the member's two payroll codes is returned
                ' through the ByRef parameter. It does not change the name itself.
                If ParallelPayrun Then
                    outExternallyPayrollCode = stfUse.Items(intStaffMember).ParallelPayrollCode
                Else
                    outExternallyPayrollCode = stfUse.Items(intStaffMember).ExternalPayrollCode
                End If

                Dim txtPrefix As String = ""

                ' A terminated member gets the same prefix as an unknown code, so both cases show
                ' up marked in the resulting text.
                If stfUse.Items(intStaffMember).IsTerminated = True Then
                    txtPrefix = constPrefixTerminated
                End If

                ' ForceSurnameLast is tested first, so it wins when both force flags are True.
                ' FullName's third argument is True for surname first. The plain branch therefore
                ' passes Not ShowSurnameLast: with ShowSurnameLast True and no force flag, it
                ' passes False.
                If ForceSurnameLast = True Then
                    StaffName = txtPrefix & modAPIStaffListItem.FullName(SiteCode,
                                                                         stfUse.Items(intStaffMember),
                                                                         False,
                                                                         UseDisplayName,
                                                                         IsUseXero,
                                                                         IsPayroll,
                                                                         IncludePayrollCode,
                                                                         False,
                                                                         False,
                                                                         False)
                ElseIf ForceSurnameFirst = True Then
                    StaffName = txtPrefix & modAPIStaffListItem.FullName(SiteCode,
                                                                         stfUse.Items(intStaffMember),
                                                                         True,
                                                                         UseDisplayName,
                                                                         IsUseXero,
                                                                         IsPayroll,
                                                                         IncludePayrollCode,
                                                                         False,
                                                                         False,
                                                                         False)
                Else
                    ' The three trailing False arguments are the same in every branch, so only the
                    ' third argument varies between them.
                    StaffName = txtPrefix & modAPIStaffListItem.FullName(SiteCode,
                                                                         stfUse.Items(intStaffMember),
                                                                         Not ShowSurnameLast,
                                                                         UseDisplayName,
                                                                         IsUseXero,
                                                                         IsPayroll,
                                                                         IncludePayrollCode,
                                                                         False,
                                                                         False,
                                                                         False)

                End If

            End If

        End Function

        ''' <summary>
        ''' Does the same naming as the list overload for a member the caller already holds, so no
        ''' lookup happens and there is no not-found result. stfMember must therefore be a real
        ''' item, and the ByRef payroll code is always assigned.
        ''' </summary>
        Public Function StaffName(ByVal SiteCode As String,
                                  ByVal stfMember As ObsaTo.Core.StaffListItem,
                                  ByVal UseDisplayName As Boolean,
                                  ByVal ShowSurnameLast As Boolean,
                                  ByVal StaffCode As String,
                                  ByVal IsUseXero As Boolean,
                                  ByVal IsPayroll As Boolean,
                                  Optional ForceSurnameLast As Boolean = False,
                                  Optional ForceSurnameFirst As Boolean = False,
                                  Optional ByRef outExternallyPayrollCode As String = "",
                                  Optional IncludePayrollCode As Boolean = False,
                                  Optional ParallelPayrun As Boolean = False) As String

            If ParallelPayrun Then
                outExternallyPayrollCode = stfMember.ParallelPayrollCode
            Else
                outExternallyPayrollCode = stfMember.ExternalPayrollCode
            End If

            Dim txtPrefix As String = ""
            If stfMember.IsTerminated = True Then
                txtPrefix = constPrefixTerminated
            End If

            ' Precedence matches the list overload: ForceSurnameLast, then ForceSurnameFirst, then
            ' the inverse of ShowSurnameLast as FullName's surname-first flag.
            If ForceSurnameLast = True Then
                StaffName = txtPrefix & modAPIStaffListItem.FullName(SiteCode,
                                                                     stfMember,
                                                                     False,
                                                                     UseDisplayName,
                                                                     IsUseXero,
                                                                     IsPayroll,
                                                                     IncludePayrollCode,
                                                                     False,
                                                                     False,
                                                                     False)
            ElseIf ForceSurnameFirst = True Then
                StaffName = txtPrefix & modAPIStaffListItem.FullName(SiteCode,
                                                                     stfMember,
                                                                     True,
                                                                     UseDisplayName,
                                                                     IsUseXero,
                                                                     IsPayroll,
                                                                     IncludePayrollCode,
                                                                     False,
                                                                     False,
                                                                     False)
            Else
                StaffName = txtPrefix & modAPIStaffListItem.FullName(SiteCode,
                                                                     stfMember,
                                                                     Not ShowSurnameLast,
                                                                     UseDisplayName,
                                                                     IsUseXero,
                                                                     IsPayroll,
                                                                     IncludePayrollCode,
                                                                     False,
                                                                     False,
                                                                     False)
            End If

        End Function

        ''' <summary>
        ''' Returns the index of the first item whose Code matches. When IncludeTerminated is False,
        ''' a terminated match is passed over and the scan continues, so a later non-terminated item
        ''' with the same code can be returned instead. Termination is judged by
        ''' modAPIStaffListItem.IsTerminated.
        ''' </summary>
        Public Function IndexOf(ByVal StaffList As ObsaTo.Core.StaffList,
                                ByVal StaffCode As String,
                                ByVal IncludeTerminated As Boolean) As Integer
            ' Assigning the function name sets the value returned if the loop finishes without
            ' hitting a Return.
            IndexOf = -1

            For I As Integer = 0 To StaffList.Items.Count - 1
                If (StaffList.Items(I).Code) = StaffCode Then

                    If IncludeTerminated Then
                        Return I
                    End If

                    If modAPIStaffListItem.IsTerminated(StaffList.Items(I)) = False Then
                        Return I
                    End If
                End If
            Next

        End Function

        ''' <summary>
        ''' Same search over a StaffListWithStates, but termination is read straight from each
        ''' item's IsTerminated property instead of through the modAPIStaffListItem helper.
        ''' </summary>
        Public Function IndexOf(ByVal StaffList As ObsaTo.Core.StaffListWithStates,
                                ByVal StaffCode As String,
                                ByVal IncludeTerminated As Boolean) As Integer
            IndexOf = -1

            For I As Integer = 0 To StaffList.Items.Count - 1
                If StaffList.Items(I).Code = StaffCode Then

                    If IncludeTerminated Then
                        Return I
                    ElseIf StaffList.Items(I).IsTerminated = False Then
                        Return I
                    End If
                End If
            Next

        End Function

        ''' <summary>
        ''' Same search over a plain list of items. A duplicate code behaves as in the other
        ''' overloads: with IncludeTerminated False, a terminated first entry is skipped in favour
        ''' of a later live one.
        ''' </summary>
        Public Function IndexOf(ByVal StaffList As List(Of ObsaTo.Core.StaffListItem),
                                ByVal StaffCode As String,
                                ByVal IncludeTerminated As Boolean) As Integer

            For I As Integer = 0 To StaffList.Count - 1
                If StaffList(I).Code = StaffCode Then

                    If IncludeTerminated Then
                        Return I
                    End If

                    If modAPIStaffListItem.IsTerminated(StaffList(I)) = False Then
                        Return I
                    End If
                End If
            Next

            ' Reached only when no item matched under the terminated rule, giving the same -1
            ' sentinel as the other overloads.
            Return -1

        End Function

    End Module
End Namespace
