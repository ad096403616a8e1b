Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.XeroJSON
Imports System.Web.Script.Serialization

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits Form

    ''' <summary>
    ''' Two loading paths chosen by the detected version: the NZ path takes a ready-made basic list,
    ''' and the other path reads the employee list as XML and then fetches details one by one. Each
    ''' employee is added to the grid unless an existing staff record matches on every compared
    ''' field.
    ''' </summary>
    Private Sub ImportStaffFromXero()

        Dim strCompanyID As String = ""

        Dim lstStaffFromXero As List(Of XeroJSON.modXero.BasicEmployeeData)
        Dim intRow As Integer = 0
        Dim intXero_Index As Integer
        Dim strPayGroup As String
        Dim blnAddRow As Boolean
        Dim tmpStaffListItem As ObsaTo.Core.StaffListItem
        Dim blnSameDOB As Boolean
        Dim blnSameEmail As Boolean
        Dim blnSameMobile As Boolean
        Dim blnSameRate As Boolean
        Dim dtDOB As Date

        Dim xmlEmployees As Xml.XmlNodeList
        Dim xmlDetails As Xml.XmlNodeList
        Dim intEmp As Integer = 0
        Dim intLine As Integer = 0
        Dim strStatus As String
        Dim strDisplayName As String

        Dim LastName As String = ""
        Dim FirstName As String = ""
        Dim DOB As String = ""
        Dim Gender As String = ""
        Dim StartDate As String = ""
        Dim PayrollCode As String = ""
        Dim Email As String = ""
        Dim Mobile As String = ""
        Dim strEarningsRateID As String = ""
        Dim strLineRateID As String
        Dim strRatePerUnit As String
        Dim sngRate As Single

        Dim strPayGroupAPI As String
        Dim intMatchIndex As Integer
        Dim blnAddApiRow As Boolean
        Dim apiStaffListItem As ObsaTo.Core.StaffListItem
        Dim blnDOBMatch As Boolean
        Dim blnRateMatch As Boolean
        Dim blnEmailMatch As Boolean
        Dim blnMobileMatch As Boolean

        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, strCompanyID, "", False, False, Nothing) Then

            Dim Error_Message = ""

            ' Clears the earlier results and refills column 10's dropdown from PayGroupNames, so
            ' running the import again does not stack rows or list entries.
            CType(GetGridRows(UctGridConvertedData), uctGrid.rowAddInfo).Clear()
            ClearStringList(GetColumnComboList(UctGridConvertedData.usrColumns(10)).Items)
            GetColumnComboList(UctGridConvertedData.usrColumns(10)).Populate(PayGroupNames)

            XeroJSON.modXero.SetLoginDetails(Me, GarvidexSettings.PayrollFormat, GarvidexSettings.Sites(SiteIndex).SiteName, GetUserIdForPayrollSystem(Mappings), GetPayrollPassword(Mappings), Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, strCompanyID)

            ' The version check runs only once. The version it finds decides which loading path is
            ' used below.
            If Not XeroJSON.modXero.CheckedVersion Then
                XeroJSON.modXero.CheckXeroVersion(Me, GarvidexSettings.PayrollFormat, "")
            End If

            If XeroJSON.modXero.Version = XeroJSON.modXero.enumXeroVersion.NZ Then

                lstStaffFromXero = New List(Of XeroJSON.modXero.BasicEmployeeData)

                If Not XeroJSON.modXero.GetEmployeeDetails(Me, GarvidexSettings.PayrollFormat, lstStaffFromXero, Error_Message) Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, Error_Message, MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

                For intRow = 0 To lstStaffFromXero.Count - 1

                    ' The gender replacements run in sequence on the already-replaced value.
                    ' Reordering them can change the result if one replacement equals a later test
                    ' value.
                    If lstStaffFromXero(intRow).Gender = StringTable.StringTable.GetMessageText(23732) Then
                        lstStaffFromXero(intRow).Gender = StringTable.StringTable.GetMessageText(275622)
                    End If
                    If lstStaffFromXero(intRow).Gender = GetResourceItem(32774) Then
                        lstStaffFromXero(intRow).Gender = StringTable.StringTable.GetMessageText(275606)
                    End If
                    If lstStaffFromXero(intRow).Gender = GetResourceItem(23702) Then
                        lstStaffFromXero(intRow).Gender = GetResourceItem(31058)
                    End If

                    ' Reset for each employee so the pay group and index never carry over from the
                    ' previous one.
                    strPayGroup = ""
                    intXero_Index = -1

                    If IsRadioChecked(GetPayrollCodeRadio(Me)) Then
                        intXero_Index = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(_staffList, LookupKey, lstStaffFromXero(intRow).PayrollCode, False, False, False)
                    Else
                        tmpStaffListItem = New ObsaTo.Core.StaffListItem
                        tmpStaffListItem.Surname = lstStaffFromXero(intRow).LastName
                        tmpStaffListItem.FirstName = lstStaffFromXero(intRow).FirstName
                        intXero_Index = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(GetCurrentUsername(), _staffList, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(GetCurrentUsername(), tmpStaffListItem, False, False, UsingXero(RunningParallel), _comodMain.IsPayroll(), False, False, False, False), False, False, UsingXero(RunningParallel), IsPayroll(), LookupKey, False)
                    End If

                    ' The pay group comes from the record found by payroll code or by name. The
                    ' full match below then requires the candidate's pay group to equal this
                    ' value.
                    If intXero_Index <> -1 Then
                        strPayGroup = _staffList.Items(intXero_Index).PayGroup
                    End If

                    blnAddRow = True

                    ' Every incoming employee is compared with every existing record, so the cost
                    ' grows with both list sizes.
                    For Each existingStaff As ObsaTo.Core.StaffListItem In _staffList.Items

                        If lstStaffFromXero(intRow).DateOfBirth = "" Then
                            blnSameDOB = False
                        Else
                            dtDOB = CDate(lstStaffFromXero(intRow).DateOfBirth)
                            blnSameDOB = Date.Compare(dtDOB.Date, existingStaff.DOB.Value.Date) = 0
                        End If

                        ' Rate rule: equal rates match, and an incoming rate of zero or less is
                        ' ignored. Only a different positive rate counts as a mismatch. For
                        ' example, incoming 0 against a stored 25 still matches, while incoming 30
                        ' against a stored 25 does not.
                        If CDbl(lstStaffFromXero(intRow).Rate) <> existingStaff.BaseHourlyRate Then
                            blnSameRate = CDbl(lstStaffFromXero(intRow).Rate) > 0
                        Else
                            blnSameRate = True
                        End If

                        blnSameEmail = False
                        blnSameMobile = False

                        blnSameEmail = existingStaff.Email = lstStaffFromXero(intRow).Email
                        ' An empty incoming email or mobile is treated as agreeing with any stored
                        ' value.
                        If lstStaffFromXero(intRow).Email = "" Then
                            blnSameEmail = True
                        End If

                        blnSameMobile = existingStaff.MobileNo = lstStaffFromXero(intRow).Mobile
                        If lstStaffFromXero(intRow).Mobile = "" Then
                            blnSameMobile = True
                        End If

                        If CDbl(lstStaffFromXero(intRow).Rate) <> existingStaff.BaseHourlyRate AndAlso CDbl(lstStaffFromXero(intRow).Rate) > 0 Then
                            blnSameRate = False
                        End If

                        ' A row is skipped only when all fields agree. Because an empty incoming
                        ' date of birth sets blnSameDOB to False, an employee without a date of
                        ' birth never matches and is always added.
                        If lstStaffFromXero(intRow).LastName = existingStaff.Surname AndAlso
                           lstStaffFromXero(intRow).FirstName = existingStaff.FirstName AndAlso
                           blnSameEmail AndAlso blnSameMobile AndAlso blnSameRate AndAlso blnSameDOB AndAlso
                           strPayGroup = existingStaff.PayGroup AndAlso
                           lstStaffFromXero(intRow).PayrollCode = If(RunningParallel, existingStaff.ParallelPayrollCode, existingStaff.ExternalPayrollCode) Then
                            blnAddRow = False
                            Exit For
                        End If

                    Next

                    If blnAddRow Then
                        ' The last column flags that a record was found by code or name. A row can
                        ' still be added with this flag set when its other details differ.
                        GetGridRows(UctGridConvertedData).Add(Nothing, New Object() {True, lstStaffFromXero(intRow).LastName, lstStaffFromXero(intRow).FirstName, lstStaffFromXero(intRow).Rate, lstStaffFromXero(intRow).DateOfBirth, strPayGroup, "", lstStaffFromXero(intRow).PayrollCode, lstStaffFromXero(intRow).Email, lstStaffFromXero(intRow).Mobile, lstStaffFromXero(intRow).Gender, lstStaffFromXero(intRow).StartDate, intXero_Index <> -1})
                    End If

                    ' Progress is taken before the row counts, so it never reaches 100. With 4
                    ' employees it shows 0, 25, 50 and 75. With an empty list the loop does not
                    ' run and nothing is divided.
                    SetProgressValue(pbrXero, CInt(intRow / lstStaffFromXero.Count * 100))

                Next

            Else

                ' The XML path uses a separate module, so its login details are set on it
                ' independently.
                Xero.modXero.SetLoginDetails(Me, GarvidexSettings.PayrollFormat, GarvidexSettings.Sites(SiteIndex).SiteName, GetUserIdForPayrollSystem(Mappings), GetPayrollPassword(Mappings), Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, strCompanyID)

                xmlEmployees = Nothing

                If Xero.modXero.GetAPIResponse(Me, GarvidexSettings.PayrollFormat, GetResourceItem(176860), xmlEmployees, GetResourceItem(176882), "", False, Error_Message, False) Then

                    ' The progress bar is shown only on this path. The NZ path reports progress
                    ' through the picture box.
                    SetControlVisible(pbrXero, True)

                    For intEmp = 0 To xmlEmployees.Count - 1

                        strStatus = ""
                        ' Failing to read a status stops the whole import. Rows already added stay
                        ' in the grid.
                        If Not TryReadNodeValue(GetResourceItem(336970) & CStr(intEmp + 1), xmlEmployees(intEmp).ChildNodes, strStatus, GetResourceItem(178582), True, False, False) Then
                            ApplyAccessRights()
                            Exit Sub
                        End If

                        ' Only employees whose status equals this text are fetched and considered.
                        ' Progress still advances for the others.
                        If strStatus = StringTable.StringTable.GetMessageText(173762) Then

                            ' Cleared for each employee so that fields from the previous employee
                            ' never carry into this one.
                            PayrollCode = ""
                            LastName = ""
                            FirstName = ""
                            DOB = ""
                            strEarningsRateID = ""
                            Email = ""
                            Mobile = ""
                            Gender = ""
                            StartDate = ""

                            If Not TryReadNodeValue(StringTable.StringTable.GetMessageText(336970) & CStr(intEmp + 1), xmlEmployees(intEmp).ChildNodes, PayrollCode, GetResourceItem(176408), True, False, False) Then
                                ApplyAccessRights()
                                Exit Sub
                            End If

                            xmlDetails = Nothing
                            If Not Xero.modXero.GetAPIResponse(Me, GarvidexSettings.PayrollFormat, GetResourceItem(176860), xmlDetails, GetResourceItem(298066) & PayrollCode, "", False, Error_Message, False) Then
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, Error_Message, MsgBoxStyle.OkOnly, Nothing)
                                ApplyAccessRights()
                                Exit Sub
                            End If

                            ' An empty detail response is reported and the employee is skipped.
                            ' The loop continues with the next one.
                            If xmlDetails.Count = 0 Then
                                MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceItem(336988) & PayrollCode, MsgBoxStyle.OkOnly, Nothing)
                            Else

                                If Not TryReadNodeValue(GetResourceItem(336970) & CStr(intEmp + 1), xmlDetails(0).ChildNodes, FirstName, StringTable.StringTable.GetMessageText(337080), True, False, False) Then
                                    ApplyAccessRights()
                                    Exit Sub
                                End If

                                If Not TryReadNodeValue(StringTable.StringTable.GetMessageText(336970) & CStr(intEmp + 1), xmlDetails(0).ChildNodes, LastName, GetResourceItem(337102), True, False, False) Then
                                    ApplyAccessRights()
                                    Exit Sub
                                End If

                                ' Builds "last, separator, first", or just whichever name is
                                ' present. It is passed to the optional reads below in place of
                                ' the index-based label.
                                strDisplayName = LastName
                                If FirstName <> "" Then
                                    If LastName <> "" Then
                                        strDisplayName = strDisplayName & StringTable.StringTable.GetMessageText(16830) & FirstName
                                    Else
                                        strDisplayName = FirstName
                                    End If
                                End If

                                TryReadNodeValue(strDisplayName, xmlDetails(0).ChildNodes, DOB, GetResourceItem(340200), False, True, False)
                                TryReadNodeValue(strDisplayName, xmlDetails(0).ChildNodes, Email, GetResourceItem(101256), False, True, True)
                                TryReadNodeValue(strDisplayName, xmlDetails(0).ChildNodes, Mobile, StringTable.StringTable.GetMessageText(277082), False, True, True)
                                TryReadNodeValue(strDisplayName, xmlDetails(0).ChildNodes, Gender, StringTable.StringTable.GetMessageText(320722), False, True, False)

                                If Gender = StringTable.StringTable.GetMessageText(23732) Then
                                    Gender = GetResourceItem(275622)
                                End If
                                If Gender = GetResourceItem(32774) Then
                                    Gender = GetResourceItem(275606)
                                End If
                                If Gender = StringTable.StringTable.GetMessageText(23702) Then
                                    Gender = GetResourceItem(31058)
                                End If

                                TryReadNodeValue(strDisplayName, xmlDetails(0).ChildNodes, StartDate, GetResourceItem(26986), False, True, False)

                                If Not TryReadNodeValue(strDisplayName, xmlDetails(0).ChildNodes, strEarningsRateID, GetResourceItem(176978), False, True, False) Then
                                    strEarningsRateID = ""
                                End If

                                ' The rate stays 0 when no earnings line has the employee's rate
                                ' ID or its value does not convert. By the rate rule, a zero rate
                                ' never blocks a match.
                                sngRate = 0

                                ' This call overwrites xmlDetails with the earnings line nodes.
                                ' xmlDetails(0).ChildNodes is read before the call, so the search
                                ' works, but every read from the employee detail node has to
                                ' happen above this line.
                                If TryGetNodeByPath(xmlDetails(0).ChildNodes, xmlDetails, New String() {StringTable.StringTable.GetMessageText(349162), GetResourceItem(349188)}) Then
                                    For intLine = 0 To xmlDetails.Count - 1
                                        strLineRateID = ""
                                        If TryReadNodeValue(strDisplayName, xmlDetails(intLine).ChildNodes, strLineRateID, GetResourceItem(289292), False, True, False) Then
                                            If strLineRateID = strEarningsRateID Then
                                                strRatePerUnit = ""
                                                TryReadNodeValue(strDisplayName, xmlDetails(intLine).ChildNodes, strRatePerUnit, GetResourceItem(349218), False, True, False)
                                                ' When conversion fails, the rate keeps the 0 set
                                                ' above.
                                                Try
                                                    sngRate = CSng(strRatePerUnit)
                                                Catch ex As Exception
                                                End Try
                                                ' Rounds to four decimal places, so 25.123456
                                                ' becomes 25.1235 before it is stored as a Single.
                                                sngRate = CSng(Math.Round(sngRate * 10000, 0) / 10000)
                                                ' The first line whose rate ID matches wins.
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If

                                strPayGroupAPI = ""
                                intMatchIndex = -1

                                If Not IsRadioChecked(GetPayrollCodeRadio(Me)) Then
                                    apiStaffListItem = New ObsaTo.Core.StaffListItem
                                    apiStaffListItem.Surname = LastName
                                    apiStaffListItem.FirstName = FirstName
                                    intMatchIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(GetCurrentUsername(), _staffList, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(GetCurrentUsername(), apiStaffListItem, False, False, UsingXero(RunningParallel), _comodMain.IsPayroll(), False, False, False, False), False, False, UsingXero(RunningParallel), IsPayroll(), LookupKey, False)
                                Else
                                    intMatchIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(_staffList, LookupKey, PayrollCode, False, False, False)
                                End If

                                If intMatchIndex <> -1 Then
                                    strPayGroupAPI = _staffList.Items(intMatchIndex).PayGroup
                                End If

                                blnAddApiRow = True

                                For Each existingItem As ObsaTo.Core.StaffListItem In _staffList.Items

                                    ' The same rules as the NZ path: a missing date of birth never
                                    ' matches, and a blank email or mobile always agrees.
                                    If DOB <> "" Then
                                        dtDOB = CDate(DOB)
                                        blnDOBMatch = Date.Compare(dtDOB.Date, existingItem.DOB.Value.Date) = 0
                                    Else
                                        blnDOBMatch = False
                                    End If

                                    If sngRate <> existingItem.BaseHourlyRate Then
                                        blnRateMatch = sngRate > 0
                                    Else
                                        blnRateMatch = True
                                    End If

                                    blnEmailMatch = False
                                    blnMobileMatch = False

                                    blnEmailMatch = existingItem.Email = Email
                                    If Email = "" Then
                                        blnEmailMatch = True
                                    End If

                                    blnMobileMatch = existingItem.MobileNo = Mobile
                                    If Mobile = "" Then
                                        blnMobileMatch = True
                                    End If

                                    ' Same condition as a rate greater than zero. A different
                                    ' positive rate forces a mismatch.
                                    If sngRate <> existingItem.BaseHourlyRate AndAlso Not (sngRate <= 0) Then
                                        blnRateMatch = False
                                    End If

                                    If LastName = existingItem.Surname AndAlso
                                       FirstName = existingItem.FirstName AndAlso
                                       blnEmailMatch AndAlso blnMobileMatch AndAlso blnRateMatch AndAlso blnDOBMatch AndAlso
                                       strPayGroupAPI = existingItem.PayGroup AndAlso
                                       PayrollCode = If(RunningParallel, existingItem.ParallelPayrollCode, existingItem.ExternalPayrollCode) Then
                                        blnAddApiRow = False
                                        Exit For
                                    End If

                                Next

                                If blnAddApiRow Then
                                    GetGridRows(UctGridConvertedData).Add(Nothing, New Object() {True, LastName, FirstName, sngRate, DOB, strPayGroupAPI, "", PayrollCode, Email, Mobile, Gender, StartDate, intMatchIndex <> -1})
                                End If

                            End If

                        End If

                        ' Uses the index before it counts, the same as the NZ path, so the bar
                        ' stops one step short of 100.
                        SetProgressValue(pbrXero, CInt(intEmp / xmlEmployees.Count * 100))

                    Next

                Else
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, Error_Message, MsgBoxStyle.OkOnly, Nothing)
                End If

            End If

        End If

        ' Every early exit on the XML path also calls this before returning.
        ApplyAccessRights()

    End Sub

End Class
End Namespace
