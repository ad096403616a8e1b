' Fetches employees from the Reckon One payroll API and lists in the converted-data grid those
' that have no unchanged counterpart in the local staff list. It resolves the company book,
' optionally prompts for credentials, sets the company info and then downloads the employees. For
' each employee it works out a gender text, base rate and dates, and looks up a local staff entry
' by payroll code or by name to borrow its pay group. A row is added only when no local entry
' agrees on name, email, rate, date of birth, pay group and external code.
Imports ObsaTo

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    Private Sub ImportStaffIntoGrid()

        Dim Staff As List(Of Reckon_One.modReckon_One.Employees)
        Dim BookID As String = ""
        Dim UserEmail As String = ""
        Dim Password As String = ""
        Dim ErrorMsg As String = ""
        Dim ExternalKey As String = ""
        Dim LastName As String = ""
        Dim FirstName As String = ""
        Dim MYOB As clGlobalSettings.MyobSettings = Nothing
        Dim frmCred As frmPromptCred
        Dim UserID As String = ""
        Dim Rate As Single = 0
        Dim Gender As String = ""
        Dim GenderText As String = ""
        Dim PayGroup As String = ""
        Dim DOB As String = ""
        Dim ParsedDOB As Date
        Dim StartDate As String = ""
        Dim rStaff As clStaff.Entry
        Dim StaffIDX As Integer = -1
        Dim Email As String = ""
        Dim ClockEmail As String = ""
        Dim Mobile As String = ""
        Dim NeedUpdate As Boolean
        Dim RateMatches As Boolean
        Dim EmailMatches As Boolean
        Dim GenderMatches As Boolean
        Dim DOBMatches As Boolean
        Dim StartDateMatches As Boolean
        Dim muaMYOB As clGlobalSettings.MyobSettings.clMYOBAdvanced = Nothing

        Staff = New List(Of Reckon_One.modReckon_One.Employees)

        ' Each import starts from an empty grid, and the pay-group combo in column 10 is refilled
        ' from PayGroupNames.
        CType(GetGridRows(UctGridConvertedData), uctGrid.rowAddInfo).Clear()
        DirectCast(GetColumnComboList(GetGridColumn(UctGridConvertedData, 10)), uctGrid.clsComboList).Items.Clear()
        DirectCast(GetGridColumn(UctGridConvertedData, 10), uctGrid.columnInfo).ComboList.Populate(PayGroupNames)

        BookID = ""
        UserEmail = ""
        Password = ""

        ' When the company cannot be resolved the method stops here and the grid stays empty.
        If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, BookID, "", False, False, muaMYOB) Then
            Exit Sub
        End If

        UserEmail = CStr(GetMyobEmailAddress(Mappings))
        Password = CStr(GetMyobPassword(Mappings))
        ErrorMsg = ""

        MYOB = Mappings
        UserID = MYOB.UserID

        ' Cancelling the credential prompt also leaves the grid cleared and empty.
        If MYOB.PromptCred Then
            frmCred = New frmPromptCred(GarvidexSettings.PayrollFormat)
            frmCred.ShowDialog(Me)
            frmCred.Dispose()
            If frmCred.retCancelled Then
                Exit Sub
            End If
            UserID = frmCred.retUserID
        End If

        ' An empty returned message means the company info was set; any other text is shown and
        ' ends the import.
        ErrorMsg = CStr(Reckon_One.modReckon_One.SetCompanyInfo(Me, UserEmail, Password, BookID, MYOB.UseManualXeroAuth))
        MYOB = Nothing

        If ErrorMsg <> "" Then
            ShowMessageWithCaption(Me, ErrorMsg, StringTable.StringTable.GetMessageText(349460))
            Exit Sub
        End If

        'get staff
        If Reckon_One.modReckon_One.GetEmployees(Me, Staff, ErrorMsg) = False Then
            ShowMessageWithCaption(Me, ErrorMsg, StringTable.StringTable.GetMessageText(349460))
            Exit Sub
        End If

        For x As Integer = 0 To Staff.Count - 1
            ExternalKey = Staff.Item(x).EmployeeInfo.ContactId
            LastName = Staff.Item(x).EmployeeInfo.SurnameBusinessName
            FirstName = Staff.Item(x).EmployeeInfo.FirstNameBranchName
            ' DOB and GenderText are reset for each employee so values from the previous employee
            ' do not carry over.
            DOB = ""
            GenderText = CStr(GetResourceItem(31058))

            If Staff.Item(x).EmployeeInfo.EmployeeData.PersonalDetail IsNot Nothing Then
                If Staff.Item(x).EmployeeInfo.EmployeeData.PersonalDetail.DateOfBirth IsNot Nothing Then
                    DOB = Staff.Item(x).EmployeeInfo.EmployeeData.PersonalDetail.DateOfBirth
                End If

                If Staff.Item(x).EmployeeInfo.EmployeeData.PersonalDetail.Gender IsNot Nothing Then
                    Gender = Staff.Item(x).EmployeeInfo.EmployeeData.PersonalDetail.Gender
                    ' Gender code "0" and code "1" each map to their own text, and any other code
                    ' maps to the default text.
                    If Gender = CStr(0) Then
                        GenderText = StringTable.StringTable.GetMessageText(275622)
                    ElseIf Gender = CStr(1) Then
                        GenderText = StringTable.StringTable.GetMessageText(275606)
                    Else
                        GenderText = StringTable.StringTable.GetMessageText(31058)
                    End If
                Else
                    GenderText = CStr(GetResourceItem(31058))
                End If
            End If

            Email = Staff.Item(x).EmployeeInfo.Email
            Mobile = Staff.Item(x).EmployeeInfo.MobileNumber

            ' Rate stays 0 unless an earning is flagged as base rate, and the first such earning
            ' wins.
            Rate = 0
            StartDate = ""
            If Staff.Item(x).EmployeeInfo.EmployeeData.HireDate IsNot Nothing Then
                StartDate = Staff.Item(x).EmployeeInfo.EmployeeData.HireDate
            End If

            If Staff.Item(x).EmployeeInfo.EmployeeData.PaySetup IsNot Nothing Then
                If Staff.Item(x).EmployeeInfo.EmployeeData.PaySetup.Earnings IsNot Nothing Then
                    For gr As Integer = 0 To Staff.Item(x).EmployeeInfo.EmployeeData.PaySetup.Earnings.Count - 1
                        If Staff.Item(x).EmployeeInfo.EmployeeData.PaySetup.Earnings(gr).IsBaseRate Then
                            Rate = CSng(Staff.Item(x).EmployeeInfo.EmployeeData.PaySetup.Earnings(gr).Rate.Value)
                            Exit For
                        End If
                    Next
                End If
            End If

            PayGroup = ""

            'does staff exists
            StaffIDX = -1
            If rdoPayrollCode.Checked Then
                StaffIDX = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(_staffList, LookupKey, ExternalKey, False, False, False)
            Else
                rStaff = New clStaff.Entry
                rStaff.Surname = LastName
                rStaff.FirstName = FirstName
                StaffIDX = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(LookupKey, _staffList, rStaff.FullName(False, False, False, False), False, False, False, False, LookupKey, False)
            End If

            If StaffIDX <> -1 Then
                PayGroup = _staffList.Items(StaffIDX).PayGroup
            End If

            NeedUpdate = True

            ' Every local entry is checked, and one full match is enough to skip this employee.
            For Each Item As ObsaTo.Core.StaffListItem In _staffList.Items
                If DOB = "" Then
                    ParsedDOB = DateTime.MinValue
                Else
                    ParsedDOB = ParseDate(DOB)
                End If

                ' The date of birth counts as matching when the API gives none, or when both are
                ' set and give the same short date. It fails when the local entry has no date but
                ' the API has one.
                DOBMatches = Not ((Not Item.DOB.Set And DOB <> "") Or (Item.DOB.Set AndAlso DOB <> "" AndAlso ParseDate(DOB).ToShortDateString() <> Item.DOB.Value.ToShortDateString()))

                RateMatches = True
                EmailMatches = False
                GenderMatches = (Item.Gender = GenderText)

                ClockEmail = ""
                ' In centralised-bureau mode at a location that is not the bureau, ClockEmail
                ' stays empty. An employee with an email then never matches and is always listed.
                If GarvidexSettings.CentralisedPayrollBureau AndAlso GarvidexSettings.ThisLocationIsPayrollBureau Then
                    ClockEmail = Item.Email
                ElseIf Not GarvidexSettings.CentralisedPayrollBureau Then
                    ClockEmail = Item.Email
                End If

                EmailMatches = (ClockEmail = Email)

                StartDateMatches = Item.StartDate.Set AndAlso StartDate = CStr(Item.StartDate.Value)

                ' An API rate of 0 matches any local rate. With a local rate of 25, an API rate of
                ' 0 matches and an API rate of 30 does not.
                If Rate <> Item.BaseHourlyRate Then
                    If Rate > 0 Then
                        RateMatches = False
                    End If
                End If

                ' When running in parallel, the external key is compared with the parallel payroll
                ' code instead of the normal one.
                If LastName = Item.Surname AndAlso FirstName = Item.FirstName AndAlso EmailMatches AndAlso RateMatches AndAlso DOBMatches AndAlso PayGroup = Item.PayGroup AndAlso ExternalKey = If(RunningParallel, Item.ParallelPayrollCode, Item.ExternalPayrollCode) Then
                    NeedUpdate = False
                    Exit For
                End If
            Next

            If NeedUpdate Then
                ' The new row is pre-ticked. Its last value records whether an existing staff
                ' entry was found by the lookup.
                DirectCast(GetGridRows(UctGridConvertedData), uctGrid.rowAddInfo).Add(Nothing, New Object() {True, LastName, FirstName, Rate, DOB, PayGroup, "", ExternalKey, Email, "", GenderText, StartDate, StaffIDX <> -1})
            End If

        Next

    End Sub

End Class
End Namespace
