' Loads employees from a payroll source into the converted-data grid, so that only people who are
' new or whose details differ are offered for import. ImportStaffFromPayroll resolves a MYOB
' company file, takes credentials from the mappings or a prompt, connects through SetCompanyInfo
' and reads employees. SyncGridRows resolves the same company file but reads roster entries
' through FetchAllRecords. Both clear the grid and refill the pay group combo list, then match
' each active record by full name against _staffList through IndexOfName. A matched record whose
' compared fields all agree is skipped; every other record becomes a grid row that also flags
' whether a match was found.
Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form


#Region "Class Variables"


#Region "_Comod Module Replaced Variables"


#End Region


#End Region

#Region "MYOB"

#Region "Private subs"

    ''' <summary>
    ''' Rebuilds the grid from the payroll employee list. Each step can end the sub early: a failed
    ''' company resolve, a cancelled credential prompt, a non-empty error from SetCompanyInfo or a
    ''' failed GetEmployees. Any of these leaves the grid cleared with no rows added.
    ''' </summary>
    Private Sub ImportStaffFromPayroll()

        Dim sCompanyFile As String
        Dim iErrorCode As String
        Dim goodStaffList As List(Of WelroDex.IPayroll._comodIPayroll.EmployeeInfoExtraDetail)
        Dim username As String
        Dim sPW As String
        Dim frmPrompt As frmPromptCred
        Dim iCount As Integer
        Dim sGoodStaffEmail, sGoodStaffSurname, sGoodStaffFirstName, sStartDate, sGoodStaffExternalPayrollCode, sGoodStaffMobile, sGoodstaffBirthDate, sGoodStaffGender As String
        Dim f As Single
        Dim iFoundRow As Integer
        Dim newEntry As clStaff.Entry
        Dim bOKToAdd As Boolean
        Dim existingStaff As ObsaTo.Core.StaffListItem
        Dim bDOBMatch, bRateMatch, bEmailMatch As Boolean
        Dim sExistingEmail As String
        Dim bMobileMatch As Boolean
        Dim sGoodStaffPayGroup As String

        ' Clearing first means an early exit below leaves an empty grid rather than stale rows.
        ' Column 10's combo list is refilled from PayGroupNames on every call.
        With Me.UctGridConvertedData
            .usrRows.Clear()
            With .usrColumns(10).ComboList
                .Populate(PayGroupNames)
            End With
        End With

        sCompanyFile = ""
        ' TryResolveMyobCompany fills sCompanyFile by reference. A False return ends the import
        ' without any message from this sub.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, sCompanyFile, "", False, False, Nothing) Then
            iErrorCode = ""
        Else
            Exit Sub
        End If

        With Mappings
            ' The stored mapping credentials are the default and are replaced only when PromptCred
            ' asks for them.
            username = CStr(GetPayrollUserId(Mappings))
            sPW = CStr(GetPayrollPassword(Mappings))

            If .PromptCred Then
                frmPrompt = New frmPromptCred(GarvidexSettings.PayrollFormat)
                ShowFormDialog(frmPrompt, Me)
                frmPrompt.Dispose()

                If frmPrompt.retCancelled = True Then
                    Exit Sub
                End If

                username = frmPrompt.retUserID
                sPW = frmPrompt.retPassword
            End If
        End With

        ' The last argument is the inverse of the AllocTSToDay setting. An empty string back means
        ' the connection succeeded; any other text is shown to the user as the error.
        iErrorCode = CStr(IPayroll._comodIPayroll.SetCompanyInfo(GarvidexSettings.Sites(SiteIndex).SiteName, sCompanyFile, username, sPW, Not _comodFiles.GlobalSettings.MYOB.AllocTSToDay))

        If iErrorCode <> "" Then
            ShowMessageWithCaption(Me, iErrorCode, StringTable.StringTable.GetMessageText(349460))
            Exit Sub
        End If

        goodStaffList = New List(Of WelroDex.IPayroll._comodIPayroll.EmployeeInfoExtraDetail)

        If Not WelroDex.IPayroll._comodIPayroll.GetEmployees(Me, goodStaffList, iErrorCode) Then
            ShowMessageWithCaption(Me, iErrorCode, StringTable.StringTable.GetMessageText(349460))
            Exit Sub
        End If

        ' This is the loop's upper bound: three employees give 2, and an empty list gives -1, so
        ' the loop body never runs.
        iCount = goodStaffList.Count() - 1

        For count As Integer = 0 To iCount

            ' Only employees whose status equals message text 243138 are considered; all others
            ' are skipped entirely.
            If goodStaffList(count).employeeInfo.status = StringTable.StringTable.GetMessageText(243138) Then

                sGoodStaffExternalPayrollCode = ""

                sGoodStaffSurname = goodStaffList(count).employeeInfo.surname
                sGoodStaffFirstName = goodStaffList(count).employeeInfo.firstNames
                sGoodstaffBirthDate = goodStaffList(count).employeeInfo.birthDate
                sGoodStaffEmail = goodStaffList(count).employeeInfo.email
                sGoodStaffMobile = goodStaffList(count).employeeInfo.phone
                sGoodStaffGender = goodStaffList(count).employeeInfo.gender

                ' Gender is kept only when it equals one of the two recognised message texts. Any
                ' other value, including empty, becomes the text for 31058.
                If sGoodStaffGender = StringTable.StringTable.GetMessageText(275622) Then
                    sGoodStaffGender = StringTable.StringTable.GetMessageText(275622)
                ElseIf sGoodStaffGender = StringTable.StringTable.GetMessageText(275606) Then
                    sGoodStaffGender = StringTable.StringTable.GetMessageText(275606)
                Else
                    sGoodStaffGender = StringTable.StringTable.GetMessageText(31058)
                End If

                sStartDate = goodStaffList(count).employeeInfo.startDate

                ' The rate stays 0 when the first pay rate is missing or cannot be converted,
                ' because the exception is swallowed. A rate of 0 is later ignored in the
                ' comparison.
                f = 0
                Try
                    f = CSng(goodStaffList(count).PayRates(0).hourlyRate.Value)
                Catch ex As Exception
                End Try

                sGoodStaffPayGroup = ""
                iFoundRow = -1

                newEntry = New clStaff.Entry
                newEntry.Surname = sGoodStaffSurname
                newEntry.FirstName = sGoodStaffFirstName
                ' Matching is by full name only. A result of -1 means no existing staff member,
                ' and then the pay group and payroll code stay empty.
                iFoundRow = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(LookupKey, _staffList, newEntry.FullName(False, False, False, False), False, False, False, False, LookupKey, False)

                If iFoundRow <> -1 Then
                    sGoodStaffPayGroup = _staffList.Items(iFoundRow).PayGroup
                End If

                bOKToAdd = True

                If iFoundRow <> -1 Then
                    existingStaff = _staffList.Items(iFoundRow)

                    ' When running in parallel, the parallel payroll code is shown instead of the
                    ' external one.
                    If RunningParallel Then
                        sGoodStaffExternalPayrollCode = existingStaff.ParallelPayrollCode
                    Else
                        sGoodStaffExternalPayrollCode = existingStaff.ExternalPayrollCode
                    End If

                    ' A missing birth date never matches, so such an employee is always offered
                    ' even when every other field agrees.
                    If sGoodstaffBirthDate = "" Then
                        bDOBMatch = False
                    Else
                        bDOBMatch = (ParseDate(sGoodstaffBirthDate).ToShortDateString() = existingStaff.DOB.Value.ToShortDateString())
                    End If

                    bRateMatch = True
                    bEmailMatch = False

                    sExistingEmail = ""
                    ' With a centralised bureau, the existing email is compared only at the bureau
                    ' location. Elsewhere it stays empty, so any non-empty payroll email will not
                    ' match.
                    If GarvidexSettings.CentralisedPayrollBureau Then
                        If GarvidexSettings.ThisLocationIsPayrollBureau Then
                            sExistingEmail = existingStaff.Email
                        End If
                    Else
                        sExistingEmail = existingStaff.Email
                    End If

                    bEmailMatch = (sExistingEmail = sGoodStaffEmail)
                    bMobileMatch = (existingStaff.MobileNo = sGoodStaffMobile)

                    ' A different rate counts only when the payroll rate is positive. Payroll 25
                    ' against a stored 24 is a mismatch, while payroll 0 against a stored 24 keeps
                    ' the match.
                    If f <> existingStaff.BaseHourlyRate AndAlso f > 0 Then
                        bRateMatch = False
                    End If

                    ' The row is skipped only when names, email, rate, birth date, mobile and pay
                    ' group all agree; any single difference keeps it.
                    If sGoodStaffSurname = existingStaff.Surname AndAlso sGoodStaffFirstName = existingStaff.FirstName AndAlso bEmailMatch AndAlso bRateMatch AndAlso bDOBMatch AndAlso bMobileMatch AndAlso sGoodStaffPayGroup = existingStaff.PayGroup Then
                        bOKToAdd = False
                    End If
                End If

                If bOKToAdd Then
                    With Me.UctGridConvertedData
                        ' The final value is True when an existing staff member was matched by
                        ' name.
                        .usrRows.Add(Nothing, True, sGoodStaffSurname, sGoodStaffFirstName, f, sGoodstaffBirthDate, sGoodStaffPayGroup, "", sGoodStaffExternalPayrollCode, sGoodStaffEmail, sGoodStaffMobile, sGoodStaffGender, sStartDate, iFoundRow <> -1)
                    End With
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from roster entries instead of payroll employees. No credentials are
    ''' requested here: FetchAllRecords uses the MYOB user ID from the global settings and the
    ''' resolved company file.
    ''' </summary>
    Private Sub SyncGridRows()

        Dim sCompanyFile As String
        Dim iErrorCode As String
        Dim staffList As List(Of EmployeeSyncModels.RosterWebSync.RosterEntry)
        Dim iCount As Integer
        Dim sGoodStaffEmail, sGoodStaffSurname, sGoodStaffFirstName, sStartDate, sGoodStaffExternalPayrollCode, sGoodStaffMobile, sGoodstaffBirthDate, sGoodStaffGender As String
        Dim f As Single
        Dim iFoundRow As Integer
        Dim newEntry As clStaff.Entry
        Dim bOKToAdd As Boolean
        Dim existingStaff As ObsaTo.Core.StaffListItem
        Dim bEmailMatch As Boolean
        Dim sExistingEmail As String
        Dim bMobileMatch As Boolean
        Dim sGoodStaffPayGroup As String

        With Me.UctGridConvertedData
            .usrRows.Clear()
            With .usrColumns(10).ComboList
                .Populate(PayGroupNames)
            End With
        End With

        sCompanyFile = ""
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, GarvidexSettings.Sites(SiteIndex).SiteName, sCompanyFile, "", False, False, Nothing) Then
            iErrorCode = ""
        Else
            Exit Sub
        End If

        staffList = New List(Of EmployeeSyncModels.RosterWebSync.RosterEntry)

        If Not EmployeeSyncModels.RosterWebSync.FetchAllRecords(Me, _comodFiles.GlobalSettings.MYOB.UserID, sCompanyFile, staffList, iErrorCode) Then
            ShowMessageWithCaption(Me, iErrorCode, StringTable.StringTable.GetMessageText(349460))
            Exit Sub
        End If

        iCount = staffList.Count() - 1

        For count As Integer = 0 To iCount

            ' Only entries flagged active are processed.
            If staffList(count)._isActive Then

                sGoodStaffExternalPayrollCode = ""

                ' Roster fields are mapped onto staff fields as assigned below. Birth date and
                ' start date start blank, the rate starts at 0, and gender starts as the 31058
                ' text.
                sGoodStaffSurname = staffList(count)._description
                sGoodStaffFirstName = staffList(count)._category
                sGoodstaffBirthDate = ""
                sGoodStaffEmail = staffList(count)._label
                sGoodStaffMobile = staffList(count)._code
                sGoodStaffGender = StringTable.StringTable.GetMessageText(31058)
                sStartDate = ""
                f = 0

                sGoodStaffPayGroup = ""
                iFoundRow = -1

                newEntry = New clStaff.Entry
                newEntry.Surname = sGoodStaffSurname
                newEntry.FirstName = sGoodStaffFirstName
                iFoundRow = WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.IndexOfName(LookupKey, _staffList, newEntry.FullName(False, False, False, False), False, False, False, False, LookupKey, False)

                If iFoundRow <> -1 Then
                    sGoodStaffPayGroup = _staffList.Items(iFoundRow).PayGroup
                End If

                bOKToAdd = True

                If iFoundRow <> -1 Then
                    existingStaff = _staffList.Items(iFoundRow)

                    ' Unlike the payroll import, this always uses the external payroll code and
                    ' never the parallel one.
                    sGoodStaffExternalPayrollCode = existingStaff.ExternalPayrollCode

                    bEmailMatch = False

                    sExistingEmail = ""
                    ' Bureau settings here come from the shared settings, not from
                    ' GarvidexSettings.
                    If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                        If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                            sExistingEmail = existingStaff.Email
                        End If
                    Else
                        sExistingEmail = existingStaff.Email
                    End If

                    bEmailMatch = (sExistingEmail = sGoodStaffEmail)
                    bMobileMatch = (existingStaff.MobileNo = sGoodStaffMobile)

                    ' Blank fields are filled from the matched record, with dates in the format
                    ' from message text 131112. A stored gender replaces the default.
                    If sGoodstaffBirthDate = "" AndAlso existingStaff.DOB.Set Then
                        sGoodstaffBirthDate = existingStaff.DOB.Value.ToString(StringTable.StringTable.GetMessageText(131112))
                    End If

                    If existingStaff.Gender <> "" Then
                        sGoodStaffGender = existingStaff.Gender
                    End If

                    If sStartDate = "" AndAlso existingStaff.StartDate.Set Then
                        sStartDate = existingStaff.StartDate.Value.ToString(StringTable.StringTable.GetMessageText(131112))
                    End If

                    ' The rate always starts at 0 here, so a matched person always takes the
                    ' stored base hourly rate.
                    If f = 0 Then
                        f = existingStaff.BaseHourlyRate
                    End If

                    ' Birth date and rate are not compared, because they were copied from the
                    ' existing record. Only names, email, mobile and pay group decide whether the
                    ' row is skipped.
                    If sGoodStaffSurname = existingStaff.Surname AndAlso sGoodStaffFirstName = existingStaff.FirstName AndAlso bEmailMatch AndAlso bMobileMatch AndAlso sGoodStaffPayGroup = existingStaff.PayGroup Then
                        bOKToAdd = False
                    End If
                End If

                If bOKToAdd Then
                    With Me.UctGridConvertedData
                        .usrRows.Add(Nothing, True, sGoodStaffSurname, sGoodStaffFirstName, f, sGoodstaffBirthDate, sGoodStaffPayGroup, "", sGoodStaffExternalPayrollCode, sGoodStaffEmail, sGoodStaffMobile, sGoodStaffGender, sStartDate, iFoundRow <> -1)
                    End With
                End If

            End If

        Next

    End Sub

#End Region

#End Region

End Class


End Namespace
