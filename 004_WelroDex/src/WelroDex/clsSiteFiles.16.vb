' Converts legacy staff records into the newer Core.StaffList model. The legacy data comes as a
' clStaff collection plus a clStaffExt that supplies extra per-member settings, looked up by staff
' code or by record. Each member that has at least one site becomes a StaffListItem. Its rates,
' per-site details, shift templates and qualifications are copied across, then central overrides
' are applied, then personal and pay fields. The conversion relies on the class's SiteCode, and it
' registers each member's long staff code through AddToStaffCodeMappings as it goes.
Imports System.Reflection
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clsSiteFiles
    Public Function _ConvertV0StafflistToV2(V1Stafflist As clStaff, v1staffExt As clStaffExt) As Core.StaffList

        ' Built fresh and returned. Only the Items collection is populated here, one entry per
        ' legacy member that has a site.
        Dim newStafflist As New StaffList
        Dim staffii As Integer

        With newStafflist
            .Items = New Core.APICustomMongoList(Of Core.StaffListItem)

            ' Walks the legacy list by index. An empty list skips the loop and returns a StaffList
            ' with an empty Items collection.
            For staffii = 0 To V1Stafflist.Count - 1
                Dim oldone = V1Stafflist(staffii)

                Dim newMember As New Core.StaffListItem
                Dim assignedSite As String = SiteCode
                ' Members with no sites are skipped entirely and never reach Items, so
                ' assignedSite always ends up being the member's first site.
                If V1Stafflist(staffii).Sites.Count > 0 Then
                    assignedSite = V1Stafflist(staffii).Sites(0)
                Else
                    Continue For
                End If

                With newMember
                    .AllowMobileClock = v1staffExt.AllowMobileClock(oldone.Code)

                    ' Alternate rates are keyed by the legacy Column, so each column maps to one
                    ' AltRate built from the payroll codes and rate.
                    .AltRates = New Core.APIDictionaryList(Of String, AltRate)

                    For Each j As clStaff.clAltRate In oldone.AltRates

                        Dim ar As New AltRate

                        ar.PayrollCode = j.PayrollCode
                        ar.ParallelPayrollCode = j.ParallelPayrollCode
                        ar.Rate = j.Rate
                        .AltRates(j.Column) = ar

                    Next

                    .MaxShiftsPerWeek.Set = v1staffExt.ShiftLimitPerWeekSet(oldone.Code)
                    .MaxShiftsPerWeek.Value = v1staffExt.ShiftLimitPerWeek(oldone.Code)

                    .Sites = New Core.APIUnorderedUniqueList(Of String)

                    Dim wsii As Integer
                    ' Entries equal to the literal marker string are rewritten to this site's
                    ' SiteCode inside the source record's own Sites list, so the caller's clStaff
                    ' data is changed as a side effect.
                    For wsii = 0 To oldone.Sites.Count - 1
                        If oldone.Sites(wsii) = "SITE_CODE_PLACEHOLDER" Then
                            oldone.Sites(wsii) = SiteCode
                        End If
                        .Sites.Add(oldone.Sites(wsii))
                    Next

                    ' The set of sites that receive SiteInfo can be wider than .Sites. For
                    ' example, with Sites = {"B"} and SiteCode "A", SiteInfo is filled for both
                    ' "B" and "A", while .Sites holds only "B". A member with two or more sites
                    ' gets no extra entry.
                    Dim oldStaffMemberSharedSites As New List(Of String)
                    oldStaffMemberSharedSites.AddRange(oldone.Sites)
                    If Not oldone.Sites.Contains(SiteCode) AndAlso oldone.Sites.Count = 1 Then
                        oldStaffMemberSharedSites.Add(SiteCode)
                    End If

                    ' Every site in the shared list receives the same copy of the extension data:
                    ' EOD flag, departments, display name, budget and visibility flags, location
                    ' IDs, shift templates and qualifications.
                    For staffSiteidx = 0 To oldStaffMemberSharedSites.Count - 1
                        Dim staffSite As String = oldStaffMemberSharedSites(staffSiteidx)

                        ' Copy the site details, locations, shift templates and qualifications into all staff sites.
                        If True Or assignedSite = staffSite Then

                            .SiteInfo(staffSite).AlwaysShowOnEOD = v1staffExt.AlwaysShowOnEOD(oldone.Code)

                            .SiteInfo(staffSite).Departments = New APIUnorderedUniqueList(Of String)

                            Dim dept As String
                            For Each dept In v1staffExt.GetDepartments(oldone.Code)
                                .SiteInfo(staffSite).Departments.Add(dept)
                            Next

                            .SiteInfo(staffSite).DispName = v1staffExt.DispName(oldone.Code)

                            ' The budget and clock-list flags set here are per site. They may be
                            ' replaced below when the legacy record carries central overrides.
                            .SiteInfo(staffSite).ExcludeFromBudget = v1staffExt.ExcludeFromBudget(oldone, False)

                            .SiteInfo(staffSite).HideOnClockList = v1staffExt.hideOnClockList(oldone)

                            .SiteInfo(staffSite).HideOnPrintedRoster = v1staffExt.HideOnPrintedRoster(oldone.Code)

                            ' We add the location stock location info
                            .SiteInfo(staffSite).LocIDs = New Core.APIUnorderedUniqueList(Of Long)
                            ' Location IDs go into a fresh unique list for each site, so sites do
                            ' not share one list instance.
                            For Each l In v1staffExt.LocIDs(oldone.Code)
                                .SiteInfo(staffSite).LocIDs.Add(l)
                            Next

                            ' We have a Staff Template. We will add it to all sites
                            .SiteInfo(staffSite).ShiftTemplates = New List(Of Core.ShiftTemplate)
                            ' Each legacy template is rebuilt as a new Core.ShiftTemplate rather
                            ' than referenced, so the new model holds its own objects.
                            For Each stt In v1staffExt.ShiftTemplate(oldone.Code)

                                Dim st As New Core.ShiftTemplate

                                With st
                                    .Week = stt.TemplateWeekNumber

                                    ' Copies exactly seven days, indexes 0 to 6. The source
                                    ' template's Days therefore needs at least seven entries.
                                    For dd = 0 To 6
                                        .Days(dd) = New Core.ShiftTemplate.Day

                                        For Each sp In stt.Days(dd).Splits
                                            Dim s2 As New Core.ShiftTemplate.Split
                                            s2.Department = sp.Department
                                            s2.Role = sp.Role
                                            ' New Time objects are created for each split, and
                                            ' only hour and minute are copied, so the new spans
                                            ' hold their own Time values with just those two
                                            ' components.
                                            s2.Span.StartTime = New Core.Time
                                            s2.Span.EndTime = New Core.Time
                                            s2.Span.StartTime.Hour = sp.Span.StartTime.Hour
                                            s2.Span.StartTime.Minute = sp.Span.StartTime.Minute

                                            s2.Span.EndTime.Hour = sp.Span.EndTime.Hour
                                            s2.Span.EndTime.Minute = sp.Span.EndTime.Minute

                                            .Days(dd).Splits.Add(s2)

                                        Next

                                    Next
                                End With

                                .SiteInfo(staffSite).ShiftTemplates.Add(st)

                            Next

                            .SiteInfo(staffSite).ShiftTemplateStartDate = v1staffExt.ShiftTemplateStartDate(oldone.Code)

                            ' and Qualification
                            .SiteInfo(staffSite).Qualifications = New APIDictionaryList(Of String, Qualification)
                            For Each qual In v1staffExt.EmployeeQualifications(oldone.Code)
                                Dim q2 As New Qualification
                                With q2
                                    .Attained = New OptionalDate
                                    ' A date equal to Nothing, the type's default, is treated as
                                    ' absent: Set stays False and Value is left at the
                                    ' OptionalDate default.
                                    .Attained.Set = qual.QualificationAttained <> Nothing
                                    If .Attained.Set Then
                                        .Attained.Value = qual.QualificationAttained
                                    End If
                                    .Expiry = New OptionalDate
                                    .Expiry.Set = qual.QualificationExpire <> Nothing
                                    If .Expiry.Set Then
                                        .Expiry.Value = qual.QualificationExpire
                                    End If
                                End With

                                ' Qualifications are keyed by QualificationCode within each site's
                                ' dictionary.
                                .SiteInfo(staffSite).Qualifications(qual.QualificationCode) = q2

                            Next
                        End If
                    Next

                    .AutoPay = oldone.AutoPay

                    .BaseHourlyRate = oldone.BaseHourlyRate

                    .CentralOverrides = New Core.CentralOverrides

                    If oldone.CentralOverrideEmailSet Then
                        newMember.Email = oldone.CentralOverrideEmailValue
                    End If

                    ' Runs after the per-site loop so that, when set, the central budget and
                    ' clock-list overrides take precedence in every SiteInfo entry created above.
                    For siteii = 0 To newMember.SiteInfo.Count - 1
                        Dim siteKey As String = newMember.SiteInfo.Keys(siteii)
                        With newMember.SiteInfo(siteKey)
                            If oldone.CentralOverrideExcludeFromBudgetSet Then
                                .ExcludeFromBudget = oldone.CentralOverrideExcludeFromBudgetValue
                            End If
                            If oldone.CentralOverrideHideOnClockListSet Then
                                .HideOnClockList = oldone.CentralOverrideHideOnClockListValue
                            End If
                        End With
                    Next

                    If oldone.CentralOverrideHideFromNonAdminUsersSet Then
                        newMember.HideFromNonAdminUsers = oldone.CentralOverrideHideFromNonAdminUsersValue

                    End If

                    If oldone.CentralOverrideLimitHoursSet Then
                        newMember.MaxHours.Set = oldone.CentralOverrideMinHoursCheckValue
                        newMember.MaxHours.Value = oldone.CentralOverrideLimitHoursValue
                    End If
                    If oldone.CentralOverrideMinHoursSet Then
                        newMember.MinHours.Set = oldone.CentralOverrideMinHoursCheckValue
                        newMember.MinHours.Value = oldone.CentralOverrideMinHoursValue
                    End If

                    If oldone.CentralOverrideMobileSet Then
                        newMember.MobileNo = oldone.CentralOverrideMobileValue

                    End If

                    .ClockWithPassword = v1staffExt.ClockWithPassword(oldone.Code)

                    ' The legacy short code is converted to its long string form and recorded in
                    ' the class's code mappings before it is stored on the new item.
                    Dim longCode As String = StaffCodeToLongStr(oldone.Code)
                    AddToStaffCodeMappings(oldone.Code, longCode)
                    ' The staff code is written by reflection into a non-public instance field. If
                    ' no field with that name exists, GetField returns Nothing and SetValue throws
                    ' a NullReferenceException.
                    GetType(Core.StaffListItem).GetField("STAFF_CODE_FIELD_PLACEHOLDER", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(newMember, longCode)

                    .CostCentre = oldone.CostCentre

                    .DefaultAllows = New Core.APIDictionaryList(Of String, Single)
                    Dim da As clStaff.clDefAllow
                    ' Default allowances are stored as name-to-amount pairs taken from the raw
                    ' legacy list.
                    For Each da In oldone.rawDefAllows
                        .DefaultAllows(da.Name) = da.Amount
                    Next

                    .NotAllowed = New Core.APIUnorderedUniqueList(Of String)
                    Dim ena As String
                    For Each ena In oldone.rawNotEnt
                        .NotAllowed.Add(ena)
                    Next

                    .DOB = New OptionalDate

                    ' The DOB counts as known only when the record is not flagged UnknownDOB and
                    ' the date is neither 1 Jan 1900 nor DateTime.MinValue. For example, a DOB of
                    ' 1900-01-01 gives Set = False.
                    .DOB.Set = Not oldone.UnknownDOB AndAlso oldone.DOB <> New DateTime(1900, 1, 1) AndAlso oldone.DOB <> DateTime.MinValue

                    ' The value is copied even when Set is False, so an unset DOB still carries
                    ' the legacy date.
                    .DOB.Value = oldone.DOB

                    .Email = v1staffExt.Email(oldone)

                    .ExternalPayrollCode = oldone.ExternalPayrollCode

                    .ExternalPayrollLoc = oldone.TABSLoc

                    .FirstName = oldone.FirstName

                    .FixedHours = oldone.FixedHours

                    .Gender = oldone.Gender

                    .HideFromNonAdminUsers = v1staffExt.hideFromNonAdminUsers(oldone)
                    .HideOnReports = oldone.HideOnReports

                    .HideOnTimesheet = oldone.DoNotShowOnTimesheet

                    .IsContractor = oldone.IsContractor

                    .IsNonPayroll = oldone.IsNonPayrollEntry

                    .KeyTagID = v1staffExt.KeyTagID(oldone.Code)

                    .LengthofWorkDayForLeave = oldone.LengthofWorkDayForLeave

                    .ManualMins = oldone.ManualMins

                    ' MaxHours and MinHours are replaced with new OptionalSingle objects and
                    ' filled from the extension data's limit checks and values.
                    .MaxHours = New Core.OptionalSingle
                    .MaxHours.Set = v1staffExt.DoLimitHours(oldone)
                    .MaxHours.Value = v1staffExt.LimitHoursValue(oldone)

                    .MinHours = New Core.OptionalSingle
                    .MinHours.Set = v1staffExt.DoMinHours(oldone)
                    .MinHours.Value = v1staffExt.MinHoursValue(oldone)

                    .MobileClockPassword = v1staffExt.MobileClockPassword(oldone.Code)

                    .MobileClockUsername = v1staffExt.MobileClockUsername(oldone.Code)

                    .MobileNo = v1staffExt.MobileNo(oldone)

                    .Password = v1staffExt.Password(oldone.Code)

                    .PayGroup = oldone.PayGroup

                    .PayLevel = oldone.PayLevel

                    ' Pay level adjustment starts out empty and unset for every member rather than
                    ' being carried over from the legacy record.
                    .PayLevelAdjust = ""
                    .PayLevelAdjustDate = New OptionalDate
                    .PayLevelAdjustDate.Set = False
                    .PayLevelAdjustDate.Value = Nothing

                    .RateLastTS = v1staffExt.RateLastTS(oldone.Code)

                    .EmailLastTS = v1staffExt.EmailLastTS(oldone.Code)

                    ' The Set flags come straight from the legacy StartDateSet and TermDateSet,
                    ' and the dates are copied whether or not those flags are true.
                    .StartDate.Set = oldone.StartDateSet
                    .StartDate.Value = oldone.StartDate

                    .Surname = oldone.Surname

                    .TerminationDate.Set = oldone.TermDateSet
                    .TerminationDate.Value = oldone.TermDate

                    .UseManualMins = oldone.UseManualMins

                    .UseLogBook = oldone.UseLogBook

                    .OverrideOvertimeHours = oldone.OverrideOvertimeHours
                End With

                ' The member is added only after every field has been filled in, so Items never
                ' holds a partly converted entry.
                .Items.Add(newMember)
            Next
        End With

        ' Items follows the legacy list's order, with the members that had no sites left out.
        Return newStafflist

    End Function


End Class

End Namespace
