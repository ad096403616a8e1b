' Reads employees from a roster service and lists, in the converted-data grid, those that have no
' identical record in the staff list yet. The one method works in stages. It clears the grid,
' resolves the payroll company, prompts for a secret using the configured API key, and loads the
' roster entries, stopping with a message if a step fails. It then matches each qualifying entry
' to a staff record by payroll code or by name. Finally it compares the entry against every staff
' item to decide whether it gets a row.
Imports WelroDex.clsAppTypes
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.ShiftUtils
Imports WelroDex.clsAppTypes.CloudRoster
Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

#Region " + Form Control "

#End Region

#Region " + Validating "
    Private Sub ImportStaffRows2()
        Dim clListEmployees As List(Of RosterSync.RosterUploader.RosterEntry) ' List of employees read from the roster
        Dim sName As String
        Dim sValidateResult As String
        Dim iMaxEmployees As Integer, i As Integer
        Dim sPayrollCode As String, sSurname As String, sFirstname As String
        Dim sDateOfBirth As String, sEmail As String, sGender As String, sStartDate As String
        Dim cRate As Single
        Dim sPayGroup As String
        Dim iIndexOfExisting As Integer
        Dim bAddToGrid As Boolean
        Dim ostaff As ObsaTo.Core.StaffListItem
        Dim oExisting As ObsaTo.Core.StaffListItem
        Dim bDOBMatch As Boolean
        Dim bRateMatch As Boolean
        Dim bemailmatch As Boolean
        Dim bGenderMatch As Boolean
        Dim bStartDateMatch As Boolean
        Dim oDOBValue As Object
        Dim datename As String
        Dim dtDateOfBirth As Date
        Dim sCompanyDetail As String
        Dim oAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced

        clListEmployees = New List(Of RosterSync.RosterUploader.RosterEntry)

        ' Initialization of components
        CType(GetGridRows(UctGridConvertedData), uctGrid.rowAddInfo).Clear()
        ' The pay group combo in column 10 is cleared before Populate, so it offers only the names
        ' from PayGroupNames.
        ClearStringList(CType(GetGridColumn(UctGridConvertedData, 10), uctGrid.columnInfo).ComboList.Items)
        CType(GetGridColumn(UctGridConvertedData, 10), uctGrid.columnInfo).ComboList.Populate(PayGroupNames)

        sName = ""
        sCompanyDetail = ""
        oAdvanced = Nothing
        ' Returning here leaves the grid empty, because its rows were already cleared above.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, sName, sCompanyDetail, False, False, oAdvanced) Then
            Return
        End If

        sValidateResult = ""
        sValidateResult = RosterSync.RosterUploader.PromptForSecret(Me, GarvidexSettings.Flare.APIKey, sName)

        ' A non-empty result is error text. It is shown with the resource caption and the import
        ' stops.
        If sValidateResult <> "" Then
            ShowMessageWithCaption(Me, sValidateResult, GetResourceItem(349460))
            Return
        End If

        ' sValidateResult is reused to receive the load error text when loading fails.
        If Not RosterSync.RosterUploader.LoadRosterEntries(clListEmployees, sValidateResult) Then
            MessageBox.modMessageBox.Show(Me, sValidateResult, StringTable.StringTable.GetMessageText(349460))
            Return
        End If

        '/// start import
        iMaxEmployees = clListEmployees.Count - 1
        For i = 0 To iMaxEmployees
            If clListEmployees(i).Person IsNot Nothing Then
                ' Only entries whose person status equals resource text 243138 are imported. All
                ' other entries, and entries without a Person, are skipped.
                If clListEmployees(i).Person.Status = GetResourceItem(243138) Then
                    sPayrollCode = IntToString(clListEmployees(i).Person.EmployeeNumber)
                    sSurname = clListEmployees(i).Person.Surname
                    sFirstname = clListEmployees(i).Person.FirstName
                    sDateOfBirth = CStr(clListEmployees(i).DateOfBirth)
                    sEmail = clListEmployees(i).Email
                    ' Gender, start date, rate and pay group are not read from the roster. They
                    ' start at these defaults.
                    sGender = ""
                    sStartDate = ""
                    cRate = 0
                    sPayGroup = ""
                    iIndexOfExisting = -1

                    If rdoPayrollCode.Checked Then
                        ' rdoPayrollCode picks the matching key: the external payroll code, or
                        ' otherwise the full name.
                        iIndexOfExisting = modAPIStaffv2_0.IndexOfExternalPayrollCode(_staffList, LookupKey, sPayrollCode, False, False, False)
                    Else
                        ostaff = New ObsaTo.Core.StaffListItem
                        ostaff.Surname = sSurname
                        ostaff.FirstName = sFirstname
                        ' A temporary StaffListItem is built only so the name is formatted by the
                        ' same FullName routine used for the staff list. That lets IndexOfName
                        ' compare like with like.
                        datename = _StaffListItem.modAPIStaffListItem.FullName(GetCurrentUsername(), ostaff, False, False, False, _comodMain.IsPayroll(), False, False, False, False)
                        iIndexOfExisting = modAPIStaffv2_0.IndexOfName(GetCurrentUsername(), _staffList, datename, False, False, False, _comodMain.IsPayroll(), LookupKey, False)
                    End If

                    ' The pay group comes from the matched staff record. With no match it stays
                    ' empty, so the duplicate test below only matches staff with an empty pay
                    ' group.
                    If iIndexOfExisting <> -1 Then
                        sPayGroup = _staffList.Items(iIndexOfExisting).PayGroup
                    End If

                    bAddToGrid = True
                    For Each oExisting In _staffList.Items
                        oDOBValue = If(sDateOfBirth = "", Date.MinValue, ParseDate(sDateOfBirth))

                        ' With no date of birth, bDOBMatch is False. The test at the end of the
                        ' loop can then never succeed, so such entries always get a grid row.
                        If sDateOfBirth = "" Then
                            bDOBMatch = False
                        Else
                            dtDateOfBirth = CDate(sDateOfBirth)
                            bDOBMatch = Date.Compare(dtDateOfBirth.Date, oExisting.DOB.Value.Date) = 0
                        End If

                        bRateMatch = True
                        bemailmatch = False
                        bGenderMatch = oExisting.Gender = sGender
                        bemailmatch = oExisting.Email = sEmail
                        bStartDateMatch = (Not oExisting.StartDate.Set And sStartDate = "") Or (oExisting.StartDate.Set And sStartDate = CStr(oExisting.StartDate.Value))

                        ' cRate is 0 here, so the rate test never fails. For example, 0 against a
                        ' staff rate of 25 leaves bRateMatch True.
                        If cRate <> oExisting.BaseHourlyRate AndAlso cRate > 0 Then
                            bRateMatch = False
                        End If

                        ' A row is skipped only when surname, first name, email, rate, date of
                        ' birth, pay group and payroll code all agree with one staff item. The
                        ' payroll code is compared with the parallel code when RunningParallel is
                        ' set.
                        If sSurname = oExisting.Surname AndAlso sFirstname = oExisting.FirstName AndAlso bemailmatch AndAlso bRateMatch AndAlso bDOBMatch _
                            AndAlso sPayGroup = oExisting.PayGroup _
                            AndAlso sPayrollCode = If(Not RunningParallel, oExisting.ExternalPayrollCode, oExisting.ParallelPayrollCode) Then
                            bAddToGrid = False
                            Exit For
                        End If
                    Next

                    ' Prepare to display on screen
                    If bAddToGrid Then
                        ' The date of birth is reformatted with the format string in resource
                        ' 12760. The last value records whether a staff record was matched by code
                        ' or name.
                        CType(GetGridRows(UctGridConvertedData), uctGrid.rowAddInfo).Add(Nothing, New Object() {True, sSurname, sFirstname, cRate, _
                            If(sDateOfBirth = "", "", Format(ParseDate(sDateOfBirth), CStr(GetResourceItem(12760)))), _
                            sPayGroup, "", sPayrollCode, sEmail, "", sGender, sStartDate, iIndexOfExisting <> -1})
                    End If
                End If
            End If
        Next
    End Sub

#End Region

End Class
End Namespace
