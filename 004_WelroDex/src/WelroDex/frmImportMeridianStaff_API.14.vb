' Compares rows from a Meridian staff file with the staff already held for a site and turns each
' row into a ListViewItem for the import form, coloured by outcome: blue for new staff, green for
' existing staff with changes, red for rows that cannot be imported. ImportStaffRow first resolves
' the site and the main site it pays under, loads that main site's pay groups, then walks the
' rows, splitting each with convertSplitString and reading fields through the form's column-index
' members. Each row's changes are collected as column indexes, Ascender alt-rate keys and
' allowance keys, which later colour sub-items orange, and as text that becomes the row's tooltip.
' ImportOk, _selectedPayGroup, RateColumns, BooleanColumns and SiteCompanyFiles are form-level
' state written as a side effect.
Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    Private oGarviDexSettings As clGarviDexSettings

    ''' <summary>
    ''' Returns False only when a row cannot be split or has too few fields, after showing a message
    ''' and setting ImportOk to False; rows handled before it stay in lvStaff. An empty row list, or
    ''' a site or main site that cannot be found, returns True without adding anything. blForce
    ''' lists a matched employee even when nothing changed. When importedStaff is not Nothing, it
    ''' receives the external payroll code of every row that splits cleanly, including rows later
    ''' marked invalid.
    ''' </summary>
    Private Function ImportStaffRow(ByRef lvStaff As Generic.List(Of ListViewItem), StaffList As ObsaTo.Core.StaffList, ByVal GarviDexStaff As ObsaTo.Core.StaffList, ByVal ValidFullnames As List(Of String), ByVal Group As String, ByVal SiteName As String, ByRef importedStaff As List(Of String), ByVal blForce As Boolean) As Boolean

        ' Check whether staff exists in both ValidFullNames as well as BridaTo
        Dim iSiteIndex As Integer

        If ValidFullnames.Count = 0 Then Return True

        Dim lstUpdates As New List(Of String)

        ' An unknown site name gives -1, which ends the import quietly with a True result.
        iSiteIndex = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
        If iSiteIndex = -1 Then Return True

        ' Starts as the row's own site; when that site names a separate payroll main site, this
        ' switches to the main site, and its pay group batch is the one loaded below.
        Dim iSiteIndex2 As Integer = iSiteIndex

        ' Find Master Site In List
        If Not _comodFiles.GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite = "" Then
            iSiteIndex2 = _comodFiles.GarviDex.Sites.IndexOf(_comodFiles.GarviDex.Sites(iSiteIndex).SeparatePayrollForMainSite)
        End If
        If iSiteIndex2 = -1 Then Return True

        Dim ArrayLines As String()

        Dim lvItem As ListViewItem

        Dim strAllowances As String

        Dim starray As New List(Of String)

        Dim strExternalPayrollCode As String
        Dim strFirstName As String
        Dim strSurname As String
        Dim strDOB As String
        Dim blDobChk As Boolean
        Dim bl20141001 As Boolean

        Dim strStartDate As String
        Dim blStartDateChk As Boolean

        Dim strNewGender As String
        Dim strGender As String

        Dim iEmployeeIndex As Integer
        Dim strPayGroup As String
        Dim blRateChange As Boolean
        Dim blAddRow As Boolean

        Dim indexes As New List(Of Integer)
        Dim subRateIndexes As New List(Of String)
        Dim allowanceIndexes As New List(Of String)

        Dim pGroupList As New List(Of String)

        ImportOk = True

        ' With pay group batches in use, the main site's batch decides which pay groups load;
        ' otherwise the empty name is passed.
        If _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.Sites(iSiteIndex2).PayGroupBatch <> "" Then
            _comodSerialise.CentralisedReadPayGroups(_comodFiles.GarviDex.Sites(iSiteIndex2).PayGroupBatch)
        Else
            _comodSerialise.CentralisedReadPayGroups("")
        End If

        ' Takes the pay group definition in force at the current time, so groups and columns are
        ' checked against today's setup rather than the file's dates; the names collected next are
        ' the only valid values for the pay group column.
        _selectedPayGroup = _comodFiles.Groups.GetPayGroupAt(Now)
        For iGroup As Integer = 0 To _selectedPayGroup.Groups.Count - 1
            pGroupList.Add(_selectedPayGroup.Groups(iGroup).Name)
        Next

        ' Each pass resets the per-row change lists so highlights from one employee never carry
        ' over to the next.
        For iCounter As Integer = 0 To ValidFullnames.Count - 1
            blAddRow = True
            indexes.Clear()
            subRateIndexes.Clear()
            allowanceIndexes.Clear()
            ArrayLines = convertSplitString(ValidFullnames(iCounter))

            ' A row needs more than LastMatchedIndex fields, so reading the field at
            ' LastMatchedIndex cannot go past the end of the array; a row that fails stops the
            ' whole import, and the row number in the message counts from zero.
            If ArrayLines Is Nothing OrElse ArrayLines.Length <= LastMatchedIndex Then
                MessageBox.modMessageBox.Show(Me, "Could not read Meridian file, row " & iCounter & ": " & ValidFullnames(iCounter) & StringTable.StringTable.GetMessageText(345102), "Bad Row")
                ImportOk = False
                Return False
            End If

            lvItem = New ListViewItem

            ' may need trimming for the 00 numeric system
            strExternalPayrollCode = ArrayLines(FileIndex).Trim
            strPayGroup = ArrayLines(PayGroupColumn)

            strFirstName = ArrayLines(FirstNameColumn)
            strSurname = ArrayLines(SurnameColumn)

            ' True when the termination date column parses as a date; everywhere below, this flag
            ' marks the employee as terminated in the file.
            bl20141001 = IsDate(ArrayLines(TerminationDateColumn))

            blDobChk = IsDate(ArrayLines(BirthDateColumn))
            strDOB = ArrayLines(BirthDateColumn)

            blStartDateChk = IsDate(ArrayLines(StartDateColumn))
            strNewGender = ArrayLines(GenderColumn)
            strStartDate = ArrayLines(StartDateColumn)

            If Not importedStaff Is Nothing Then
                importedStaff.Add(strExternalPayrollCode)
            End If

            lstUpdates.Add(strExternalPayrollCode)

            ' An unknown non-blank pay group, or a blank first name or surname, makes the row
            ' invalid; it is shown in red with the warning text as its pay group, but only when
            ' the file gives no termination date, so such a row for a terminated employee is never
            ' added to lvStaff.
            If (strPayGroup <> "" AndAlso pGroupList.Contains(strPayGroup) = False) OrElse strFirstName = "" OrElse strSurname = "" Then
                If bl20141001 = False Then
                    ' Invalid
                    strPayGroup = " !!! EXT CODE NOT BLANK !!!  WHEN START DATE NOT SET"
                    lvItem.Text = "Existing"
                    ' ListViewItem is a reference type, so colours and checks set after Add still
                    ' apply to the item held in lvStaff.
                    lvStaff.Add(lvItem)
                    lvItem.BackColor = Color.Red
                End If
            Else
                ' Get Row of relevant staff defined by ext code
                iEmployeeIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOfExternalPayrollCode(GarviDexStaff, SiteName, strExternalPayrollCode, _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER, False, False)

                ' For Ascender the columns after the fixed fields are rebuilt for each row: rate
                ' columns first, then boolean columns at the very end. With 2 rate names, 3
                ' boolean names and 17 fields, rates come from fields 12 and 13 and booleans from
                ' 14 to 16; the text is converted to Single or Boolean as it is stored.
                If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then

                    BooleanColumns = New SortedList(Of String, Boolean)
                    RateColumns = New SortedList(Of String, Single)

                    ' The extra columns are read only when the row has at least 12 fields.
                    If ArrayLines.Count > 11 Then

                        Dim lngIndexExcessAllowances As Integer = 0
                        For lngCounter As Integer = 12 To ArrayLines.Count - BooleanColumnNames.Count - 1

                            If RateColumnNames.Count > 0 Then
                                RateColumns.Add(RateColumnNames(lngIndexExcessAllowances), ArrayLines(lngCounter))
                                lngIndexExcessAllowances += 1
                            End If
                        Next

                        lngIndexExcessAllowances = 0
                        For lngCounter As Integer = 12 + RateColumnNames.Count To ArrayLines.Count - 1

                            If BooleanColumnNames.Count > 0 Then
                                BooleanColumns.Add(BooleanColumnNames(lngIndexExcessAllowances), ArrayLines(lngCounter))
                                lngIndexExcessAllowances += 1
                            End If
                        Next

                    End If

                End If

                ' No existing employee has this external code at this site: a terminated row is
                ' left out, a row without a pay group is marked red as invalid, and any other row
                ' is offered checked as a new employee.
                If iEmployeeIndex = -1 Then
                    If bl20141001 = False Then
                        If strPayGroup = "" Then
                            strPayGroup = " !!! EXT CODE NOT BLANK !!!  WHEN START DATE NOT SET"
                            lvItem.Text = "Existing"
                            lvStaff.Add(lvItem)
                            lvItem.BackColor = Color.Red
                        Else
                            ' NEW 26/09/2011
                            lvItem.Text = "New"
                            lvStaff.Add(lvItem)
                            lvItem.Checked = True
                            lvItem.BackColor = Color.Blue
                        End If
                    End If
                Else
                    strAllowances = ""

                    ' Found Employee
                    With GarviDexStaff.Items(iEmployeeIndex)

                        ' With no pay group in either the file or the existing record, the
                        ' employee cannot be placed, so the row is marked invalid unless
                        ' terminated.
                        If strPayGroup = "" AndAlso .PayGroup = "" Then
                            If bl20141001 = False Then
                                ' Invalid
                                strPayGroup = " !!! EXT CODE NOT BLANK !!!  WHEN START DATE NOT SET"
                                lvItem.Text = "Existing"
                                lvStaff.Add(lvItem)
                                lvItem.BackColor = Color.Red
                            End If
                        Else
                            ' Every check below follows the same pattern: set blRateChange, record
                            ' the column so its cell turns orange, and append a description that
                            ' becomes the tooltip.
                            blRateChange = False
                            ' Existing record terminated but the file row is not, so the
                            ' employee's status has changed.
                            If .TerminationDate.Set AndAlso bl20141001 = False Then
                                blRateChange = True
                                indexes.Add(TerminationDateColumn)
                                strAllowances = strAllowances & " Employee Status Changed"
                            End If


                            ' The reverse case, a termination date arriving in the file for a
                            ' current employee; the Contains check stops the termination column
                            ' being recorded twice.
                            If .TerminationDate.Set = False Then

                                If bl20141001 = True Then
                                    blRateChange = True
                                    If indexes.Contains(TerminationDateColumn) = False Then
                                        indexes.Add(TerminationDateColumn)
                                    End If

                                    strAllowances = strAllowances & " External Code Changed from blank"
                                End If
                            End If


                            If .ExternalPayrollCode <> strExternalPayrollCode Then
                                blRateChange = True
                                indexes.Add(FileIndex)
                                strAllowances = strAllowances & " External Code Changed from " & .ExternalPayrollCode & " to " & strExternalPayrollCode & StringTable.StringTable.GetMessageText(322262)
                            End If

                            If .Surname <> ArrayLines(SurnameColumn) Then
                                blRateChange = True
                                indexes.Add(SurnameColumn)
                                strAllowances = strAllowances & " SurName Changed from " & .Surname & " to " & ArrayLines(SurnameColumn) & StringTable.StringTable.GetMessageText(322262)
                            End If


                            If .FirstName <> strFirstName Then
                                blRateChange = True
                                indexes.Add(FirstNameColumn)
                                strAllowances = strAllowances & " First Name Changed from " & .FirstName & " to " & strFirstName & StringTable.StringTable.GetMessageText(322262)
                            End If


                            If .PayGroup <> strPayGroup Then
                                blRateChange = True
                                indexes.Add(PayGroupColumn)
                                strAllowances = strAllowances & " Pay Group Changed from " & .PayGroup & " to " & strPayGroup & StringTable.StringTable.GetMessageText(322262)
                            End If

                            Try
                                ' Both rates are formatted with the same string-table format
                                ' before comparing, so differences finer than that format are
                                ' ignored; a rate that cannot be converted throws, and the empty
                                ' Catch then treats the rate as unchanged.
                                If Format(.BaseHourlyRate, StringTable.StringTable.GetMessageText(4932)) <> Format(CSng(ArrayLines(HourlyRateColumn)), StringTable.StringTable.GetMessageText(4932)) Then
                                    blRateChange = True
                                    indexes.Add(HourlyRateColumn)
                                    strAllowances = strAllowances & " Rate Changed from " & .BaseHourlyRate & " to " & ArrayLines(HourlyRateColumn) & StringTable.StringTable.GetMessageText(322262)
                                End If
                            Catch ex As Exception
                            End Try

                            If .Email <> ArrayLines(EmailColumn) Then
                                blRateChange = True
                                indexes.Add(EmailColumn)
                                strAllowances = strAllowances & " Email Changed from " & .Email & " to " & ArrayLines(EmailColumn) & StringTable.StringTable.GetMessageText(322262)
                            End If

                            ' The birth date is compared only when the file value parses, so a
                            ' blank or bad date in the file never overwrites the existing one; the
                            ' tooltip shows a string-table text instead when the existing birth
                            ' date is not set.
                            If blDobChk AndAlso .DOB.Value <> CDate(strDOB) Then
                                blRateChange = True
                                indexes.Add(BirthDateColumn)
                                strAllowances = strAllowances & StringTable.StringTable.GetMessageText(322658) & If(.DOB.Set, .DOB.Value.ToString(StringTable.StringTable.GetMessageText(12760)), StringTable.StringTable.GetMessageText(322702)) & " to " & strDOB & StringTable.StringTable.GetMessageText(322262)
                            End If

                            ' A start date is reported as added only when none is stored yet and
                            ' the file's value parses.
                            If .StartDate.Set = False Then
                                If blStartDateChk Then
                                    blRateChange = True
                                    indexes.Add(StartDateColumn)
                                    strAllowances = strAllowances & StringTable.StringTable.GetMessageText(345560) & strStartDate & StringTable.StringTable.GetMessageText(322262)
                                End If
                            End If

                            ' The stored gender is first mapped through the string table, so that
                            ' it can be compared with the file's form of the value.
                            strGender = .Gender
                            If strGender = StringTable.StringTable.GetMessageText(23732) Then
                                strGender = StringTable.StringTable.GetMessageText(275622)
                            ElseIf strGender = StringTable.StringTable.GetMessageText(32774) Then
                                strGender = StringTable.StringTable.GetMessageText(275606)
                            End If

                            ' A blank file gender, or one outside the three accepted string-table
                            ' values, is ignored rather than reported as a change.
                            If strNewGender <> "" Then
                                If strNewGender = StringTable.StringTable.GetMessageText(275622) OrElse strNewGender = StringTable.StringTable.GetMessageText(275606) OrElse strNewGender = StringTable.StringTable.GetMessageText(31058) Then
                                    If strGender <> strNewGender Then
                                        blRateChange = True
                                        strAllowances = strAllowances & StringTable.StringTable.GetMessageText(345644) & strGender & " to " & strNewGender & StringTable.StringTable.GetMessageText(322262)
                                        indexes.Add(GenderColumn)
                                    End If
                                End If
                            End If

                            ' A stored start date is compared only with a parseable file date; the
                            ' Contains check keeps one entry for the column.
                            If .StartDate.Set Then
                                If blStartDateChk AndAlso .StartDate.Value <> CDate(strStartDate) Then
                                    blRateChange = True
                                    If indexes.Contains(StartDateColumn) = False Then
                                        indexes.Add(StartDateColumn)
                                    End If
                                    strAllowances = strAllowances & StringTable.StringTable.GetMessageText(322724) & If(.StartDate.Set, .StartDate.Value.ToString(StringTable.StringTable.GetMessageText(12760)), StringTable.StringTable.GetMessageText(345694)) & " to " & strStartDate & StringTable.StringTable.GetMessageText(322262)
                                End If
                            End If

                            ' Pay level is compared only for FlareHR, the only format that reads
                            ' this column.
                            If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR Then
                                If .PayLevel <> ArrayLines(PayLevelColumn) Then
                                    blRateChange = True
                                    indexes.Add(PayLevelColumn)
                                    strAllowances = strAllowances & " PayLevel Changed from " & .PayLevel & " to " & ArrayLines(PayLevelColumn) & StringTable.StringTable.GetMessageText(322262)
                                End If
                            End If

                            ' Allowance and alt-rate checks run for Ascender for every user except
                            ' USR9000.
                            If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER AndAlso Cloud.Session.modSession.Username <> "USR9000" Then

                                ' if the group is still the same, but just a single field has changed, it will import anyway
                                ' but ideally we need to check that this employee is using that field

                                starray = New List(Of String)

                                ' only get the allowances for the selected payroll group
                                If strPayGroup <> "" OrElse .PayGroup <> "" Then

                                    ' The file's pay group is preferred; the stored one is used
                                    ' only when the file leaves it blank.
                                    Dim tmpGroup As String = strPayGroup
                                    If tmpGroup = "" Then tmpGroup = .PayGroup

                                    For x As Integer = 0 To _selectedPayGroup.Columns.Count - 1
                                        With _selectedPayGroup.Columns(x)

                                            ' Collects the optional columns the group uses, by
                                            ' name or alias, since only those allowances are
                                            ' compared below.
                                            If _selectedPayGroup.GroupUsesColumn(tmpGroup, .Name, False) AndAlso .IsOpt Then
                                                If starray.Contains(.NameOrAlias) = False Then starray.Add(.NameOrAlias)
                                            End If
                                        End With
                                    Next
                                End If


                                ' Filter the list of hash table values based on the allowances applicable to this payrol group
                                For x As Integer = 0 To BooleanColumns.Count - 1
                                    Dim strKey As String = BooleanColumns.Keys(x)

                                    If starray.Contains(strKey) Then

                                        ' NotAllowed holds the allowances the employee lacks, so a
                                        ' True in the file against a listed key, or False against
                                        ' an unlisted one, is a mismatch. Only the first mismatch
                                        ' is flagged before Exit For, so one allowance cell at
                                        ' most turns orange per row.
                                        If .NotAllowed.Contains(strKey) AndAlso BooleanColumns(strKey) = True OrElse _
                                        .NotAllowed.Contains(strKey) = False AndAlso BooleanColumns(strKey) = False Then
                                            blRateChange = True
                                            allowanceIndexes.Add(strKey)
                                            strAllowances = strAllowances & " Allowance/Subrate Changed for "
                                            Exit For
                                        End If
                                    End If
                                Next

                                ' Makes sure the alt-rate heading is added to the tooltip only
                                ' once, however many rates differ.
                                Dim blAltRateChange As Boolean = False
                                ' Load the alt rates for Ascender
                                For x As Integer = 0 To RateColumns.Count - 1
                                    Dim strKey As String = RateColumns.Keys(x)
                                    ' no need to check the payroll group here as it is done on individual data entry
                                    ' only compare if the employee has uses it

                                    If .AltRates.ContainsKey(strKey) Then
                                        ' Rates are compared as formatted text to two decimals at
                                        ' most, so 12.5 and 12.50 count as equal; a zero in the
                                        ' file is never a change.
                                        If Format(.AltRates(strKey).Rate, "0000.##") <> Format(RateColumns(strKey), "0000.##") Then
                                            If RateColumns.Values(x) = 0 = False Then
                                                blRateChange = True
                                                subRateIndexes.Add(strKey)
                                                If blAltRateChange = False Then
                                                    strAllowances = strAllowances & " Alt Rates Changed for"
                                                    blAltRateChange = True
                                                End If
                                            End If
                                        End If

                                    Else
                                        ' An alt rate the employee does not have yet counts as a
                                        ' change only when the file gives a non-zero value.
                                        If RateColumns(strKey) = 0 = False Then
                                            blRateChange = True

                                            subRateIndexes.Add(strKey)

                                            If blAltRateChange = False Then
                                                strAllowances = strAllowances & " Alt Rates Changed for"
                                                blAltRateChange = True
                                            End If

                                        End If
                                    End If

                                Next

                            End If

                            ' A matched employee is listed, checked and green, only when something
                            ' changed or blForce is set; otherwise blAddRow is cleared and no item
                            ' is built.
                            If (blRateChange = True OrElse blForce) Then

                                lvItem.Text = "Existing"
                                lvStaff.Add(lvItem)
                                ' A blank file pay group shows the stored group, so the column is
                                ' never empty for an existing employee.
                                If strPayGroup = "" Then strPayGroup = .PayGroup
                                lvItem.Checked = True
                                lvItem.BackColor = Color.Green

                                If strAllowances <> "" Then
                                    lvItem.ToolTipText = strAllowances
                                End If

                                ' For Ascender, each further site of the employee from the second
                                ' onward that is known here and has a MYOB company file gets that
                                ' file recorded in SiteCompanyFiles, once per site.
                                If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then
                                    If .Sites.Count > 1 Then
                                        For lngCounter As Integer = 1 To .Sites.Count - 1

                                            If _comodFiles.GarviDex.Sites.IndexOf(.Sites(lngCounter)) <> -1 Then

                                                Dim indexMYOB As Integer = _globalSettings.MYOB.IndexOfCompanyFile(.Sites(lngCounter))

                                                If indexMYOB <> -1 Then
                                                    If SiteCompanyFiles.ContainsKey(.Sites(lngCounter)) = False Then
                                                        SiteCompanyFiles.Add(.Sites(lngCounter), _globalSettings.MYOB.CompanyFiles.Item(indexMYOB).CompanyFile)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If

                            Else
                                blAddRow = False

                            End If


                        End If
                    End With

                End If
            End If

            ' This sub rutine will place data into the list control based off of staff list values
            If blAddRow = True Then

                ' Sub-items are added in a fixed order, which defines the column order of the
                ' list; a cell turns orange when its column was recorded as changed.
                lvItem.ForeColor = Color.White
                ' The group cell's back colour is set again on the returned sub-item, so it
                ' matches the row colour.
                lvItem.SubItems.Add(Group, lvItem.ForeColor, lvItem.BackColor, lvItem.Font).BackColor = lvItem.BackColor
                lvItem.SubItems.Add(strExternalPayrollCode, lvItem.ForeColor, If(indexes.Contains(FileIndex), Color.Orange, lvItem.BackColor), lvItem.Font)
                lvItem.SubItems.Add(strFirstName, lvItem.ForeColor, If(indexes.Contains(FirstNameColumn), Color.Orange, lvItem.BackColor), lvItem.Font)
                lvItem.SubItems.Add(strSurname, lvItem.ForeColor, If(indexes.Contains(SurnameColumn), Color.Orange, lvItem.BackColor), lvItem.Font)

                Try
                    ' A rate that cannot be converted is shown as 00.00 instead of stopping the
                    ' import.
                    lvItem.SubItems.Add(Format(CSng(ArrayLines(HourlyRateColumn)), "00.00"), lvItem.ForeColor, If(indexes.Contains(HourlyRateColumn), Color.Orange, lvItem.BackColor), lvItem.Font)
                Catch ex As Exception
                    lvItem.SubItems.Add("00.00", lvItem.ForeColor, If(indexes.Contains(HourlyRateColumn), Color.Orange, lvItem.BackColor), lvItem.Font)
                End Try

                lvItem.SubItems.Add(ArrayLines(EmailColumn), lvItem.ForeColor, If(indexes.Contains(EmailColumn), Color.Orange, lvItem.BackColor), lvItem.Font)

                lvItem.SubItems.Add(strDOB, lvItem.ForeColor, If(indexes.Contains(BirthDateColumn), Color.Orange, lvItem.BackColor), lvItem.Font)
                lvItem.SubItems.Add(strStartDate, lvItem.ForeColor, If(indexes.Contains(StartDateColumn), Color.Orange, lvItem.BackColor), lvItem.Font)
                lvItem.SubItems.Add(strPayGroup, lvItem.ForeColor, If(indexes.Contains(PayGroupColumn), Color.Orange, lvItem.BackColor), lvItem.Font)

                ' The pay level cell exists only for FlareHR, so later cells move one place for
                ' that format.
                If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.FLAREHR Then
                    lvItem.SubItems.Add(ArrayLines(PayLevelColumn), lvItem.ForeColor, If(indexes.Contains(PayLevelColumn), Color.Orange, lvItem.BackColor), lvItem.Font)
                End If

                lvItem.SubItems.Add(ArrayLines(TerminationDateColumn), lvItem.ForeColor, If(indexes.Contains(TerminationDateColumn), Color.Orange, lvItem.BackColor), lvItem.Font)
                lvItem.SubItems.Add(ArrayLines(GenderColumn), lvItem.ForeColor, If(indexes.Contains(GenderColumn), Color.Orange, lvItem.BackColor), lvItem.Font)

                ' Ascender rows end with one cell per alt rate, one per allowance in key order,
                ' and then the change description.
                If _softwareSettings.PayrollFormat = modEnums.enmPayrollFormat.ASCENDER Then

                    'Display Other Alt Rate
                    For lngCounter As Integer = 0 To RateColumns.Count - 1
                        Dim strKey As String = RateColumns.Keys(lngCounter)

                        lvItem.SubItems.Add(CStr(RateColumns.Item(strKey)), lvItem.ForeColor, If(subRateIndexes.Contains(strKey) = True, Color.Orange, lvItem.BackColor), lvItem.Font)

                    Next

                    'Display Allowances
                    For lngCounter As Integer = 0 To BooleanColumns.Count - 1
                        Dim strKey As String = BooleanColumns.Keys(lngCounter)

                        lvItem.SubItems.Add(CStr(BooleanColumns.Item(strKey)), lvItem.ForeColor, If(allowanceIndexes.Contains(strKey) = True, Color.Orange, lvItem.BackColor), lvItem.Font)

                    Next
                    lvItem.SubItems.Add(lvItem.ToolTipText)
                End If

                ' The site name is kept on the item so each listed row carries the site it was
                ' read for.
                lvItem.Tag = SiteName
                ' Sub-items may use their own colours only when this is False, so the orange
                ' highlights show only on rows where something was recorded as changed.
                lvItem.UseItemStyleForSubItems = indexes.Count = 0 AndAlso subRateIndexes.Count = 0 AndAlso allowanceIndexes.Count = 0

            End If

        Next

        ' Reached only when every row was split and read, so the import counts as successful.
        Return True
    End Function
End Class
End Namespace
