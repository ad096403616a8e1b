' Merges rows from a staff import into an in-memory staff list for one site and then saves that
' list. AddStaffMember_NewTABS walks each row and switches on its first column: one action adds a
' brand-new staff member, another updates an existing one in place, a third queues a termination
' for later handling, a fourth is ignored, and any other value stops the import. Existing staff
' are matched either by external payroll code at the same location or by staff code. Which columns
' are read depends on the configured payroll format. Onboarding records for the site are loaded
' once, finalised when a row matches them, and their mobile and next-of-kin details are copied in
' bureau mode. WriteStaffAPI2_0 saves the list at the end of the run and also when the user
' chooses to stop early.
Imports WelroDex.StaffUtilsv2_0
Imports ObsaTo.Core
Imports WelroDex.MessageBox
Imports System.IO
Imports WelroDex.modEnums
Imports WelroDex.Sqlite_ApproveForPayroll
Imports WelroDex.Staff_OnBoarding
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports Helpers
Imports OnBoardingSupport
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    Private PinCode As clGarviDexSettings

    ''' <summary>
    ''' Row columns used: 0 action, 1 full site name, 2 external payroll code, 3 surname, 4 first
    ''' name, 5 pay group, 6 base rate, 7 AutoPay flag or pay level, 8 termination date, 9
    ''' two-character day flags, 10 external payroll location, 11 date of birth, 12 location site
    ''' code, 13 staff code, 14 start date, 15 email, 16 gender, then rate columns and boolean
    ''' columns from 18. The ByRef counters and collections are added to, never reset, so the caller
    ''' must initialise them.
    ''' </summary>
    Private Function AddStaffMember_NewTABS(ByVal CurrentStaff As StaffList, ByVal NewStaff As StaffList, ByVal SiteCode As String, ByVal strStaff As List(Of String()), ByRef NoParsed As Integer, ByRef NoWritten As Integer, ByRef StaffTerminated As List(Of frmImportDelete_API.delInfo), ByRef StaffToNotImport As String) As Boolean

        ' Is -1 when the site code is unknown. The pay-group step below checks for that before it
        ' reads pay groups for a batch.
        Dim SiteIndex As Integer = GarviDex.Sites.IndexOf(SiteCode)

        Dim agilePayrollStaff As String = SiteCode
        ' Loaded once for the whole call and limited to the two listed statuses. Rows can only
        ' match onboarding records that are in one of these states.
        Dim OnboardingStaff As List(Of OnBoardingStaffInfo) = MailServices.OnboardingEmailHelper.LoadOnboardingStaff(agilePayrollStaff, New List(Of OnBoardingStaffInfo.eOnboardingStatus) From {OnBoardingStaffInfo.eOnboardingStatus.Completed_By_Employee, OnBoardingStaffInfo.eOnboardingStatus.Sent_To_Payroll})


        For i = 0 To strStaff.Count - 1

            Dim Field_Location = strStaff(i)(12)
            Dim Field_CodeStaffToImport = strStaff(i)(13)
            ' Worked case: SiteCode "ABC" and column 12 "ABC" give True, so the match goes by
            ' external payroll code at that location. Any other location falls back to matching
            ' the staff code in column 13.
            Dim bSameStaff = (Field_Location = SiteCode)

            Dim ExtPayrollCode = strStaff(i)(2)

            ' x is the index of the matched member in NewStaff, or -1 when there is no match. Each
            ' action branch below depends on it.
            Dim x = -1
            'For Meridian Alsatia we add same person to a different site. We must check both the code and the external code.
            'Otherwise the approve for payroll does not know who to update and you get a double up
            If bSameStaff Then
                x = IndexOfExternalPayrollCode(NewStaff, Field_Location, ExtPayrollCode, True, _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO, False)
            Else
                x = IndexOf(NewStaff, Field_CodeStaffToImport, True)
            End If

            Dim OnBoardInfo As OnBoardingStaffInfo = Nothing

            ' Column 15 has two uses. It is the lookup key for onboarding records by email, and it
            ' is also the email stored on the staff member for some formats.
            Dim OnboardingUUID = strStaff(i)(15)
            If OnboardingUUID <> "" Then
                OnBoardInfo = MailServices.OnboardingEmailHelper.FindOnboardingStaffByEmail(OnboardingUUID, OnboardingStaff, IsPayroll())
            End If

            ' Each row is dispatched on its action column. All actions except "-" are compared
            ' against string-table texts, so the matched values depend on that table.
            Select Case strStaff(i)(0)
                Case "-"
                    ' A match against someone already terminated before now does not count as a
                    ' re-import. Their external payroll code is cleared so that the same lookup no
                    ' longer finds them. The lookup is then repeated with False in place of True,
                    ' and x may become -1, which lets the new start go ahead.
                    If (x <> -1) Then
                        If ((WasTerminatedBefore(NewStaff.Items(x), Now)) = True) Then
                            NewStaff.Items(x).ExternalPayrollCode = ""
                            If bSameStaff Then
                                x = IndexOfExternalPayrollCode(NewStaff, Field_Location, ExtPayrollCode, False, _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO, False)
                            Else
                                x = IndexOf(NewStaff, Field_CodeStaffToImport, False)
                            End If
                        End If
                    End If
                    'termination is brought in prior to finishing off the later 2 steps therefore cannot error check at the top if x=-1 then x=-1

                    If x = -1 Then
                        ' A new-start row with no existing match but with a real date in column 8
                        ' cannot be processed. The exception leaves the function, and nothing is
                        ' written for this call.
                        If (IsDate(strStaff(i)(8)) = True) Then
                            Throw New Exception("This staff is no longer in BridaTo but there is a termination date listed. Please contact BridaTo support.")
                        End If
                    End If

                    If x <> -1 Then
                        ' When a match already exists, choosing No saves the list built so far and
                        ' stops with False. Choosing Yes records the name in StaffToNotImport and
                        ' skips the row, so no duplicate is added.
                        If (MessageBox.Show(Me, "This staff member has already been imported (code " & strStaff(i)(4) & " " & strStaff(i)(3) & " is in BridaTo as " & NewStaff.Items(x).Surname & ", " & NewStaff.Items(x).FirstName & "). This import file indicates that this staff member is a brand new start. Did you mean to apply their terminations only instead and bring in their staff code from BridaTo instead (Note:this option will also retrieve current staff data from BridaTo, not just terminations)", "Warning", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No) Then
                            WriteStaffAPI2_0(Me, SiteCode, False, CurrentStaff, NewStaff, False, False)
                            Return False
                        Else

                            ' Every entry ends with a newline, and a further newline is inserted
                            ' before each later entry. Entries are therefore separated by a blank
                            ' line.
                            If StaffToNotImport <> "" Then StaffToNotImport &= vbNewLine
                            StaffToNotImport &= strStaff(i)(4) & " " & strStaff(i)(3) & " has been reactivated earlier" & vbNewLine
                            Continue For

                        End If
                    End If

                    ' The new member starts with only this site and the trimmed external payroll
                    ' code. The fields below are filled according to the payroll format.
                    Dim NewStaffMem As New StaffListItem

                    NewStaffMem.Sites.Add(SiteCode)
                    NewStaffMem.ExternalPayrollCode = ExtPayrollCode.Trim

                    NewStaffMem.Surname = strStaff(i)(3)
                    NewStaffMem.FirstName = strStaff(i)(4)
                    NewStaffMem.PayGroup = strStaff(i)(5)
                    NewStaffMem.BaseHourlyRate = strStaff(i)(6)


                    'Employee losing monday for 0.6 employees sum of split shift date. 
                    If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS AndAlso strStaff(i)(9).Length = 2 Then
                        Select Case (strStaff(i)(9).Substring(0, 1))
                            Case "X"
                                NewStaffMem.NotAllowed(DayOfWeek.Monday) = True
                            Case "."
                                NewStaffMem.NotAllowed(DayOfWeek.Monday) = False
                            Case Else

                        End Select
                        Select Case (strStaff(i)(9).Substring(1, 1))
                            Case "X"
                                NewStaffMem.NotAllowed(DayOfWeek.Tuesday) = True
                            Case "."
                                NewStaffMem.NotAllowed(DayOfWeek.Tuesday) = False
                            Case Else

                        End Select
                    ElseIf _softwareSettings.PayrollFormat <> enmPayrollFormat.FLAREHR Then
                        ' Outside the TABS-with-day-flags case, AutoPay is set only when column 7
                        ' is exactly "U". FLAREHR uses column 7 as a pay level instead.
                        NewStaffMem.AutoPay = (strStaff(i)(7) = "U")
                    End If
                    Select Case _softwareSettings.PayrollFormat
                        Case enmPayrollFormat.SUN_SYSTEMS
                        Case enmPayrollFormat.TABS
                            NewStaffMem.ExternalPayrollLoc = strStaff(i)(10)
                    End Select
                    ' A date of birth that cannot be assigned does not reject the row; the date is
                    ' simply marked as not set.
                    Try
                        NewStaffMem.DOB.Value = strStaff(i)(11)
                        NewStaffMem.DOB.Set = True
                    Catch
                        NewStaffMem.DOB.Set = False
                    End Try

                    ' Start-date assignment errors for these formats are swallowed. StartDate then
                    ' keeps whatever state the new item began with.
                    If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
                        Try
                            If strStaff(i)(14) <> "" Then
                                NewStaffMem.StartDate.Value = strStaff(i)(14)
                                NewStaffMem.StartDate.Set = True
                            Else
                                NewStaffMem.StartDate.Set = False
                            End If
                        Catch
                        End Try
                    End If


                    Dim strPayGroup As String
                    ' Only Case Else exists, so the batch always starts as this site's own
                    ' PayGroupBatch.
                    Select Case _softwareSettings.PayrollFormat
                        Case Else
                            strPayGroup = GarviDex.Sites(SiteIndex).PayGroupBatch
                    End Select

                    'Get the external pay group from the main site to use on the other satellite sites that pay into it
                    If GarviDex.Sites(SiteIndex).SeparatePayrollForMainSite <> "" Then
                        Dim nTempSite = GarviDex.Sites.IndexOf(GarviDex.Sites(SiteIndex).SeparatePayrollForMainSite)
                        If nTempSite <> -1 Then
                            strPayGroup = GarviDex.Sites(nTempSite).PayGroupBatch
                        End If
                    End If

                    ' Pay groups are read for that batch only when batches are in use and a
                    ' batch name was found. Otherwise they are read with an empty name.
                    If (GarviDex.UsePayGroupBatches = True) AndAlso (SiteIndex <> -1) AndAlso (strPayGroup <> "") Then
                        ' Runs once for every new-start row, before the alternate-rate import step
                        ' further down.
                        CentralisedReadPayGroups(strPayGroup)
                    Else
                        CentralisedReadPayGroups("")
                    End If

                    ' FLAREHR, ASCENDER and Approve_For_Payroll take the email from column 15 and
                    ' set the email override flag only when the column is not blank. FLAREHR also
                    ' takes its pay level from column 7, and FLAREHR and ASCENDER take gender from
                    ' column 16.
                    If _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.Approve_For_Payroll Then
                        If strStaff(i)(15) <> "" Then
                            NewStaffMem.CentralOverrides.Email = True
                            NewStaffMem.Email = strStaff(i)(15).Trim
                        Else
                            NewStaffMem.CentralOverrides.Email = False
                        End If

                        If _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR Then
                            NewStaffMem.PayLevel = strStaff(i)(7)
                        End If

                        If _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
                            NewStaffMem.Gender = strStaff(i)(16)
                        End If
                    End If
                    ' Approve_For_Payroll takes the start date only when column 14 has a value. A
                    ' blank column leaves StartDate untouched instead of clearing it.
                    If _softwareSettings.PayrollFormat = enmPayrollFormat.Approve_For_Payroll Then
                        If strStaff(i)(15) <> "" Then
                            NewStaffMem.CentralOverrides.Email = True
                            NewStaffMem.Email = strStaff(i)(15).Trim
                        Else
                            NewStaffMem.CentralOverrides.Email = False
                        End If
                        If strStaff(i)(14) <> "" Then
                            NewStaffMem.StartDate.Value = strStaff(i)(14)
                            NewStaffMem.StartDate.Set = True
                        End If
                    End If

                    If _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then

                        ' Rate columns start at 18, and only positive values are stored, keyed by
                        ' column name. Example: with three rate names, columns 18 to 20 are rates
                        ' and boolean flags start at column 21. A non-numeric value makes CDbl
                        ' throw, which ends the whole call.
                        For j = 0 To RateColumnNames.Count - 1
                            If CDbl(strStaff(i)(18 + j)) > 0 Then
                                NewStaffMem.AltRates(RateColumnNames.Item(j)).Rate = CSng(strStaff(i)(18 + j))
                            End If
                        Next

                        ' The list is rebuilt from scratch, so after this loop NotAllowed holds
                        ' exactly the boolean columns whose value is False.
                        NewStaffMem.NotAllowed.Clear()


                        For j = 0 To BooleanColumnNames.Count - 1
                            If CBool(strStaff(i)(18 + RateColumnNames.Count + j)) = False Then
                                NewStaffMem.NotAllowed.Add(BooleanColumnNames(j))
                            End If
                        Next

                    End If

                    ' A matched onboarding record is marked Finalised and saved through
                    ' SendStaffEmail. Only in payroll-bureau mode are the member's payroll flag,
                    ' mobile number and next-of-kin copied across.
                    If Not OnBoardInfo Is Nothing Then
                        OnBoardInfo.OnBoardingStatus = Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus.Finalised
                        SportalHelpers.SendStaffEmail(OnBoardInfo.PinCode, OnBoardInfo, OnBoardingConfig.eUpdateactions.Save)
                        If GarviDex.CentralisedPayrollBureau = True AndAlso GarviDex.ThisLocationIsPayrollBureau Then
                            NewStaffMem.IsNonPayroll = False
                            NewStaffMem.MobileNo = OnBoardInfo.MobileNumber

                            If SportalHelpers.LoadOnBoardingConfig(agilePayrollStaff).Collect_NOK Then
                                Dim c As New Contact
                                c.Address = OnBoardInfo.NOKContactInfo.ContactAddress
                                c.Email = OnBoardInfo.NOKContactInfo.ContactEmail
                                c.Mobile = OnBoardInfo.NOKContactInfo.ContactMobile
                                c.Name = OnBoardInfo.NOKContactInfo.Contactname
                                c.Phone = OnBoardInfo.NOKContactInfo.ContactPhoneNumber
                                c.Relation = OnBoardInfo.NOKContactInfo.ContactRelationship

                                ' For a new member, any existing contacts are replaced by the
                                ' single next-of-kin contact.
                                NewStaffMem.Contacts.Clear()
                                NewStaffMem.Contacts.Add(c)
                            End If
                        End If
                    End If

                    ' If the alternate-rate import returns False, the row is dropped. The member
                    ' is not added and NoParsed is not increased.
                    If ImportHelpers.ImportStaffListAltRates(SiteCode, _selectedPayGroup, Me, NewStaffMem, GarviDex.GetFullSiteName(SiteCode)) = False Then Continue For
                    NewStaff.Items.Add(NewStaffMem)
                    NoParsed += 1

                ' This action updates an existing member. With no match, the user either stops the
                ' import, which saves the list and returns False, or skips the row and has the
                ' name recorded in StaffToNotImport.
                Case StringTable.StringTable.GetMessageText(320362)
                    If x = -1 Then
                        If (MessageBox.Show(Me, StringTable.StringTable.GetMessageText(338004) & strStaff(i)(4) & " " & strStaff(i)(3) & StringTable.StringTable.GetMessageText(344714), "Warning", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No) Then
                            WriteStaffAPI2_0(Me, SiteCode, False, CurrentStaff, NewStaff, False, False)
                            Return False
                        Else

                            If StaffToNotImport <> "" Then StaffToNotImport &= vbNewLine
                            StaffToNotImport &= strStaff(i)(4) & " " & strStaff(i)(3) & " has been reactivated earlier" & vbNewLine
                            Continue For

                        End If
                    End If

                    With NewStaff.Items(x)
                        ' A termination on the matched member is cleared first. Only the ASCENDER
                        ' branch below can set it again.
                        .TerminationDate.Set = False

                        ' ASCENDER finds the site by the code in column 12; other formats use the
                        ' full site name in column 1. When no site is found, none of the member's
                        ' fields are updated.
                        Dim nSiteIndex As Integer = -1
                        If _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
                            nSiteIndex = GarviDex.Sites.IndexOf(strStaff(i)(12))
                        Else
                            nSiteIndex = GarviDex.Sites.IndexOfFullSiteName(strStaff(i)(1))
                        End If

                        If nSiteIndex <> -1 Then
                            Dim strSiteName As String = GarviDex.Sites(nSiteIndex).SiteName
                            If bSameStaff Then
                                ' For the same location, every copy of the site name is removed
                                ' and one copy is appended, unless that name is already first in
                                ' the list. Example: ["X","Y","Y"] with "Y" becomes ["X","Y"]. For
                                ' another location, the name is only added if it is missing.
                                If .Sites.Count = 0 OrElse .Sites(0) <> strSiteName Then
                                    For k = .Sites.Count - 1 To 0 Step -1
                                        If .Sites(k) = strSiteName Then
                                            .Sites.RemoveAt(k)
                                        End If
                                    Next
                                    .Sites.Add(strSiteName)
                                End If
                            ElseIf Not .Sites.Contains(strSiteName) Then
                                .Sites.Add(strSiteName)
                            End If

                            .Surname = strStaff(i)(3)
                            .FirstName = strStaff(i)(4)

                            Dim strCurrentPayGroup As String = .PayGroup
                            ' The imported pay group replaces the current one unless the current
                            ' one starts with either string-table prefix. Those groups keep their
                            ' value across imports.
                            If Not strCurrentPayGroup.StartsWith(StringTable.StringTable.GetMessageText(344962)) AndAlso Not strCurrentPayGroup.StartsWith(StringTable.StringTable.GetMessageText(344972)) Then
                                .PayGroup = strStaff(i)(5)
                            End If
                            .BaseHourlyRate = strStaff(i)(6)

                            ' For existing staff, the day flags work on string-table entries in
                            ' NotAllowed: "X" removes the day's entry and "." adds it, with no
                            ' duplicates. Other characters leave it unchanged.
                            If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS AndAlso strStaff(i)(9).Length = 2 Then
                                Select Case (strStaff(i)(9).Substring(0, 1))
                                    Case "X"
                                        If .NotAllowed.Contains(StringTable.StringTable.GetMessageText(22736)) Then
                                            .NotAllowed.Remove(StringTable.StringTable.GetMessageText(22736))
                                        End If
                                    Case "."
                                        If Not .NotAllowed.Contains(StringTable.StringTable.GetMessageText(22736)) Then
                                            .NotAllowed.Add(StringTable.StringTable.GetMessageText(22736))
                                        End If
                                End Select
                                Select Case (strStaff(i)(9).Substring(1, 1))
                                    Case "X"
                                        If .NotAllowed.Contains(StringTable.StringTable.GetMessageText(344690)) Then
                                            .NotAllowed.Remove(StringTable.StringTable.GetMessageText(344690))
                                        End If
                                    Case "."
                                        If Not .NotAllowed.Contains(StringTable.StringTable.GetMessageText(344690)) Then
                                            .NotAllowed.Add(StringTable.StringTable.GetMessageText(344690))
                                        End If
                                End Select
                            ElseIf _softwareSettings.PayrollFormat <> enmPayrollFormat.FLAREHR AndAlso _softwareSettings.PayrollFormat <> enmPayrollFormat.ASCENDER Then
                                ' AutoPay is left alone for FLAREHR and ASCENDER. Any other format
                                ' that did not take the TABS day-flag branch sets it from column
                                ' 7.
                                .AutoPay = (strStaff(i)(7) = "U")
                            End If

                            If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS Then
                                .ExternalPayrollLoc = strStaff(i)(10)
                            End If

                            Try
                                .DOB.Value = strStaff(i)(11)
                                .DOB.Set = True
                            Catch
                                .DOB.Set = False
                            End Try

                            ' For TABS and FLAREHR, a blank column 14 clears the start date.
                            ' ASCENDER does not touch the start date in this branch.
                            If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR Then
                                If strStaff(i)(14) <> "" Then
                                    .StartDate.Value = strStaff(i)(14)
                                    .StartDate.Set = True
                                Else
                                    .StartDate.Set = False
                                End If
                            End If

                            If _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
                                If strStaff(i)(15) <> "" Then
                                    .CentralOverrides.Email = True
                                    .Email = strStaff(i)(15).Trim
                                Else
                                    .CentralOverrides.Email = False
                                End If

                                If _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR Then
                                    .PayLevel = strStaff(i)(7)
                                End If

                                .Gender = strStaff(i)(16)
                            End If

                            If _softwareSettings.PayrollFormat = enmPayrollFormat.Approve_For_Payroll Then
                                ' Approve_For_Payroll fills in the email only when the member has
                                ' none, so an email already stored is never overwritten by the
                                ' import.
                                If .Email = "" Then
                                    If strStaff(i)(15) <> "" Then
                                        .CentralOverrides.Email = True
                                        .Email = strStaff(i)(15).Trim
                                    Else
                                        .CentralOverrides.Email = False
                                    End If
                                End If
                                If strStaff(i)(14) <> "" Then
                                    .StartDate.Value = strStaff(i)(14)
                                    .StartDate.Set = True
                                Else
                                    .StartDate.Set = False
                                End If
                            End If

                            If _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
                                ' ASCENDER can terminate a member during an update by supplying a
                                ' date in column 8. Rates and flags are refreshed only when no
                                ' termination ends up set.
                                If strStaff(i)(8) <> "" AndAlso IsDate(strStaff(i)(8)) Then
                                    .TerminationDate.Set = True
                                    .TerminationDate.Value = strStaff(i)(8)
                                End If

                                If Not .TerminationDate.Set Then
                                    For j = 0 To RateColumnNames.Count - 1
                                        Dim bFoundRate As Boolean = False
                                        Dim nRateIndex As Integer = -1
                                        ' Entries in AltRates are keyed by position as strings.
                                        ' The first entry whose PayrollCode equals the column name
                                        ' wins. Example: if entry "2" has the column's code, the
                                        ' rate goes into AltRates("2"); otherwise it is stored
                                        ' under the column name itself.
                                        For k = 0 To .AltRates.Count - 1
                                            If _canEditStaff Then
                                                If RateColumnNames(j) = .AltRates(CStr(k)).PayrollCode Then
                                                    bFoundRate = True
                                                    nRateIndex = k
                                                    Exit For
                                                End If
                                            Else
                                                If RateColumnNames(j) = .AltRates(CStr(k)).PayrollCode Then
                                                    bFoundRate = True
                                                    nRateIndex = k
                                                    Exit For
                                                End If
                                            End If
                                        Next

                                        ' A missing column is skipped before CDbl runs. As with
                                        ' new members, only positive rates are written.
                                        If strStaff(i)(18 + j) IsNot Nothing AndAlso CDbl(strStaff(i)(18 + j)) > 0 Then
                                            If bFoundRate Then
                                                .AltRates(CStr(nRateIndex)).Rate = CSng(strStaff(i)(18 + j))
                                            Else
                                                .AltRates(RateColumnNames(j)).Rate = CSng(strStaff(i)(18 + j))
                                            End If
                                        End If
                                    Next

                                    ' Unlike new members, NotAllowed is not cleared here. False
                                    ' adds the flag name, True removes it, and missing columns
                                    ' leave it unchanged.
                                    For j = 0 To BooleanColumnNames.Count - 1
                                        If strStaff(i)(18 + RateColumnNames.Count + j) IsNot Nothing Then
                                            If CBool(strStaff(i)(18 + RateColumnNames.Count + j)) = False Then
                                                .NotAllowed.Add(BooleanColumnNames(j))
                                            Else
                                                .NotAllowed.Remove(BooleanColumnNames(j))
                                            End If
                                        End If
                                    Next
                                End If
                            End If

                            ' Finalises the onboarding record the same way as for new members. In
                            ' bureau mode, the next-of-kin contact is added only when the member
                            ' has no contacts yet.
                            If Not OnBoardInfo Is Nothing Then
                                OnBoardInfo.OnBoardingStatus = Staff_OnBoarding.OnBoardingStaffInfo.eOnboardingStatus.Finalised
                                SportalHelpers.SendStaffEmail(OnBoardInfo.PinCode, OnBoardInfo, OnBoardingConfig.eUpdateactions.Save)
                                If GarviDex.CentralisedPayrollBureau = True AndAlso GarviDex.ThisLocationIsPayrollBureau Then
                                    NewStaff.Items(x).IsNonPayroll = False
                                    NewStaff.Items(x).MobileNo = OnBoardInfo.MobileNumber

                                    If SportalHelpers.LoadOnBoardingConfig(agilePayrollStaff).Collect_NOK Then
                                        Dim c As New Contact
                                        If NewStaff.Items(x).Contacts.Count = 0 Then
                                            c.Address = OnBoardInfo.NOKContactInfo.ContactAddress
                                            c.Email = OnBoardInfo.NOKContactInfo.ContactEmail
                                            c.Mobile = OnBoardInfo.NOKContactInfo.ContactMobile
                                            c.Name = OnBoardInfo.NOKContactInfo.Contactname
                                            c.Phone = OnBoardInfo.NOKContactInfo.ContactPhoneNumber
                                            c.Relation = OnBoardInfo.NOKContactInfo.ContactRelationship

                                            NewStaff.Items(x).Contacts.Clear()
                                            NewStaff.Items(x).Contacts.Add(c)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End With

                    ' NoWritten counts an updated member only when their first site equals the
                    ' site code of this import.
                    If NewStaff.Items(x).Sites(0) = agilePayrollStaff Then
                        NoWritten += 1
                    End If

                ' A matched member is not changed here. A delInfo carrying the site index, the
                ' column 8 date and the member's identifiers is queued in StaffTerminated for the
                ' caller. With no match the row is ignored, and a column 8 value that is not a
                ' date makes CDate throw.
                Case StringTable.StringTable.GetMessageText(88870)
                    If x <> -1 Then
                        With NewStaff.Items(x)
                            StaffTerminated.Add(New frmImportDelete_API.delInfo(GarviDex.Sites.IndexOf(SiteCode), CDate(strStaff(i)(8)), .ExternalPayrollCode, .Surname, .FirstName, .PayGroup, .Code))
                        End With
                    End If

                Case StringTable.StringTable.GetMessageText(320414)

                Case Else
                    ' An unknown action warns the user and returns False without calling
                    ' WriteStaffAPI2_0. This is the only early exit that leaves the changes made
                    ' so far unsaved.
                    MessageBox.Show(Me, StringTable.StringTable.GetMessageText(344984) & strStaff(i)(0) & StringTable.StringTable.GetMessageText(34868), "Warning")
                    Return False
            End Select
        Next

        ' Saves the whole merged list once after all rows are processed. True is returned only on
        ' this path.
        WriteStaffAPI2_0(Me, SiteCode, False, CurrentStaff, NewStaff, False, False)
        Return True
    End Function

End Class
End Namespace
