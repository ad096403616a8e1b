' Fills the import grid with staff from the payroll system that are new to the local staff list or
' differ from it, then sorts the grid and reapplies access rights. ImportStaffRows resolves the
' company credentials and sends an employee query. It deserialises the XML reply and walks each
' active employee, matching it by full name against _staffList and comparing rate, birth date,
' gender, start date, pay group and email. When supplier import is enabled, a vendor query
' follows, and suppliers matched by company-plus-contact name are added when unmatched or when
' their email differs. Each error branch shows a message, calls ApplyAccessRights and leaves the
' sub, so rows added before the error stay in the grid.
#Region "Imports"
Imports WelroDex.clDB_Reckon_Hosted
Imports WelroDex.clDB_QuickBooks_Online
Imports System.ServiceModel
Imports SolriNia.Service
Imports Payroll.Integration
#End Region

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits Form

    ''' <summary>
    ''' Reads Mappings, _staffList, LookupKey, PayGroupNames and GarvidexSettings, so these must be
    ''' ready before the call. The grid is emptied first, so each call rebuilds it from scratch
    ''' rather than appending to an earlier import.
    ''' </summary>
    Private Sub ImportStaffRows()

        '=============================================================================================
        'This sub builds up the staff information from the payroll API (employees and, if enabled,
        'suppliers) and adds the records that are new or have changed to the grid.
        '=============================================================================================

        Dim myUserID As String
        Dim MyPassword As String
        Dim AECodeDB As String
        Dim MyAdvancedSettings As clGlobalSettings.MyobSettings.clMYOBAdvanced
        Dim e As String

        Dim MyDeserialisedMyobResult As clDB_Reckon_Hosted.QBXML
        Dim MyEmployee As clDB_Reckon_Hosted.EmployeeRet
        Dim MyLastIndex As Integer
        Dim MyLastEarning As Integer

        Dim strNewStaffFirstNameMYOB As String
        Dim strNewStaffLastNameMYOB As String
        Dim strDateOfBirth As String
        Dim strEmail As String
        Dim strGender As String
        Dim strStartDate As String
        Dim strRate As String
        Dim strPayGroup As String
        Dim strCurrentStartDate As String
        Dim dtDate As Date
        Dim dtBirthDate As Date
        Dim tMyobRate As Single
        ' Index into _staffList of the staff member whose name matches the payroll employee, or -1
        ' when IndexOfName finds no match.
        Dim MyEquivBridaToStaffID As Integer
        Dim MyNewStaffMember As ObsaTo.Core.StaffListItem = Nothing

        Dim blnAddUser As Boolean
        Dim blnRateMatches As Boolean
        Dim blnDateOfBirthMatches As Boolean
        Dim blnGenderMatches As Boolean
        Dim blnStartDateMatches As Boolean

        Dim MyDeserialisedSupplierResult As clDB_Reckon_Hosted.QBXML
        Dim MySuppliers As List(Of ReckonApiBridge.VendorSummary)
        Dim MyLastSupplier As Integer
        Dim strCompanyName As String
        Dim strContactName As String
        Dim strSupplierName As String
        Dim strSupplierEmail As String
        Dim strSupplierPayGroup As String
        Dim strSupplierGender As String
        Dim strSupplierStartDate As String
        Dim MyEquivSupplierStaffID As Integer

        GetMyMYOBEmailForPayrollSystem(Mappings)
        GetMyobPassword(Mappings)
        GetUserIdForPayrollSystem(Mappings)
        GetPasswordForPayrollSystem(Mappings)

        ' Starts blank and is passed with MyPassword and MyAdvancedSettings into the company
        ' lookup below, which supplies the values used for the request.
        myUserID = ""

        ' Clearing the rows here means the duplicate and change checks below only decide what is
        ' shown for this run.
        UctGridConvertedData.usrRows.Clear()

        'Remove the items from the payroll staff combo box...
        CType(UctGridConvertedData.usrColumns(10).ComboList, uctGrid.clsComboList).Items.Clear()

        'Populate the combo list with the pay group names..
        UctGridConvertedData.usrColumns(10).ComboList.Populate(PayGroupNames)

        'Get the Key/Pass for current Company/Site...
        AECodeDB = GarvidexSettings.Sites(SiteIndex).SiteName
        MyPassword = ""
        MyAdvancedSettings = Nothing

        ' If the company cannot be resolved, both queries are skipped, but the sort and
        ' ApplyAccessRights at the end still run on the now-empty grid.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, AECodeDB, myUserID, MyPassword, False, False, MyAdvancedSettings) Then

            Payroll.Integration.ReckonApiBridge.LoadPayrollCredentials(myUserID, Mappings)

            Try

                e = ""

                'Get the staff information from the payroll system

                Try
                    Dim strResponseMessage As String = ""

                    ' On success the reply XML comes back in e. On failure the message text is
                    ' shown and the import stops before anything is added.
                    If Not ReckonApiBridge.SendPayrollRequest(Me, GarvidexSettings.PayrollFormat, ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.EmployeeQuery, StringTable.StringTable.GetMessageText(166844)), e, strResponseMessage, ReckonApiBridge.SyncMode.Synchronous, Nothing) Then
                        MessageBox.modMessageBox.Show(Me, strResponseMessage, StringTable.StringTable.GetMessageText(165838))
                        ApplyAccessRights()
                        Exit Sub
                    End If
                Catch ex As Exception
                    ' Err.Description carries the text of the exception just caught.
                    MessageBox.modMessageBox.Show(Me, Err.Description, StringTable.StringTable.GetMessageText(165838))
                    ApplyAccessRights()
                    Exit Sub
                End Try

                ' A blank reply skips the employee loop but still lets the supplier query run.
                If e <> "" Then

                    MyDeserialisedMyobResult = GenericXmlSerializer.DeserializeObject(Of clDB_Reckon_Hosted.QBXML)(e)

                    ' A negative status skips all employees. A status that is not numeric makes
                    ' CDbl throw, and that is reported by the outer handler.
                    If CDbl(MyDeserialisedMyobResult.QBXMLMsgsRs.EmployeeQueryRs.statusCode) >= 0 Then

                        If MyDeserialisedMyobResult.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet IsNot Nothing Then

                            ' With an empty list this is -1, so the For loop runs zero times.
                            MyLastIndex = MyDeserialisedMyobResult.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet.Count - 1

                            For MyCount As Integer = 0 To MyLastIndex

                                MyEmployee = MyDeserialisedMyobResult.QBXMLMsgsRs.EmployeeQueryRs.EmployeeRet(MyCount)

                                ' Only employees whose IsActive text equals this one message
                                ' string are considered, and all others are passed over without a
                                ' row.
                                If MyEmployee.IsActive = StringTable.StringTable.GetMessageText(178202) Then

                                    If MyEmployee.EmployeePayrollInfo Is Nothing Then
                                        ' A single active employee without payroll info stops the
                                        ' whole import, not just that employee. Rows already added
                                        ' stay in the grid.
                                        MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(163688) & MyEmployee.Name & StringTable.StringTable.GetMessageText(163776), StringTable.StringTable.GetMessageText(143256))
                                        ApplyAccessRights()
                                        Exit Sub
                                    End If

                                    strNewStaffLastNameMYOB = MyEmployee.LastName
                                    strNewStaffFirstNameMYOB = MyEmployee.FirstName

                                    strDateOfBirth = If(MyEmployee.BirthDate IsNot Nothing, MyEmployee.BirthDate, "")

                                    strEmail = ""

                                    Try
                                        strEmail = If(MyEmployee.Email, "")
                                    Catch ex As Exception
                                    End Try

                                    strGender = If(MyEmployee.Gender IsNot Nothing, MyEmployee.Gender, "")
                                    ' Strips one fixed piece of text from the gender value so it
                                    ' can be compared with the stored staff gender at 218.
                                    strGender = strGender.Replace(StringTable.StringTable.GetMessageText(349552), "")

                                    If MyEmployee.HiredDate IsNot Nothing Then
                                        dtDate = ParseDate(MyEmployee.HiredDate)
                                        ' Formatting with the same format string as 226 lets the
                                        ' start dates be compared as text.
                                        strStartDate = dtDate.ToString(StringTable.StringTable.GetMessageText(131112))
                                    Else
                                        strStartDate = ""
                                    End If

                                    'Get the first rate from the earnings...
                                    strRate = StringTable.StringTable.GetMessageText(5324)

                                    If MyEmployee.EmployeePayrollInfo.Earnings IsNot Nothing Then
                                        If MyEmployee.EmployeePayrollInfo.Earnings.Count > 0 Then

                                            MyLastEarning = MyEmployee.EmployeePayrollInfo.Earnings.Count - 1

                                            For MyEarningCount As Integer = 0 To MyLastEarning
                                                If MyEmployee.EmployeePayrollInfo.Earnings(MyEarningCount).Rate IsNot Nothing Then
                                                    strRate = MyEmployee.EmployeePayrollInfo.Earnings(MyEarningCount).Rate
                                                    Exit For
                                                End If
                                            Next

                                        End If
                                    End If

                                    strPayGroup = ""

                                    ' The lookup key is first name, separator text, then last
                                    ' name, so employees are matched by full name only.
                                    MyEquivBridaToStaffID = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(LookupKey, _staffList, strNewStaffFirstNameMYOB & StringTable.StringTable.GetMessageText(4832) & strNewStaffLastNameMYOB, False, False, False, False, LookupKey, False)

                                    If MyEquivBridaToStaffID <> -1 Then
                                        strPayGroup = _staffList.Items(MyEquivBridaToStaffID).PayGroup
                                    End If

                                    If MyEquivBridaToStaffID <> -1 Then

                                        ' The matched staff member is compared field by field. A
                                        ' row is added only if something differs, and it carries a
                                        ' trailing True flag that unmatched rows lack.
                                        MyNewStaffMember = _staffList.Items(MyEquivBridaToStaffID)

                                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                                        'Staff that match on every field are not added to the grid
                                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                                        blnAddUser = True
                                        tMyobRate = 0

                                        If strDateOfBirth <> "" Then
                                            dtBirthDate = ParseDate(strDateOfBirth)
                                        Else
                                            dtBirthDate = Date.MinValue
                                        End If

                                        ' A blank payroll birth date always counts as a mismatch.
                                        ' Otherwise both dates are reduced to short-date text, so
                                        ' the times of day are ignored.
                                        If strDateOfBirth = "" Then
                                            blnDateOfBirthMatches = False
                                        Else
                                            dtDate = CDate(strDateOfBirth)
                                            blnDateOfBirthMatches = (dtDate.ToShortDateString = MyNewStaffMember.DOB.Value.ToShortDateString)
                                        End If

                                        ' When no earning rate was found, the staff member's own
                                        ' rate is used, so the rate comparison passes. A rate of
                                        ' "25.50" becomes 25.5 and matches a BaseHourlyRate of
                                        ' 25.5.
                                        If strRate = StringTable.StringTable.GetMessageText(5324) Then
                                            tMyobRate = MyNewStaffMember.BaseHourlyRate
                                        Else
                                            ' A rate that is not numeric makes CSng throw, which
                                            ' the outer handler reports before ending the import.
                                            tMyobRate = CSng(strRate)
                                        End If

                                        blnRateMatches = (tMyobRate = MyNewStaffMember.BaseHourlyRate)

                                        ' A stored staff email takes priority over the payroll
                                        ' email in the grid row. This also affects the email test
                                        ' at 247.
                                        If Not String.IsNullOrEmpty(MyNewStaffMember.Email) Then
                                            strEmail = MyNewStaffMember.Email
                                        End If

                                        blnGenderMatches = False
                                        blnStartDateMatches = False

                                        blnGenderMatches = (MyNewStaffMember.Gender = strGender)

                                        strCurrentStartDate = ""

                                        ' If ToString throws, CStr is used instead, so
                                        ' strCurrentStartDate always ends up with text or stays
                                        ' blank.
                                        Try
                                            strCurrentStartDate = MyNewStaffMember.StartDate.Value.ToString(StringTable.StringTable.GetMessageText(131112))
                                        Catch ex As Exception
                                            strCurrentStartDate = CStr(MyNewStaffMember.StartDate.Value)
                                        End Try

                                        ' For example, a set start date of "01/02/2020" on both
                                        ' sides gives True, and an unset start date with a blank
                                        ' hire date also gives True.
                                        If strStartDate IsNot Nothing OrElse strCurrentStartDate = "" Then
                                            ' And binds tighter than Or, and neither
                                            ' short-circuits, so this reads Not((Set And differing) Or
                                            ' (Not Set And payroll date not blank)). strStartDate
                                            ' is always assigned by this point, blank when there
                                            ' is no hire date, so ToString does not see Nothing.
                                            blnStartDateMatches = Not (MyNewStaffMember.StartDate.Set And strStartDate.ToString <> strCurrentStartDate Or Not MyNewStaffMember.StartDate.Set And strStartDate.ToString <> "")
                                        Else
                                            blnStartDateMatches = True
                                        End If

                                        ' Only a match on surname, first name, rate, birth date
                                        ' and pay group clears the add flag. The two lines below
                                        ' can turn it back on.
                                        If strNewStaffLastNameMYOB = MyNewStaffMember.Surname AndAlso strNewStaffFirstNameMYOB = MyNewStaffMember.FirstName AndAlso blnRateMatches AndAlso blnDateOfBirthMatches AndAlso strPayGroup = MyNewStaffMember.PayGroup Then
                                            blnAddUser = False
                                        End If

                                        ' A gender or start-date mismatch forces the row even when
                                        ' every field in the test above matched.
                                        blnAddUser = blnAddUser Or Not (blnGenderMatches And blnStartDateMatches)
                                        ' Email only forces a row when the stored email is blank
                                        ' and the payroll system supplies one. In that case
                                        ' strEmail still holds the payroll value, for example a
                                        ' blank stored email and a payroll email "a@b" gives a
                                        ' row.
                                        blnAddUser = blnAddUser Or (MyNewStaffMember.Email = "" AndAlso MyNewStaffMember.Email <> strEmail)

                                        If blnAddUser Then
                                            'Add the member to the grid...
                                            UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, strNewStaffLastNameMYOB, strNewStaffFirstNameMYOB, tMyobRate, strDateOfBirth, strPayGroup, "", "", strEmail, "", strGender, strStartDate, False, True})
                                        End If

                                        MyNewStaffMember = Nothing

                                    Else

                                        'Add the new member to the grid...
                                        UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, strNewStaffLastNameMYOB, strNewStaffFirstNameMYOB, strRate, strDateOfBirth, strPayGroup, "", "", strEmail, "", strGender, strStartDate, False})

                                    End If

                                End If

                                MyEmployee = Nothing

                            Next

                        End If

                    End If

                End If

                ' Suppliers are fetched only when the global supplier setting is on. Clearing e
                ' keeps the check at 295 tied to the vendor reply alone.
                If _comodFiles.GlobalSettings.MYOB.EnableSuppliers Then

                    'Get the supplier information from the payroll system

                    e = ""

                    Try
                        Dim strSupplierMessage As String = ""

                        If Not ReckonApiBridge.SendPayrollRequest(Me, GarvidexSettings.PayrollFormat, ReckonApiBridge.BuildHeaderValue(ReckonApiBridge.MessagePart.VendorQuery, StringTable.StringTable.GetMessageText(166844)), e, strSupplierMessage, ReckonApiBridge.SyncMode.Synchronous, Nothing) Then
                            MessageBox.modMessageBox.Show(Me, strSupplierMessage, StringTable.StringTable.GetMessageText(165838))
                            ApplyAccessRights()
                            Exit Sub
                        End If
                    Catch ex As Exception
                        MessageBox.modMessageBox.Show(Me, Err.Description, StringTable.StringTable.GetMessageText(165838))
                        ApplyAccessRights()
                        Exit Sub
                    End Try

                    If e <> "" Then

                        MyDeserialisedSupplierResult = GenericXmlSerializer.DeserializeObject(Of clDB_Reckon_Hosted.QBXML)(e)

                        ' Unlike the employee path, the vendor list is checked for Nothing before
                        ' the status code is read.
                        If MyDeserialisedSupplierResult.QBXMLMsgsRs.VendorQueryRs.VendorRet IsNot Nothing Then

                            If CDbl(MyDeserialisedSupplierResult.QBXMLMsgsRs.VendorQueryRs.statusCode) >= 0 Then

                                ' BuildVendorSummaries turns the reply into summaries carrying
                                ' IsActive, CompanyName, ContactName and Email.
                                MySuppliers = ReckonApiBridge.BuildVendorSummaries(MyDeserialisedSupplierResult)

                                MyLastSupplier = MySuppliers.Count - 1

                                For MySupplierCount As Integer = 0 To MyLastSupplier

                                    If MySuppliers(MySupplierCount).IsActive Then

                                        strCompanyName = MySuppliers(MySupplierCount).CompanyName
                                        strContactName = MySuppliers(MySupplierCount).ContactName

                                        ' Suppliers without a company name are skipped entirely.
                                        If strCompanyName <> "" Then

                                            strSupplierName = strCompanyName

                                            If strContactName <> "" Then
                                                ' The lookup name is company, separator, then
                                                ' contact, so a company A with contact B is looked
                                                ' up as A, the separator and B. With no contact, it
                                                ' is the company name alone.
                                                strSupplierName = strSupplierName & StringTable.StringTable.GetMessageText(4832) & strContactName
                                            End If

                                            MyEquivSupplierStaffID = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(LookupKey, _staffList, strSupplierName, False, False, False, False, LookupKey, False)

                                            strSupplierEmail = MySuppliers(MySupplierCount).Email

                                            If MyEquivSupplierStaffID = -1 Then
                                                strSupplierPayGroup = ""
                                            Else
                                                strSupplierPayGroup = _staffList.Items(MyEquivSupplierStaffID).PayGroup
                                            End If

                                            If MyEquivSupplierStaffID = -1 Then
                                                strSupplierGender = ""
                                            Else
                                                strSupplierGender = _staffList.Items(MyEquivSupplierStaffID).Gender
                                            End If

                                            ' The start date comes from the matched staff record
                                            ' only when that record has one set, because the
                                            ' payroll supplier reply gives no start date here.
                                            If MyEquivSupplierStaffID <> -1 AndAlso _staffList.Items(MyEquivSupplierStaffID).StartDate.Set Then
                                                strSupplierStartDate = _staffList.Items(MyEquivSupplierStaffID).StartDate.Value.ToString(StringTable.StringTable.GetMessageText(131112))
                                            Else
                                                strSupplierStartDate = ""
                                            End If

                                            ' Only a missing match or a changed email adds a
                                            ' supplier row. The other fields are not compared.
                                            If MyEquivSupplierStaffID = -1 OrElse _staffList.Items(MyEquivSupplierStaffID).Email <> strSupplierEmail Then
                                                'Add the supplier to the grid...
                                                UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, strContactName, strCompanyName, 0, "", strSupplierPayGroup, "", "", strSupplierEmail, "", strSupplierGender, strSupplierStartDate, True, Not (MyEquivSupplierStaffID = -1)})
                                            End If

                                        End If

                                    End If

                                Next

                            End If

                        End If

                    End If

                End If

            Catch ex As Exception
                ' Catches anything from the steps above, such as a failed deserialisation or a bad
                ' number conversion. It reports the message and ends the import, keeping the rows
                ' added so far.
                MessageBox.modMessageBox.Show(Me, ex.Message, StringTable.StringTable.GetMessageText(143256))
                ApplyAccessRights()
                Exit Sub
            End Try

        End If

        If _comodFiles.GlobalSettings.MYOB.EnableSuppliers Then
            ' With suppliers enabled, the sort is on column 12, where employees hold False and
            ' suppliers True. Otherwise it is on column 2, the first-name slot.
            UctGridConvertedData.usrSort(12, SortOrder.Ascending, 2)
        Else
            UctGridConvertedData.usrSort(2, SortOrder.Ascending, 1)
        End If

        ' Runs on the normal path as well, so access rights are reapplied after every call,
        ' whether or not any rows were added.
        ApplyAccessRights()

    End Sub

End Class
End Namespace
