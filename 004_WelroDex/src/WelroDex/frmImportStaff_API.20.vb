' Builds a review grid of payroll employees fetched through the KeyPay module that have no exact
' counterpart in the local staff list, and lets the user tick or untick highlighted rows in bulk.
' ImportStaffRecords clears the grid, resolves the company and credentials, fetches the employees,
' and adds a row for each one that fails a field-by-field match against _staffList.
' HighlightMatchingRows then walks the grid's rows in UctGridConvertedData, using a label's back
' colour to decide which rows follow the select checkbox.
Imports WelroDex.StaffUtilsv2_0

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only rows whose first cell has the same back colour as the update label are changed; their
    ''' first cell takes the checked state of the select checkbox. Rows of any other colour keep
    ''' their value.
    ''' </summary>
    Private Sub HighlightMatchingRows(sender As Object, e As EventArgs)

        Dim RowCount As Integer
        Dim CurrentRow As Integer

        ' An empty grid gives -1 here, so the loop does not run.
        RowCount = UctGridConvertedData.usrRows.Count - 1

        For CurrentRow = 0 To RowCount

            If UctGridConvertedData(0, CurrentRow).BackColour = CType(GetUpdateLabel(Me), Control).BackColor Then

                SetCellValue(UctGridConvertedData(0, CurrentRow), IsCheckBoxChecked(GetSelGreenCheckBox(Me)))

            End If
        Next

    End Sub

    ''' <summary>
    ''' The grid is cleared first, so an early exit at any later step leaves it empty.
    ''' </summary>
    Private Sub ImportStaffRecords()

        Dim strMessage As String = ""
        Dim strError As String = ""

        Dim Res As clGlobalSettings.MyobSettings
        Dim PayrollCode As String
        Dim fp As frmPromptCred

        Dim CurrentEmployee As ObsaTo.Core.StaffListItem
        Dim StaffRecord As ObsaTo.Core.StaffListItem

        Dim Surname As String
        Dim FirstName As String
        Dim BasicHourlyRate As Single
        Dim DateOfBirth As String
        Dim PayGroup As String
        Dim PayrollCodeValue As String
        Dim email As String
        Dim Gender As String
        Dim StartDate As String

        Dim CurrentPayGroupIndex As Integer

        Dim Employees As List(Of KeyPay.clsKeyPayEmployees)

        Dim CurrentEmployeeIndex As Integer

        Dim BirthDay As Date
        Dim DateOfBirthValue As Date

        Dim Matched As Boolean
        Dim IsNewStaff As Boolean

        Dim DOBMatched As Boolean
        Dim BasicMatched As Boolean

        Employees = New List(Of KeyPay.clsKeyPayEmployees)

        UctGridConvertedData.usrRows.Clear()

        ' Clearing before Populate stops pay group names from an earlier run from piling up in the
        ' combo list.
        CType(GetColumnComboList(UctGridConvertedData.usrColumns(10)), uctGrid.clsComboList).Items.Clear()
        CType(GetColumnComboList(UctGridConvertedData.usrColumns(10)), uctGrid.clsComboList).Populate(PayGroupNames)

        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, strMessage, "", False, False, Nothing) = False Then
            Exit Sub
        End If

        strError = ""

        Res = Mappings

        PayrollCode = CStr(GetPayrollUserId(Mappings))

        Call GetPasswordForPayrollSystem(Mappings)

        ' When credentials must be prompted for, the user ID typed into the dialog replaces the
        ' one read from Mappings. Cancelling disposes the dialog and aborts the import.
        If Res.PromptCred = True Then
            '
            ' Need to fill in the KeyPay password
            '
            fp = New frmPromptCred(GarvidexSettings.PayrollFormat)
            '
            fp.ShowDialog(Me)

            If fp.retCancelled = True Then
                fp.Dispose()
                Exit Sub
            Else
                PayrollCode = fp.retUserID
                fp.Dispose()
                '
            End If
            '
        End If

        ' SetCompanyInfo signals failure with a non-empty error string rather than a Boolean.
        strError = CStr(KeyPay.modKeyPay.SetCompanyInfo(Me, PayrollCode, strMessage, Res.UseManualXeroAuth))

        Res = Nothing

        If strError = "" Then
        Else
            WelroDex.MessageBox.modMessageBox.Show(Me, strError, CStr(GetResourceItem(349460)))
            Exit Sub
        End If

        If KeyPay.modKeyPay.GetEmployees(Me, Employees, strError) = True Then
            '
        Else
            ShowMessageWithCaption(Me, strError, StringTable.StringTable.GetMessageText(349460))
            Exit Sub
        End If

        Dim TotalRows As Integer

        TotalRows = Employees.Count - 1


        ' Employees whose status equals resource text 26854 jump straight to NextRecord and never
        ' reach the grid.
        For CurrentEmployeeIndex = 0 To TotalRows
            '

            If Employees(CurrentEmployeeIndex).Status = CStr(GetResourceItem(26854)) Then

                GoTo NextRecord

            End If

            PayrollCodeValue = Employees(CurrentEmployeeIndex).ID
            Surname = Employees(CurrentEmployeeIndex).Surname
            FirstName = Employees(CurrentEmployeeIndex).FirstName
            DateOfBirth = Employees(CurrentEmployeeIndex).DOB
            email = Employees(CurrentEmployeeIndex).EmailAddress
            Gender = Employees(CurrentEmployeeIndex).Gender
            StartDate = Employees(CurrentEmployeeIndex).StartDate
            BasicHourlyRate = CSng(Employees(CurrentEmployeeIndex).BaseHourly)
            PayGroup = ""

            ' -1 means no local staff item was found. In that case PayGroup stays "", so only a
            ' local record with an empty pay group can match below.
            CurrentPayGroupIndex = -1

            ' The lookup key is either the external payroll code or the formatted full name,
            ' depending on the radio button.
            If rdoPayrollCode.Checked = True Then

                CurrentPayGroupIndex = modAPIStaffv2_0.IndexOfExternalPayrollCode(_staffList, LookupKey, PayrollCodeValue, False, False, False)
                '
            Else

                ' A temporary item is built only so that FullName formats the API name the same
                ' way as the stored entries.
                CurrentEmployee = New ObsaTo.Core.StaffListItem

                CurrentEmployee.Surname = Surname
                CurrentEmployee.FirstName = FirstName

                CurrentPayGroupIndex = modAPIStaffv2_0.IndexOfName(GetCurrentUsername(), _staffList, _StaffListItem.modAPIStaffListItem.FullName(GetCurrentUsername(), CurrentEmployee, False, False, False, _comodMain.IsPayroll(), False, False, False, False), False, False, False, _comodMain.IsPayroll(), LookupKey, False)

            End If

            If CurrentPayGroupIndex = -1 Then
                '

            Else
                PayGroup = _staffList.Items(CurrentPayGroupIndex).PayGroup

                '
            End If

            ' An employee counts as new until one local record agrees on every compared field.
            IsNewStaff = True

            For Each StaffRecord In _staffList.Items

                If DateOfBirth = "" Then
                    BirthDay = Date.MinValue
                Else
                    BirthDay = CDate(DateOfBirth)
                End If

                ' An empty API date of birth never matches, so such employees are always added as
                ' new.
                If DateOfBirth <> "" Then
                    DateOfBirthValue = ParseDate(DateOfBirth)
                    DOBMatched = Date.Compare(DateOfBirthValue.Date, StaffRecord.DOB.Value.Date) = 0
                Else
                    DOBMatched = False
                End If

                ' A rate of 0 from the API matches any local rate. For example, 25.5 against a
                ' local 24 fails, while 0 against 24 passes.
                BasicMatched = True

                Matched = False

                If email = StaffRecord.Email Then
                    Matched = True
                End If

                If BasicHourlyRate = StaffRecord.BaseHourlyRate Then
                Else
                    If BasicHourlyRate > 0 Then
                        BasicMatched = False
                    End If
                End If

                ' Surname, first name, email, rate, date of birth, pay group and payroll code must
                ' all agree. The payroll code is compared with ParallelPayrollCode when
                ' RunningParallel is set, otherwise with ExternalPayrollCode. The first full match
                ' ends the search.
                If Surname = StaffRecord.Surname Then

                    If FirstName = StaffRecord.FirstName Then

                        If Matched = True Then

                            If BasicMatched = True Then

                                If DOBMatched = True Then

                                    If PayGroup = StaffRecord.PayGroup Then

                                        If PayrollCodeValue = If(RunningParallel, StaffRecord.ParallelPayrollCode, StaffRecord.ExternalPayrollCode) Then
                                            IsNewStaff = False
                                            Exit For
                                        End If

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            Next

            ' New rows start ticked (first value True). The last value records whether the code or
            ' name lookup found a local staff item.
            If IsNewStaff = True Then
                '
                ' Prepare the payroll record and add it to the grid on screen.
                '
                UctGridConvertedData.usrRows.Add(Nothing, New Object() {True, Surname, FirstName, BasicHourlyRate, DateOfBirth, PayGroup, "", PayrollCodeValue, email, "", Gender, StartDate, CurrentPayGroupIndex <> -1})
            End If

' Target of the skip for excluded statuses, placed just before Next so the loop moves on to the
' following employee.
NextRecord:
        Next

    End Sub

End Class
End Namespace
