' Fills the import grid with employees fetched from the HR cloud service that either have no local
' staff record or differ from it. It first resolves the payroll company and rate IDs, sets an
' access token and downloads every employee. Any failure in those steps shows a message and stops
' before rows are added. Each employee that has not been terminated is looked up by full name in
' _staffList. A matched record is compared on name, email, birth date, hourly rate and pay group,
' and only unmatched or differing employees become rows.
Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits Form

    Private Sub ImportSelectedStaff()

        Dim LochRateID As String, myobRateID As String
        Dim MYOBAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced

        Dim EmployeeMaster As List(Of HR3._comodHR3.Employees)
        Dim FirstNameExisting As String, SurnameExisting As String, HrlyRateExisting As Single, StartDateExisting As String, EmailExisting As String, DOBExisting As String, lochGender As String
        Dim EmailMatched As Boolean
        Dim RateMatched As Boolean

        Dim ParallelStr As String

        Dim j As Integer
        Dim StartDate As Date, DOBDate As Date, DOBMatched As Boolean

        Dim tmpGrdEmails As String
        Dim nodeCheckCloudStaff As ObsaTo.Core.StaffListItem
        Dim nonMatchingEmployee As Boolean

        Dim EntryPayGroup As String

        ' Clearing the rows and repopulating the pay-group list of column 10 comes before any
        ' early exit, so a failed resolve or fetch leaves an empty grid rather than rows from an
        ' earlier run.
        CType(GetGridRows(GetConvertedDataGrid(Me)), uctGrid.rowAddInfo).Clear()
        CType(GetGridColumn(GetConvertedDataGrid(Me), 10), uctGrid.columnInfo).ComboList.Populate(PayGroupNames)

        LochRateID = ""
        myobRateID = ""
        MYOBAdvanced = Nothing

        ' TryResolveMyobCompany fills LochRateID, myobRateID and MYOBAdvanced through its
        ' arguments; when it returns False the method exits without a message of its own.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, LochRateID, myobRateID, False, False, MYOBAdvanced) Then
            Exit Sub
        End If

        Dim strError As String = ""

        ' An empty string from SetAccessToken means success; any other text is treated as the
        ' error to show.
        strError = CStr(HR3._comodHR3.SetAccessToken(GarvidexSettings.Sites(SiteIndex).SiteName, LochRateID))
        If strError <> "" Then
            MessageBox.modMessageBox.Show(Me, strError, CStr(GetResourceItem(349460)))
            Exit Sub
        End If

        EmployeeMaster = New List(Of HR3._comodHR3.Employees)

        'Get employee 
        If Not HR3._comodHR3.GetEmployees(Mappings, Mappings.UseMYOBCloud, Mappings.RemoteIPAddress, EmployeeMaster, False, strError) Then
            ShowMessageWithCaption(Me, strError, GetResourceItem(349460))
            Exit Sub
        End If

        Dim pntr As Integer

        Dim EmployeeEntry As clStaff.Entry

        Dim it As Integer
        it = EmployeeMaster.Count - 1

        For j = 0 To it
            'Skip employees that have been terminated
            If EmployeeMaster(j).Employee.Termdate.HasValue Then
                If IsDate(EmployeeMaster(j).Employee.Termdate.Value) Then
                    Continue For
                End If
            End If

            ParallelStr = ""

            SurnameExisting = EmployeeMaster(j).EmployeeDetails.Surname
            FirstNameExisting = EmployeeMaster(j).EmployeeDetails.Firstname

            If EmployeeMaster(j).EmployeeDetails.Birthdate.HasValue AndAlso IsDate(EmployeeMaster(j).EmployeeDetails.Birthdate.Value) Then
                DOBDate = EmployeeMaster(j).EmployeeDetails.Birthdate.Value
                DOBExisting = DOBDate.ToString(StringTable.GetMessageText(131112))
            Else
                DOBExisting = ""
            End If

            EmailExisting = EmployeeMaster(j).EmployeeDetails.Email

            lochGender = EmployeeMaster(j).EmployeeDetails.sex

            ' Two recognised gender values are translated to their display equivalents; any other
            ' value, including an empty one, falls through to a single default.
            If lochGender = CStr(GetResourceItem(23732)) Then
                lochGender = CStr(GetResourceItem(275622))
            ElseIf lochGender = StringTable.GetMessageText(32774) Then
                lochGender = StringTable.GetMessageText(275606)
            Else
                lochGender = StringTable.GetMessageText(31058)
            End If

            If EmployeeMaster(j).EmployeeDetails.Hireddate.HasValue AndAlso IsDate(EmployeeMaster(j).EmployeeDetails.Hireddate.Value) Then
                StartDate = EmployeeMaster(j).EmployeeDetails.Hireddate.Value
                StartDateExisting = StartDate.ToString(CStr(GetResourceItem(131112)))
            Else
                StartDateExisting = ""
            End If

            ' The rate stays 0 when Stdrate is null or cannot be converted, because the exception
            ' is swallowed.
            HrlyRateExisting = 0

            Try
                HrlyRateExisting = CSng(EmployeeMaster(j).EmployeeDetails.Stdrate.Value)
            Catch ex As Exception
            End Try

            EntryPayGroup = ""
            pntr = -1

            EmployeeEntry = New clStaff.Entry

            With EmployeeEntry
                .Surname = SurnameExisting
                .FirstName = FirstNameExisting
            End With

            ' The lookup key is built from surname and first name only, so pntr stays -1 when no
            ' local record has that full name.
            pntr = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(LookupKey, _staffList, EmployeeEntry.FullName(False, False, False, False), False, False, False, False, LookupKey, False)

            If pntr <> -1 Then
                EntryPayGroup = _staffList.Items(pntr).PayGroup
            End If

            nonMatchingEmployee = True

            If pntr <> -1 Then
                nodeCheckCloudStaff = _staffList.Items(pntr)

                With nodeCheckCloudStaff

                    ' The payroll code shown comes from the matched local record; for employees
                    ' with no match ParallelStr stays empty.
                    If RunningParallel Then
                        ParallelStr = .ParallelPayrollCode
                    Else
                        ParallelStr = .ExternalPayrollCode
                    End If

                    ' A missing HR birth date counts as a mismatch, so such an employee is always
                    ' listed even if every other field agrees.
                    If DOBExisting = "" Then
                        DOBMatched = False
                    Else
                        DOBDate = CDate(DOBExisting)
                        DOBMatched = (DOBDate.ToShortDateString = .DOB.Value.ToShortDateString)
                    End If

                    RateMatched = True
                    EmailMatched = False

                    tmpGrdEmails = ""
                    ' In a centralised bureau setup, a location that is not the bureau compares
                    ' against an empty string, so the emails match only when the HR email is also
                    ' empty.
                    If GarvidexSettings.CentralisedPayrollBureau AndAlso GarvidexSettings.ThisLocationIsPayrollBureau Then
                        tmpGrdEmails = .Email
                    ElseIf Not GarvidexSettings.CentralisedPayrollBureau Then
                        tmpGrdEmails = .Email
                    End If

                    EmailMatched = (tmpGrdEmails = EmailExisting)

                    ' A zero or negative HR rate never counts as a difference. For example, HR 0
                    ' against local 25 still matches, while HR 26 against local 25 does not.
                    If HrlyRateExisting <> .BaseHourlyRate AndAlso Not (HrlyRateExisting <= 0) Then
                        RateMatched = False
                    End If

                    ' All of these tests must pass for the employee to be left out of the grid.
                    If SurnameExisting = .Surname AndAlso FirstNameExisting = .FirstName AndAlso EmailMatched AndAlso RateMatched AndAlso DOBMatched AndAlso EntryPayGroup = .PayGroup Then
                        nonMatchingEmployee = False
                    End If
                End With
            End If

            ' The row is ticked for import by default, and its last value is True when a local
            ' record was found, which separates updates from new staff.
            If nonMatchingEmployee Then
                CType(GetConvertedDataGrid(Me), uctGrid).usrRows.Add(Nothing, New Object() {True, SurnameExisting, FirstNameExisting, HrlyRateExisting, DOBExisting, EntryPayGroup, "", ParallelStr, EmailExisting, "", lochGender, StartDateExisting,
                                                                            pntr <> -1})
            End If
        Next

    End Sub

End Class
End Namespace
