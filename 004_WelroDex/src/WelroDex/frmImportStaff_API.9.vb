' Loads employees from the payroll system through the MYOB API module into the conversion grid so
' they can be reviewed before import. The method takes stored credentials, optionally replaces the
' user id and password through a prompt, sets the login details, resolves and opens a company
' file, and then fetches each employee paired with its payroll details. Each employee is matched
' to the existing staff list either by external payroll code or by full name, depending on the
' radio button. Unmatched employees always get a grid row; matched ones get a row only when a
' compared field differs. Every exit, whether a failure or normal completion, ends with
' ApplyAccessRights.
Namespace WelroDex
    Partial Public Class frmImportStaff_API
        Inherits Form

        Private Sub ImportStaffFromPayroll2()
            Dim tmpUserId As String
            Dim tmpPwd As String
            Dim frmU As frmPromptCred
            Dim EmpDetails As Dictionary(Of MYOB._EmployeeList.Item, MYOB._EmployeePayrollDetailsList.Item)
            Dim tmpStaffRow As Integer
            Dim tmpExternalId As String
            Dim tmpPayGroup As String
            Dim tmpInteger As Integer
            Dim tmpDateStr As String
            Dim tmpMobile As String
            Dim tmpStaff As clStaff.Entry
            Dim tmpEmail As String
            Dim tmpStaffItem As ObsaTo.Core.StaffListItem
            Dim userLevelChanges As Boolean
            Dim tmpRate As Single
            Dim tmpSameDob As Boolean
            Dim tmpSameRate As Boolean
            Dim tmpEmail2 As String
            Dim tmpSameGender As Boolean
            Dim tmpSameStart As Boolean
            Dim tmpStartDateStr As String
            Dim tmpCFile As String
            Dim tmpErrMsg As String
            Dim tmpDate As Date
            Dim tmpMyobUser As String
            Dim tmpMyobPwd As String

            ' The MYOB email and password always come from Mappings; only the payroll user id and
            ' password below can be replaced by the prompt.
            tmpMyobUser = GetMyobEmailAddress(Mappings)
            tmpMyobPwd = _comodMain.GetMyMYOBPasswordForPayrollSystem(Mappings)
            tmpUserId = _comodMain.GetUserIdForPayrollSystem(Mappings)
            tmpPwd = _comodMain.GetPasswordForPayrollSystem(Mappings)

            ' Cancelling the prompt leaves the grid untouched and restores access rights before
            ' returning.
            If Mappings.PromptCred Then
                frmU = New frmPromptCred(GarvidexSettings.PayrollFormat)
                frmU.ShowDialog(Me)
                frmU.Dispose()
                If frmU.retCancelled Then
                    ApplyAccessRights()
                    Exit Sub
                End If
                tmpUserId = frmU.retUserID
                tmpPwd = frmU.retPassword
            End If

            With Mappings
                ' In cloud mode an empty string is passed in place of the remote address;
                ' otherwise RemoteIPAddress from Mappings is used.
                MYOB.modMYOBAPI.SetLoginDetails(Me, GarvidexSettings.PayrollFormat, tmpMyobUser, tmpMyobPwd, .UseMYOBCloud, .UseManualXeroAuth, .EnableTimeout, .RequestTimeoutSeconds, If(.UseMYOBCloud, "", .RemoteIPAddress))
            End With

            tmpCFile = ""
            ' tmpCFile starts empty, is handed to the company resolver, and is then used as the
            ' company file to open; if resolution fails, the method stops here.
            If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, tmpCFile, "", False, False, Nothing) Then
                ApplyAccessRights()
                Exit Sub
            End If

            tmpErrMsg = ""
            ' On failure, tmpErrMsg carries the text shown to the user.
            If Not MYOB.modMYOBAPI.SelectCompanyFile(Me, GarvidexSettings.PayrollFormat, tmpCFile, tmpUserId, tmpPwd, tmpErrMsg, False) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, tmpErrMsg, MsgBoxStyle.OkOnly, Nothing)
                ApplyAccessRights()
                Exit Sub
            End If

            EmpDetails = New Dictionary(Of MYOB._EmployeeList.Item, MYOB._EmployeePayrollDetailsList.Item)
            ' Employees and their payroll details are requested as of the current date and time,
            ' filling EmpDetails as key/value pairs.
            If Not MYOB.modMYOBAPI.GetEmployeesWithPayrollDetails(Me, GarvidexSettings.PayrollFormat, GetCurrentDateTime(), EmpDetails, tmpErrMsg, True) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, tmpErrMsg, MsgBoxStyle.OkOnly, Nothing)
                ApplyAccessRights()
                Exit Sub
            End If

            ' The grid is rebuilt from scratch on each run, and column 10's drop-down list is
            ' emptied and refilled from PayGroupNames.
            UctGridConvertedData.usrRows.Clear()
            UctGridConvertedData.usrColumns(10).ComboList.Items.Clear()
            UctGridConvertedData.usrColumns(10).ComboList.Populate(PayGroupNames)

            ' Keys(i) and Values(i) enumerate the dictionary in the same order, so both refer to
            ' the same employee pair.
            For tmpStaffRow = 0 To EmpDetails.Count - 1
                tmpExternalId = EmpDetails.Keys(tmpStaffRow).DisplayID.ToString
                ' An ID equal to string table message 349244 is treated as having no external ID.
                If tmpExternalId = StringTable.StringTable.GetMessageText(349244) Then
                    tmpExternalId = ""
                End If

                tmpPayGroup = ""
                tmpInteger = -1

                ' Find the matching staff record
                If rdoPayrollCode.Checked Then
                    ' Both lookups return -1 when no staff record matches, and that value decides
                    ' below between a new row and an update row.
                    tmpInteger = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(_staffList, LookupKey, tmpExternalId, False, False, False)
                Else
                    tmpStaff = New clStaff.Entry
                    tmpStaff.Surname = CStr(EmpDetails.Keys(tmpStaffRow).LastName)
                    tmpStaff.FirstName = CStr(EmpDetails.Keys(tmpStaffRow).FirstName)
                    tmpInteger = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(GetCurrentUsername(), _staffList, tmpStaff.FullName(False, False, False, False), False, False, False, _comodMain.IsPayroll(), LookupKey, False)
                End If

                If tmpInteger <> -1 Then
                    ' The pay group comes only from the matched staff record, so new staff always
                    ' show an empty pay group.
                    tmpPayGroup = _staffList.Items(tmpInteger).PayGroup
                End If

                tmpDateStr = ""
                ' A date of birth that cannot be converted is ignored and leaves tmpDateStr empty
                ' rather than stopping the import.
                If EmpDetails.Values(tmpStaffRow).DateOfBirth IsNot Nothing Then
                    Try
                        tmpDate = CDate(EmpDetails.Values(tmpStaffRow).DateOfBirth)
                        tmpDateStr = tmpDate.ToShortDateString
                    Catch ex As Exception
                    End Try
                End If

                tmpMobile = ""
                ' Only the first address is checked. The mobile is the first of Phone1, Phone2 and
                ' Phone3 that is non-blank and contains either of the two resource marker strings.
                If EmpDetails.Keys(tmpStaffRow).Addresses IsNot Nothing AndAlso EmpDetails.Keys(tmpStaffRow).Addresses.Count > 0 Then
                    If EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone1 IsNot Nothing AndAlso EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone1.ToString.Trim <> "" AndAlso (EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone1.ToString.Trim.Contains(CStr(GetResourceItem(349258))) OrElse EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone1.ToString.Trim.Contains(StringTable.StringTable.GetMessageText(349266))) Then
                        tmpMobile = EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone1.ToString.Trim
                    ElseIf EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone2 IsNot Nothing AndAlso EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone2.ToString.Trim <> "" AndAlso (EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone2.ToString.Trim.Contains(CStr(GetResourceItem(349258))) OrElse EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone2.ToString.Trim.Contains(CStr(GetResourceItem(349266)))) Then
                        tmpMobile = EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone2.ToString.Trim
                    ElseIf EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone3 IsNot Nothing AndAlso EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone3.ToString.Trim <> "" AndAlso (EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone3.ToString.Trim.Contains(CStr(GetResourceItem(349258))) OrElse EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone3.ToString.Trim.Contains(CStr(GetResourceItem(349266)))) Then
                        tmpMobile = EmpDetails.Keys(tmpStaffRow).Addresses(0).Phone3.ToString.Trim
                    End If

                    If Not String.IsNullOrEmpty(tmpMobile) Then
                        tmpMobile = tmpMobile.Trim
                        ' The string for message 89182 is removed from the number. If the number
                        ' then starts with the prefix from message 349276, its first two
                        ' characters are replaced by resource 5324. For example, a 12-character
                        ' number keeps its last 10 characters after the new prefix.
                        tmpMobile = tmpMobile.Replace(StringTable.StringTable.GetMessageText(89182), "").Trim
                        If tmpMobile.StartsWith(StringTable.StringTable.GetMessageText(349276)) Then
                            tmpMobile = GetResourceItem(5324) & tmpMobile.Substring(2, tmpMobile.Length - 2)
                        End If
                    End If
                End If

                If tmpInteger = -1 Then
                    ' New staff member
                    tmpEmail = CStr(EmpDetails.Values(tmpStaffRow).PaySlipEmail)
                    ' If no payslip email is set, the first address's email is used as a fallback.
                    If EmpDetails.Keys(tmpStaffRow).Addresses IsNot Nothing AndAlso EmpDetails.Keys(tmpStaffRow).Addresses.Count > 0 AndAlso (tmpEmail Is Nothing OrElse tmpEmail = "") Then
                        tmpEmail = CStr(EmpDetails.Keys(tmpStaffRow).Addresses(0).Email)
                    End If

                    ' New-staff rows are ticked and use the payroll hourly rate unchanged. They
                    ' carry the external ID, and their last column is False.
                    UctGridConvertedData.usrRows.Add(Nothing,
                                        New Object() {True, EmpDetails.Keys(tmpStaffRow).LastName, EmpDetails.Keys(tmpStaffRow).FirstName, EmpDetails.Values(tmpStaffRow).Wage.HourlyRate,
                                        tmpDateStr, tmpPayGroup, "",
                                        tmpExternalId, tmpEmail, tmpMobile,
                                        EmpDetails.Values(tmpStaffRow).Gender, EmpDetails.Values(tmpStaffRow).StartDate, False})
                Else
                    ' Existing staff member
                    tmpStaffItem = _staffList.Items(tmpInteger)
                    userLevelChanges = True
                    tmpRate = 0

                    ' A missing or unparseable payroll date of birth counts as different, which
                    ' keeps userLevelChanges True below.
                    If tmpDateStr <> "" Then
                        tmpDate = CDate(tmpDateStr)
                        tmpSameDob = (Date.Compare(tmpDate.Date, tmpStaffItem.DOB.Value.Date) = 0)
                    Else
                        tmpSameDob = False
                    End If

                    ' A zero payroll rate keeps the stored base rate, so a zero never counts as a
                    ' change. For example, payroll 0 with a stored rate of 25.5 gives tmpRate 25.5
                    ' and tmpSameRate True.
                    If EmpDetails.Values(tmpStaffRow).Wage.HourlyRate = 0 Then
                        tmpRate = tmpStaffItem.BaseHourlyRate
                    Else
                        tmpRate = EmpDetails.Values(tmpStaffRow).Wage.HourlyRate
                    End If
                    tmpSameRate = (tmpRate = tmpStaffItem.BaseHourlyRate)

                    ' A stored email takes priority; only a blank one is filled from the payslip
                    ' email and then from the first address.
                    tmpEmail2 = tmpStaffItem.Email
                    If tmpEmail2 = "" Then
                        tmpEmail2 = CStr(EmpDetails.Values(tmpStaffRow).PaySlipEmail)
                        If tmpEmail2 = "" AndAlso EmpDetails.Keys(tmpStaffRow).Addresses IsNot Nothing AndAlso EmpDetails.Keys(tmpStaffRow).Addresses.Count > 0 Then
                            tmpEmail2 = CStr(EmpDetails.Keys(tmpStaffRow).Addresses(0).Email)
                        End If
                    End If

                    tmpSameGender = False
                    tmpSameStart = False
                    tmpSameGender = (tmpStaffItem.Gender = EmpDetails.Values(tmpStaffRow).Gender)

                    tmpStartDateStr = ""
                    Try
                        ' The stored start date is formatted yyyy-MM-dd so it can be compared with
                        ' the payroll value's text; if formatting throws, the plain conversion is
                        ' used instead.
                        tmpStartDateStr = tmpStaffItem.StartDate.Value.ToString("yyyy-MM-dd")
                    Catch ex As Exception
                        tmpStartDateStr = CStr(tmpStaffItem.StartDate.Value)
                    End Try

                    ' Start dates count as the same when the payroll date is missing but a stored
                    ' date text exists. They also count as the same when the stored date is set
                    ' and both texts are equal, or when it is unset and the payroll text is empty.
                    tmpSameStart = (EmpDetails.Values(tmpStaffRow).StartDate Is Nothing AndAlso tmpStartDateStr <> "") OrElse
                        Not ((tmpStaffItem.StartDate.Set And EmpDetails.Values(tmpStaffRow).StartDate.ToString <> tmpStartDateStr) Or
                             (Not tmpStaffItem.StartDate.Set And EmpDetails.Values(tmpStaffRow).StartDate.ToString <> ""))

                    ' userLevelChanges starts True and is cleared only when surname, first name,
                    ' rate, date of birth and pay group all match.
                    If EmpDetails.Keys(tmpStaffRow).LastName = tmpStaffItem.Surname AndAlso EmpDetails.Keys(tmpStaffRow).FirstName = tmpStaffItem.FirstName AndAlso tmpSameRate AndAlso tmpSameDob AndAlso tmpPayGroup = tmpStaffItem.PayGroup Then
                        userLevelChanges = False
                    End If

                    ' A gender or start-date difference sets userLevelChanges again even when the
                    ' core fields match.
                    userLevelChanges = userLevelChanges Or Not (tmpSameGender And tmpSameStart)
                    ' A blank stored email or mobile that the payroll data can fill also counts as
                    ' a change.
                    userLevelChanges = userLevelChanges Or (tmpStaffItem.Email = "" AndAlso tmpStaffItem.Email <> tmpEmail2)
                    userLevelChanges = userLevelChanges Or (tmpStaffItem.MobileNo = "" AndAlso tmpStaffItem.MobileNo <> tmpMobile)

                    If userLevelChanges Then
                        ' Update rows leave the external ID column blank, use the resolved
                        ' tmpRate, and set the last column to True to mark an existing staff
                        ' member.
                        UctGridConvertedData.usrRows.Add(Nothing,
                                            New Object() {True, EmpDetails.Keys(tmpStaffRow).LastName, EmpDetails.Keys(tmpStaffRow).FirstName, tmpRate,
                                            tmpDateStr, tmpPayGroup, "",
                                            "", tmpEmail2, tmpMobile,
                                            EmpDetails.Values(tmpStaffRow).Gender, EmpDetails.Values(tmpStaffRow).StartDate, True})
                    End If

                    tmpStaffItem = Nothing
                End If
            Next

            ' Access rights are reapplied on normal completion, just as on every early exit.
            ApplyAccessRights()
        End Sub
    End Class
End Namespace
