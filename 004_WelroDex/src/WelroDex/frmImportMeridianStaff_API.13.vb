' Builds the staff import review list for one site from payroll export lines, comparing each line
' against the existing roster. ImportMeridianStaff resolves the site and its payroll site and
' loads the pay groups in force now. It then splits each line, normalises the staff code and
' derives a pay group and first name according to the payroll format. Each line becomes a leaver,
' new, changed or ignored entry in lvwStaff. Codes seen on the sheet are collected so that, for
' four of the formats, a final sweep can list active roster members missing from the sheet as
' leavers. Column indexes such as FileIndex and AutoPayColumn are form state that must be set
' before the call.
Imports WelroDex.MessageBox
Imports WelroDex.modEnums
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.StaffUtilsv2_0.modAPIStaffv2_0
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.clGlobalSettings
Imports System.Linq
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Column index of the auto pay field. For TABS and ATTACHE_SINGLE_FILE the same column carries
    ''' other packed data. TABS reads two flag characters, a ten-character birth date at offset 2
    ''' and a start date from offset 12. ATTACHE_SINGLE_FILE reads a birth date from it.
    ''' </summary>
    Private AutoPayColumn As Integer ' auto pay

    ''' <summary>
    ''' Adds review rows to lvwStaff and returns True, including when there is nothing to do or the
    ''' site is unknown. It returns False only when a line has too few fields, after showing a
    ''' message and clearing ImportOk. importedCodes, when not Nothing, receives every staff code
    ''' that reached the roster comparison. forceUpdate lists matched staff even when no field
    ''' differs.
    ''' </summary>
    Private Function ImportMeridianStaff(importStaff As StaffList, existingStaff As StaffList, lines As List(Of String), storeMappings As List(Of clGlobalSettings.clStoreMapping), site As String, ByRef importedCodes As List(Of String), forceUpdate As Boolean) As Boolean
        Dim isAutoPay As Boolean
        Dim birthDate As DateTime

        Dim hasData As Boolean = lines.Count <> 0
        ' ALSATIA runs on even with no lines, so the loop is skipped but the roster sweep at the
        ' end still lists every active staff member as departed.
        If _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO Then hasData = True
        If Not hasData Then Return True

        ' An unknown site ends with True and adds no rows.
        Dim siteIndex As Integer = _comodFiles.GarviDex.Sites.IndexOf(site)
        If siteIndex = -1 Then Return True

        ' A site whose SeparatePayrollForMainSite names another site uses that site's pay group
        ' batch. If that name is not a known site, the import stops with True.
        Dim payrollSiteIndex As Integer = siteIndex
        If _comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite <> "" Then
            payrollSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(siteIndex).SeparatePayrollForMainSite)
        End If

        If payrollSiteIndex = -1 Then Return True

        Dim sheetCodes As New List(Of String)
        Dim fullSiteName As String = _comodFiles.GarviDex.GetFullSiteName(site)

        Dim groupNames As New List(Of String)
        ' Set before any row is read; only a malformed line clears it.
        ImportOk = True
        ' Pay groups must be loaded before GetPayGroupAt is queried, since the group set is taken
        ' from what was just read.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.Sites(payrollSiteIndex).PayGroupBatch <> "" Then
            _comodSerialise.CentralisedReadPayGroups(_comodFiles.GarviDex.Sites(payrollSiteIndex).PayGroupBatch)
        Else
            _comodSerialise.CentralisedReadPayGroups("")
        End If

        ' groupNames lists the groups in force now and is the fallback check for formats without a
        ' translation of their own.
        _selectedPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)
        For groupIndex = 0 To _selectedPayGroup.Groups.Count - 1
            groupNames.Add(_selectedPayGroup.Groups(groupIndex).Name)
        Next


        If lines.Count > 0 Then
            pbEmployees.Value = 0
            pbEmployees.Visible = True
            pbEmployees.Maximum = lines.Count
        End If

        ' DoEvents keeps the form painting during long files. The bar shows the zero-based index,
        ' so it ends one short of Maximum.
        For lineIndex = 0 To lines.Count - 1
            System.Windows.Forms.Application.DoEvents()
            pbEmployees.Value = lineIndex

            Dim fields As String() = convertSplitString(lines(lineIndex))
            ' Column indexes are taken to be no greater than LastMatchedIndex, so a line needs
            ' more fields than that index. With LastMatchedIndex 9, a line that splits into 9
            ' fields is rejected and the whole import stops.
            If fields Is Nothing OrElse fields.Length <= LastMatchedIndex Then
                Call MessageBox.modMessageBox.Show(Me, StringTable.StringTable.GetMessageText(345056) & lineIndex & StringTable.StringTable.GetMessageText(129348) & lines(lineIndex) & StringTable.StringTable.GetMessageText(345102), StringTable.StringTable.GetMessageText(143256))
                ImportOk = False
                Return False
            End If

            Dim lviEmp As New ListViewItem

            ' For the two MICROPAY formats during import, short codes get a fixed string-table
            ' entry prepended until they are at least five characters long. The final sweep pads
            ' roster codes the same way so the two can match.
            Dim staffCode As String = fields(FileIndex).Trim
            If _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN Then
                If _isImporting Then
                    While staffCode.Length < 5
                        staffCode = StringTable.StringTable.GetMessageText(5324) & staffCode
                    End While
                End If
            End If


            ' numericCode stays -1 when not importing or when the code will not convert, which
            ' marks a non-numeric code below.
            Dim numericCode As Integer = -1
            If _isImporting Then
                Try
                    numericCode = CInt(staffCode)
                Catch
                End Try
            End If

            ' Only ALSATIA sets this. Other formats leave it False, which decides the auto pay
            ' text at the end of the row.
            If _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO AndAlso fields(AutoPayColumn) IsNot Nothing Then
                isAutoPay = fields(AutoPayColumn).Trim.ToUpper = StringTable.StringTable.GetMessageText(345198)
            End If

            Dim payGroup As String = ""


            ' Each format takes its pay group from its own source. The last branch accepts the raw
            ' group column only when it names a group in force now; otherwise the pay group stays
            ' empty.
            If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO Then
                payGroup = modAlsatiaCustomMapping.GetAlsatiaPayGroupNew(fields(FlagIndex), fields(GroupColumn), fields(LocationCodeColumn), fields(AlsatiaGroupColumn))
            ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_MERIDIAN OrElse _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES Then
                payGroup = _comodFiles.GlobalSettings.MeridianGroupTranslate(_selectedPayGroup, fields(GroupColumn), fields(LocationCodeColumn))
            ElseIf _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE Then
                payGroup = _comodFiles.GlobalSettings.AttacheGroupTranslate(_selectedPayGroup, fields(GroupColumn), fields(LocationCodeColumn))
            ElseIf _softwareSettings.PayrollFormat = enmPayrollFormat.FLAREHR OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.ASCENDER Then
                payGroup = fields(PayGroupColumn)
            ElseIf groupNames.Contains(fields(GroupColumn)) Then
                payGroup = fields(GroupColumn)
            End If

            ' Only the first word of the first name column is kept, so 'Ann Marie' becomes 'Ann'.
            Dim firstName As String = fields(FirstNameColumn).Split(New Char() {" "})(0)

            ' The first mapping whose MeridianLocation equals the flag column decides the name. An
            ' empty prefix leaves the name as it is. Otherwise the name is rebuilt from Chr(158),
            ' the prefix, a string-table separator and the name. TABS rows are never prefixed.
            If _softwareSettings.PayrollFormat <> modEnums.enmPayrollFormat.TABS Then
                For mappingIndex = 0 To storeMappings.Count - 1
                    If storeMappings(mappingIndex).MeridianLocation = fields(FlagIndex) Then
                        If storeMappings(mappingIndex).Prefix = "" Then Exit For
                        firstName = Chr(158) & storeMappings(mappingIndex).Prefix & StringTable.StringTable.GetMessageText(25846) & firstName
                        Exit For
                    End If
                Next
            End If

            Dim existingCode As String = "", addToList As Boolean = True

            ' During import a non-numeric code never reaches the roster comparison, and an active
            ' row is shown in red. Its code is not added to sheetCodes, so a roster member holding
            ' that code is still caught by the final sweep.
            If _isImporting AndAlso numericCode = -1 Then
                If fields(TerminationDateColumn).Trim = "" Then
                    lviEmp = lvwStaff.Items.Add(StringTable.StringTable.GetMessageText(320414))
                    lviEmp.BackColor = Color.Red
                End If
            Else

                ' sheetCodes feeds the final sweep; importedCodes is optional.
                If Not importedCodes Is Nothing Then importedCodes.Add(staffCode)
                sheetCodes.Add(staffCode)

                ' A termination date makes the row a leaver. Only staff already on the roster are
                ' passed on, keyed by their internal Code, and no review row of its own is built.
                If fields(TerminationDateColumn).Trim <> "" Then
                    ' have leaver
                    Dim leaverIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(existingStaff, site, staffCode, False, _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO, False)
                    If leaverIndex = -1 Then
                        ' don't do anything -- staff not on roster
                        addToList = False
                    Else

                        Dim hourlyRate As Single = 0
                        Dim terminationDate As DateTime = Now
                        ' An unreadable rate falls back to 0 and an unreadable date to the current
                        ' time.
                        Try
                            hourlyRate = CSng(fields(HourlyRateColumn))
                        Catch
                        End Try
                        Try
                            terminationDate = CDate(fields(TerminationDateColumn))
                        Catch
                        End Try
                        AddStaffListItem(site, staffCode, fields(SurnameColumn), firstName, payGroup, hourlyRate, existingStaff.Items(leaverIndex).AutoPay, terminationDate, existingStaff.Items(leaverIndex).Code)
                        addToList = False

                    End If
                Else
                    ' An active row with no pay group gets a string-table placeholder group and is
                    ' shown in red.
                    If payGroup = "" Then
                        If fields(TerminationDateColumn).Trim = "" Then
                            payGroup = StringTable.StringTable.GetMessageText(337990)
                            lviEmp = lvwStaff.Items.Add(StringTable.StringTable.GetMessageText(320414))
                            lviEmp.BackColor = Color.Red
                        End If
                    Else
                        ' An active row not found on the roster is a new staff member, checked and
                        ' shown in blue.
                        Dim staffIndex As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(existingStaff, site, staffCode, False, _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO, False)
                        If staffIndex = -1 Then
                            If fields(TerminationDateColumn).Trim = "" Then
                                lviEmp = lvwStaff.Items.Add(StringTable.StringTable.GetMessageText(309928))
                                lviEmp.Checked = True
                                lviEmp.BackColor = Color.Blue
                            End If
                        Else
                            ' existing is the matched roster entry. When its first site's
                            ' property, read by name through CallByName, is in
                            ' MeridianLocationsToIgnore, the row is dropped without being
                            ' reported.
                            Dim existing As StaffListItem = existingStaff.Items(staffIndex)

                            ' if ignore location
                            If Not (_comodFiles.GarviDex.MeridianLocationsToIgnore Is Nothing) AndAlso _comodFiles.GarviDex.MeridianLocationsToIgnore.Contains(CStr(CallByName(existing.Sites(0), StringTable.StringTable.GetMessageText(154544), CallType.Get))) Then
                                ' don't add to import sheet -- but don't report as not matching / add to "added staff"
                                addToList = False

                            Else

                                ' Any difference marks the row for update. A roster entry that is
                                ' terminated counts as changed, so a returning staff member is
                                ' listed again.
                                Dim changed As Boolean = False
                                If existing.TerminationDate.Set Then changed = True

                                ' now check to see if the fields match

                                If existing.Surname <> fields(SurnameColumn) Then changed = True
                                If existing.FirstName <> firstName Then changed = True
                                If existing.PayGroup <> payGroup Then changed = True
                                If existing.Email = "" AndAlso EmailColumn >= 0 AndAlso existing.Email <> fields(EmailColumn) Then changed = True
                                ' Rates are compared as text after both are formatted with the
                                ' same string-table format, so differences that format hides do
                                ' not count. A rate that will not convert is left out of the
                                ' comparison.
                                Try
                                    If Format(existing.BaseHourlyRate, StringTable.StringTable.GetMessageText(4932)) <> Format(CSng(fields(HourlyRateColumn)), StringTable.StringTable.GetMessageText(4932)) Then changed = True
                                Catch
                                End Try
                                ' Uses the same upper-cased test that set isAutoPay, compared with
                                ' the roster's AutoPay flag.
                                If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO AndAlso existing.AutoPay <> (fields(AutoPayColumn).Trim.ToUpper = StringTable.StringTable.GetMessageText(345198)) Then changed = True

                                ' TABS compares the location after the tab in the flag column, so
                                ' 'X<tab>Y' gives 'Y'. It also compares the first two characters
                                ' of the auto pay column against two entries in the NotAllowed
                                ' list.
                                If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                                    Dim locationParts As String() = fields(FlagIndex).Split(New Char() {vbTab})
                                    If locationParts.Length > 1 Then
                                        If existing.ExternalPayrollLoc <> locationParts(1) Then changed = True
                                    End If
                                    If (Not existing.NotAllowed.Contains(StringTable.StringTable.GetMessageText(22736))) <> (CStr(fields(AutoPayColumn).Chars(0)) = StringTable.StringTable.GetMessageText(12138)) Then changed = True
                                    If (Not existing.NotAllowed.Contains(StringTable.StringTable.GetMessageText(344690))) <> (CStr(fields(AutoPayColumn).Chars(1)) = StringTable.StringTable.GetMessageText(12138)) Then changed = True
                                End If

                                If (_softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.TABS OrElse _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO) Then

                                    ' Birth dates are compared three ways: a date on only one
                                    ' side, or different dates on both sides, counts as changed. A
                                    ' value that will not convert counts as absent.
                                    Dim hasBirthDate As Boolean = False
                                    Try
                                        If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS OrElse _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO Then
                                            birthDate = CDate(fields(BirthDateColumn))
                                            hasBirthDate = True
                                        Else
                                            birthDate = CDate(fields(AutoPayColumn))
                                            hasBirthDate = True
                                        End If
                                    Catch
                                    End Try

                                    If hasBirthDate AndAlso Not existing.DOB.Set Then changed = True
                                    If Not hasBirthDate AndAlso existing.DOB.Set Then changed = True
                                    If hasBirthDate AndAlso existing.DOB.Set Then
                                        If existing.DOB.Value.Date <> birthDate.Date Then changed = True
                                    End If

                                    ' ATTACHE_SINGLE_FILE and TABS compare the start date as text
                                    ' from offset 12 of the auto pay column, formatting the roster
                                    ' date with a string-table format. A 12-character field yields
                                    ' an empty start date. MICROPAY_DALSALIO compares its own
                                    ' start date column as a date.
                                    If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ATTACHE_SINGLE_FILE OrElse _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.TABS Then
                                        If (existing.StartDate.Set AndAlso existing.StartDate.Value.ToString(StringTable.StringTable.GetMessageText(12760)) <> fields(AutoPayColumn).Substring(12)) OrElse (Not existing.StartDate.Set AndAlso fields(AutoPayColumn).Substring(12) <> "") Then changed = True
                                    ElseIf _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO Then
                                        If (IsDate(fields(StartDateColumn)) AndAlso existing.StartDate.Set AndAlso existing.StartDate.Value <> CDate(fields(StartDateColumn))) OrElse (Not existing.StartDate.Set AndAlso fields(StartDateColumn) <> "") Then changed = True
                                    End If

                                End If


                                ' Changed or forced rows are checked, shown in green and carry the
                                ' roster Code so the update targets that entry. Unchanged rows are
                                ' left out.
                                If changed OrElse forceUpdate Then
                                    lviEmp = lvwStaff.Items.Add(StringTable.StringTable.GetMessageText(320362))
                                    lviEmp.Checked = True
                                    lviEmp.BackColor = Color.Green
                                    existingCode = existing.Code
                                Else
                                    addToList = False
                                End If
                            End If

                            existing = Nothing
                        End If
                    End If
                End If
            End If

            ' Fills the tag and columns of the row picked above.
            If addToList Then


                Dim allowFirst As Boolean = False

                Dim allowSecond As Boolean = False

                Dim birthDateText As String = ""
                Dim startDateText As String = ""

                Dim locationCode As String = ""


                ' Unpacks the same TABS layout used in the comparison to fill the record.
                If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS Then
                    Dim locationParts As String() = fields(FlagIndex).Split(New Char() {vbTab})
                    If locationParts.Length > 1 Then
                        locationCode = locationParts(1)
                    End If

                    allowFirst = (fields(AutoPayColumn).Chars(0) = StringTable.StringTable.GetMessageText(12138))
                    allowSecond = (fields(AutoPayColumn).Chars(1) = StringTable.StringTable.GetMessageText(12138))
                End If


                If _softwareSettings.PayrollFormat = enmPayrollFormat.ATTACHE_SINGLE_FILE Then
                    birthDateText = fields(AutoPayColumn)

                ElseIf _softwareSettings.PayrollFormat = enmPayrollFormat.TABS Then

                    ' Offsets 2 to 11 hold the birth date, after the two flag characters.
                    birthDateText = fields(AutoPayColumn).Substring(2, 10)

                    If fields(AutoPayColumn).Substring(12) <> "" Then
                        startDateText = fields(AutoPayColumn).Substring(12)
                    End If
                End If

                If _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO Then

                    If fields(BirthDateColumn) <> "" Then
                        birthDateText = fields(BirthDateColumn)
                    End If
                    If fields(StartDateColumn) <> "" Then
                        startDateText = fields(StartDateColumn)
                    End If
                End If


                Dim extraCodeOne As String = ""
                Dim extraCodeTwo As String = ""
                ' A negative EmailColumn means the format has no email column.
                Dim emailText As String = If(EmailColumn < 0, "", fields(EmailColumn))


                If _softwareSettings.PayrollFormat = enmPayrollFormat.TABS Then
                    extraCodeOne = fields(ExtraCodeOneColumn)
                    extraCodeTwo = fields(ExtraCodeTwoColumn)
                End If

                ' The tag keeps the extra data for this row. existingCode is empty for new staff
                ' and holds the roster Code for changed staff.
                lviEmp.Tag = New StaffRecord2(site, CDate(Nothing), allowFirst, allowSecond, birthDateText, locationCode, existingCode, startDateText, extraCodeOne, extraCodeTwo, emailText)
                lviEmp.ForeColor = Color.White
                lviEmp.SubItems.Add(fullSiteName)
                lviEmp.SubItems.Add(staffCode)
                lviEmp.SubItems.Add(fields(SurnameColumn))
                lviEmp.SubItems.Add(firstName)

                lviEmp.SubItems.Add(payGroup)
                ' A rate that will not convert is shown as the format string itself.
                Try
                    lviEmp.SubItems.Add(Format(CSng(fields(HourlyRateColumn)), StringTable.StringTable.GetMessageText(341262)))
                Catch
                    lviEmp.SubItems.Add(StringTable.StringTable.GetMessageText(341262))
                End Try

                ' The last column is added through a member named in the string table. It is
                ' passed one of two texts, chosen by isAutoPay.
                CallByName(lviEmp.SubItems, StringTable.StringTable.GetMessageText(29900), CallType.Method, IIf(isAutoPay, StringTable.StringTable.GetMessageText(23304), StringTable.StringTable.GetMessageText(23166)))
            End If

        Next

        pbEmployees.Value = 0
        pbEmployees.Visible = False

        ' For these formats, an active, non-contractor roster member whose first site is this site
        ' and whose code is not in sheetCodes is listed as a leaver. Codes are padded as at the
        ' top of the loop, so roster code '42' matches sheet code '42' once both are padded.
        If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.MICROPAY_DALSALIO OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN_NON_NUMERIC_STAFF_CODES OrElse _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.LANDMARK Then
            For staffItemIndex = 0 To existingStaff.Items.Count - 1
                If Not StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.IsTerminated(existingStaff.Items(staffItemIndex)) Then
                    If Not existingStaff.Items(staffItemIndex).IsContractor Then
                        If existingStaff.Items(staffItemIndex).Sites(0) = site Then
                            Dim rosterCode As String = existingStaff.Items(staffItemIndex).ExternalPayrollCode.Trim

                            If _isImporting AndAlso (_softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO OrElse _softwareSettings.PayrollFormat = enmPayrollFormat.MICROPAY_MERIDIAN) Then
                                While rosterCode.Length < 5
                                    rosterCode = StringTable.StringTable.GetMessageText(5324) & rosterCode
                                End While
                            End If

                            If Not sheetCodes.Contains(rosterCode) Then
                                ' add the listview item, as this staff member wasn't found on the sheet
                                With existingStaff.Items(staffItemIndex)
                                    ' Passes the roster's own values, including AutoPay and
                                    ' internal Code, with a termination date one day before now.
                                    AddStaffListItem(CStr(.Sites(0)), .ExternalPayrollCode, .Surname, .FirstName, .PayGroup, .BaseHourlyRate, .AutoPay, Now.AddDays(-1), .Code)
                                End With
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Every path that completes the loop returns True.
        Return True

    End Function

End Class
End Namespace
