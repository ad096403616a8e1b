' Imports the ticked rows of the converted-data grid into a staff list: each row either updates a
' matching staff item already in the list or builds a new item and adds it. Before the loop,
' onboarding records for the site are loaded once. Each row with an email is matched against them.
' A match then overwrites DOB, gender and mobile, is marked Finalised and saved, and may replace
' the staff contacts with its next-of-kin contact. The ByRef counters iCount and iAdded give the
' caller the number of updated and added rows, and pay groups are reloaded per new row and reset
' per row when batches are used.
Imports ObsaTo.Core
Imports WelroDex.Staff_OnBoarding
Imports WelroDex.Cloud.Session
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex
    Partial Public Class frmImportStaff_API
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Works through the grid in row order and skips any row whose column 0 is not True. The
        ''' grid columns read are 1 surname, 2 first name, 3 rate, 4 DOB, 5 pay group, 7 payroll
        ''' code, 8 email, 9 mobile, 10 gender, 11 start date and 12 supplier. stafflist is changed
        ''' in place, and iAdded and iCount are never reset here, so they add to what the caller
        ''' passes in. For example, starting from 0 and 0 with three ticked rows where one matches
        ''' gives iCount 1 and up to iAdded 2.
        ''' </summary>
        Private Sub ImportStaffRows(ByRef stafflist As ObsaTo.Core.StaffList, ByRef usrRows As clStaffExt, ByRef iAdded As Integer, ByRef iCount As Integer)

            ' The site name comes from the current site index; sSite is later used for the
            ' onboarding lookup, the new staff's Sites list and the onboarding config.
            Dim sSite As String = GarvidexSettings.Sites(SiteIndex).SiteName

            Dim staffOnboardingList As List(Of OnBoardingStaffInfo)

            Dim i As Integer
            Dim sGender As String
            Dim sExistingGender As String
            Dim sTemp As String
            Dim ts As String
            Dim sMobile As String
            Dim sEmail As String
            Dim sStart As String
            Dim sExistingStart As String
            Dim sSupplier As String
            Dim sngRate As Single
            Dim iGroup As Integer
            Dim newStaff As ObsaTo.Core.StaffListItem
            Dim iExist As Integer
            Dim thisOnBoarded As OnBoardingStaffInfo
            Dim eNewStatuses As List(Of OnBoardingStaffInfo.eOnboardingStatus)

            Dim thisContact As ObsaTo.Core.Contact
            Dim nokOnBoard As OnBoardingStaffInfo

            ' When the site name equals this resource string, the session username stands in as
            ' the site for everything below.
            If sSite = CStr(GetResourceItem(25274)) Then
                sSite = modSession.Username
            End If

            ' Only records in the two statuses added here are loaded, once, so every row searches
            ' the same list.
            eNewStatuses = New List(Of OnBoardingStaffInfo.eOnboardingStatus)
            eNewStatuses.Add(OnBoardingStaffInfo.eOnboardingStatus.Completed_By_Employee)
            eNewStatuses.Add(OnBoardingStaffInfo.eOnboardingStatus.Sent_To_Payroll)

            staffOnboardingList = Global.MailServices.OnboardingEmailHelper.LoadOnboardingStaff(sSite, eNewStatuses)

            For i = 0 To UctGridConvertedData.usrRows.Count - 1

                If CBool(UctGridConvertedData(0, i).Value) Then

                    sEmail = CStr(UctGridConvertedData(8, i).Value)

                    sMobile = CStr(UctGridConvertedData(9, i).Value)

                    ' Reset for each row so a match from the previous row is not reused; an empty
                    ' email leaves it Nothing and skips the onboarding block.
                    thisOnBoarded = Nothing

                    If sEmail <> "" Then
                        thisOnBoarded = Global.MailServices.OnboardingEmailHelper.FindOnboardingStaffByEmail(sEmail, staffOnboardingList, _comodMain.IsPayroll())
                    End If

                    newStaff = New ObsaTo.Core.StaffListItem

                    ' These names come from a property of the cell value whose name is a resource
                    ' string, and the new path matches on them when payroll codes are not used.
                    newStaff.Surname = CStr(CallByName(UctGridConvertedData(1, i).Value, CStr(GetResourceItem(335608)), CallType.Get))

                    newStaff.FirstName = CStr(CallByName(UctGridConvertedData(2, i).Value, CStr(GetResourceItem(335608)), CallType.Get))

                    ' -1 means no match. The payroll-code radio button picks a search by the code
                    ' in column 7; otherwise the search is by the full name built from newStaff.
                    iExist = -1

                    If rdoPayrollCode.Checked Then
                        iExist = modAPIStaffv2_0.IndexOfExternalPayrollCode(stafflist, LookupKey, CStr(UctGridConvertedData(7, i).Value), False, GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO, False)
                    Else
                        iExist = modAPIStaffv2_0.IndexOfName(GetCurrentUsername(), stafflist, modAPIStaffListItem.FullName(GetCurrentUsername(), newStaff, False, False, _comodMain.UsingXero(RunningParallel), _comodMain.IsPayroll(), False, False, False, False), False, False, _comodMain.UsingXero(RunningParallel), _comodMain.IsPayroll(), LookupKey, False)
                    End If

                    If iExist <> -1 Then
                        ' newStaff now refers to the item inside stafflist, so every assignment
                        ' below edits that list item directly and nothing is added.
                        newStaff = stafflist.Items(iExist)

                        newStaff.Surname = CStr(UctGridConvertedData(1, i).Value)

                        newStaff.FirstName = CStr(UctGridConvertedData(2, i).Value)

                        ' An empty or unreadable rate cell gives 0, as in the add branch.
                        sngRate = 0
                        Single.TryParse(Convert.ToString(UctGridConvertedData(3, i).Value), sngRate)
                        newStaff.BaseHourlyRate = sngRate

                        ' If the DOB cell cannot be converted, CDate throws and only the Set flag
                        ' is cleared, so a bad date does not stop the row.
                        sTemp = CStr(UctGridConvertedData(4, i).Value)

                        Try
                            newStaff.DOB.Value = CDate(sTemp)
                            newStaff.DOB.Set = True
                        Catch ex As Exception
                            newStaff.DOB.Set = False
                        End Try

                        sExistingGender = CStr(UctGridConvertedData(10, i).Value)

                        ' Gender is lower-cased and then its first letter is raised, so "MALE"
                        ' becomes "Male". It is kept only if PayGroupNames contains it; otherwise
                        ' the existing gender stays.
                        If Not String.IsNullOrEmpty(sExistingGender) Then
                            sExistingGender = sExistingGender.ToLower()

                            Mid(sExistingGender, 1, 1) = Mid(sExistingGender, 1, 1).ToUpper()

                            If PayGroupNames.Contains(sExistingGender) Then
                                newStaff.Gender = sExistingGender
                            End If
                        End If

                        sExistingStart = CStr(UctGridConvertedData(11, i).Value)

                        If Not String.IsNullOrEmpty(sExistingStart) Then
                            ' A start date that IsDate rejects is ignored, which leaves the item's
                            ' current start date as it was.
                            If IsDate(sExistingStart) Then
                                Try
                                    newStaff.StartDate.Value = CDate(sExistingStart)
                                    newStaff.StartDate.Set = True
                                Catch ex As Exception
                                    newStaff.StartDate.Set = False
                                End Try
                            End If
                        End If

                        newStaff.PayGroup = CStr(UctGridConvertedData(5, i).Value)

                        ' The payroll code is written only when a second resource-named property
                        ' of the cell value is above zero; RunningParallel decides whether it goes
                        ' to the parallel code or the external code.
                        If CallByName(UctGridConvertedData(7, i).Value, CStr(GetResourceItem(35746)), CallType.Get) > 0 Then
                            If Not RunningParallel Then
                                newStaff.ExternalPayrollCode = CStr(CallByName(UctGridConvertedData(7, i).Value, CStr(GetResourceItem(335608)), CallType.Get))
                            Else
                                newStaff.ParallelPayrollCode = CStr(CallByName(UctGridConvertedData(7, i).Value, CStr(GetResourceItem(335608)), CallType.Get))
                            End If
                        End If

                        ' In a centralised bureau setup, only the bureau location writes email or
                        ' mobile, and there it sets the override flag to the inverse of the
                        ' matching custom setting. A non-bureau location leaves both unchanged.
                        ' Without a centralised setup, any non-empty value is written.
                        If Not String.IsNullOrEmpty(sEmail) Then
                            If GarvidexSettings.CentralisedPayrollBureau Then
                                If GarvidexSettings.ThisLocationIsPayrollBureau Then
                                    newStaff.CentralOverrides.Email = Not GarvidexSettings.Custom.CentralImportProvidesDefaultEmailAddress
                                    newStaff.Email = sEmail
                                End If
                            Else
                                newStaff.Email = sEmail
                            End If
                        End If

                        If Not String.IsNullOrEmpty(sMobile) Then
                            If GarvidexSettings.CentralisedPayrollBureau Then
                                If GarvidexSettings.ThisLocationIsPayrollBureau Then
                                    newStaff.CentralOverrides.Mobile = Not _comodFiles.GarviDex.Custom.CentralImportProvidesDefaultMobileNumber
                                    newStaff.MobileNo = sMobile
                                End If
                            Else
                                newStaff.MobileNo = sMobile
                            End If
                        End If

                        ' The supplier flag is set only when MYOB suppliers are enabled and the
                        ' payroll format is one of the two Reckon hosted formats; it compares the
                        ' upper-cased column 12 text with a resource string.
                        If _comodFiles.GlobalSettings.MYOB.EnableSuppliers Then
                            If GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED OrElse GarvidexSettings.PayrollFormat = modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE Then
                                sSupplier = CStr(UctGridConvertedData(12, i).Value)

                                newStaff.IsSupplier = sSupplier.ToUpper() = CStr(GetResourceItem(348532))
                            End If
                        End If

                        ' iCount counts only rows that updated an existing item.
                        iCount = iCount + 1
                    Else
                        ' In the add path a rate that cannot be converted is swallowed and leaves
                        ' 0, and a rate of 0 leaves BaseHourlyRate at the new item's default.
                        sngRate = 0

                        Try
                            sngRate = CSng(UctGridConvertedData(3, i).Value)
                        Catch ex As Exception
                        End Try

                        If sngRate <> 0 Then
                            newStaff.BaseHourlyRate = CSng(UctGridConvertedData(3, i).Value)
                        End If

                        sGender = CStr(UctGridConvertedData(10, i).Value)

                        If Not String.IsNullOrEmpty(sGender) Then
                            sGender = sGender.ToLower()

                            Mid(sGender, 1, 1) = Mid(sGender, 1, 1).ToUpper()

                            If PayGroupNames.Contains(sGender) Then
                                newStaff.Gender = sGender
                            End If
                        End If

                        sStart = CStr(UctGridConvertedData(11, i).Value)

                        If Not String.IsNullOrEmpty(sStart) Then
                            If IsDate(sStart) Then
                                Try
                                    newStaff.StartDate.Value = CDate(sStart)
                                    newStaff.StartDate.Set = True
                                Catch ex As Exception
                                    newStaff.StartDate.Set = False
                                End Try
                            End If
                        End If

                        ts = CStr(UctGridConvertedData(4, i).Value)

                        Try
                            newStaff.DOB.Value = CDate(ts)
                            newStaff.DOB.Set = True
                        Catch ex As Exception
                            newStaff.DOB.Set = False
                        End Try

                        newStaff.PayGroup = CStr(UctGridConvertedData(5, i).Value)

                        ' Pay groups are reloaded for each new row, from the site's batch when
                        ' batches are used and one is named, and otherwise from the default set,
                        ' before the group is looked up.
                        If GarvidexSettings.UsePayGroupBatches AndAlso GarvidexSettings.Sites(SiteIndex).PayGroupBatch <> "" Then
                            _comodSerialise.CentralisedReadPayGroups(GarvidexSettings.Sites(SiteIndex).PayGroupBatch)
                        Else
                            _comodSerialise.CentralisedReadPayGroups("")
                        End If

                        ' The group is found by the column 5 name. When it is not found (-1), no
                        ' timesheet hiding or entitlement collection happens for this row.
                        iGroup = _payGroupSource.IndexOfGroup(CStr(UctGridConvertedData(5, i).Value))

                        If iGroup <> -1 Then
                            If _payGroupSource.Groups(iGroup).NotToPayroll Then
                                newStaff.HideOnTimesheet = True
                            End If

                            CollectNotAllowedEntitlements(newStaff, iGroup)
                        End If

                        ' A new item always gets sSite and, when configured, the site's separate
                        ' payroll site as a second entry.
                        newStaff.Sites.Add(sSite)

                        If GarvidexSettings.Sites(SiteIndex).SeparatePayrollForMainSite <> "" Then
                            newStaff.Sites.Add(GarvidexSettings.Sites(SiteIndex).SeparatePayrollForMainSite)
                        End If

                        ' This has the same effect as the update path: the code is written only
                        ' when the count-like property is above zero, and RunningParallel selects
                        ' the field.
                        If CallByName(UctGridConvertedData(7, i).Value, CStr(GetResourceItem(35746)), CallType.Get) > 0 Then
                            If RunningParallel Then
                                newStaff.ParallelPayrollCode = CStr(CallByName(UctGridConvertedData(7, i).Value, CStr(GetResourceItem(335608)), CallType.Get))
                            Else
                                newStaff.ExternalPayrollCode = CStr(CallByName(UctGridConvertedData(7, i).Value, CStr(GetResourceItem(335608)), CallType.Get))
                            End If
                        End If

                        If Not String.IsNullOrEmpty(sEmail) Then
                            If GarvidexSettings.CentralisedPayrollBureau Then
                                If GarvidexSettings.ThisLocationIsPayrollBureau Then
                                    newStaff.CentralOverrides.Email = Not GarvidexSettings.Custom.CentralImportProvidesDefaultEmailAddress
                                    newStaff.Email = sEmail
                                End If
                            Else
                                newStaff.Email = sEmail
                            End If
                        End If

                        If Not String.IsNullOrEmpty(sMobile) Then
                            If GarvidexSettings.CentralisedPayrollBureau Then
                                If GarvidexSettings.ThisLocationIsPayrollBureau Then
                                    newStaff.CentralOverrides.Mobile = Not GarvidexSettings.Custom.CentralImportProvidesDefaultMobileNumber
                                    newStaff.MobileNo = sMobile
                                End If
                            Else
                                newStaff.MobileNo = sMobile
                            End If
                        End If

                        ' The item joins stafflist only when ImportStaffListAltRates returns True.
                        ' On False it is not added, and the onboarding block below is skipped so
                        ' that record is not marked or saved as Finalised.
                        If Global.Helpers.ImportHelpers.ImportStaffListAltRates(sSite, _payGroupSource, Me, newStaff, GarvidexSettings.Sites(SiteIndex).FullSiteName) Then
                            stafflist.Items.Add(newStaff)

                            iAdded = iAdded + 1
                        Else
                            thisOnBoarded = Nothing
                        End If
                    End If

                    ' This block runs for both updated and newly added items, so an onboarding
                    ' match also edits an existing staff item in place.
                    If thisOnBoarded IsNot Nothing Then
                        nokOnBoard = thisOnBoarded

                        ' DOB is replaced only when the onboarding DOB is not the default date,
                        ' whereas gender is always replaced, even when the grid gave one.
                        If thisOnBoarded.DOB <> Nothing Then
                            newStaff.DOB.Value = thisOnBoarded.DOB
                            newStaff.DOB.Set = True
                        End If

                        newStaff.Gender = thisOnBoarded.Gender

                        ' A mobile from the grid takes precedence; only when the grid cell is
                        ' empty does the onboarding record supply it.
                        If sMobile <> "" Then
                            newStaff.MobileNo = sMobile
                        Else
                            newStaff.MobileNo = CStr(GetStaffMobileNumber(nokOnBoard))
                        End If

                        ' The record's status is set to Finalised before the save call that
                        ' follows, so the save is made after the status change.
                        SetStaffOnBoardingStatus(nokOnBoard, OnBoardingStaffInfo.eOnboardingStatus.Finalised)

                        Global.OnBoardingSupport.SportalHelpers.SendStaffEmail(CStr(GetStaffPinCode(nokOnBoard)), thisOnBoarded, OnBoardingConfig.eUpdateactions.Save)

                        ' When the site's onboarding config collects next of kin, all existing
                        ' contacts are cleared and replaced by the single contact built from the
                        ' onboarding record.
                        If GetCollectNok(Global.OnBoardingSupport.SportalHelpers.LoadOnBoardingConfig(sSite)) Then
                            thisContact = New ObsaTo.Core.Contact

                            thisContact.Address = CStr(GetContactAddress(thisOnBoarded.NOKContactInfo))
                            thisContact.Email = thisOnBoarded.NOKContactInfo.ContactEmail
                            thisContact.Mobile = CStr(GetContactMobile(thisOnBoarded.NOKContactInfo))
                            thisContact.Name = thisOnBoarded.NOKContactInfo.Contactname
                            thisContact.Phone = CStr(GetContactPhoneNumber(thisOnBoarded.NOKContactInfo))
                            thisContact.Relation = CStr(GetContactRelationship(thisOnBoarded.NOKContactInfo))

                            newStaff.Contacts.Clear()

                            newStaff.Contacts.Add(thisContact)
                        End If

                        ' At the bureau location of a centralised setup, onboarded staff are
                        ' always marked as payroll staff.
                        If GarvidexSettings.CentralisedPayrollBureau AndAlso GarvidexSettings.ThisLocationIsPayrollBureau Then
                            newStaff.IsNonPayroll = False
                        End If

                        ' nokOnBoard is cleared here, so it never carries a record into the next
                        ' row.
                        nokOnBoard = Nothing
                    End If

                    ' Pay groups are reset to the default set after every ticked row when batches
                    ' are in use, so the next row and the caller do not keep a site batch loaded.
                    If GarvidexSettings.UsePayGroupBatches Then
                        _comodSerialise.CentralisedReadPayGroups("")
                    End If

                End If

            Next

        End Sub

    End Class
End Namespace
