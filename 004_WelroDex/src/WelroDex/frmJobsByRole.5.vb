' Turns the submitted timesheets of each site into the in-memory table JobsTable, with one row per
' staff code, site key, allowance, department, timesheet start date and day, and hours and wage
' summed into that row. ProcessTimeSheets first rebuilds the table's columns from the form's check
' boxes and ColumnNames. It then walks SubmittedBySite site by site, through each submission,
' staff row, day and paid split. For each site key it reads the matching entries of SiteNames,
' _globalSettingsByKey, _staffByName, _nestedSettings, _extendedStaffByName, mslDepartments and
' _allowancesByKey. Before adding a row it queries JobsTable with a filter expression, so a
' repeated combination adds to the existing row instead of creating a new one.
Imports WelroDex.clSerializable
Imports ObsaTo
Namespace WelroDex
Partial Public Class frmJobsByRole
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds JobsTable again on each call, so earlier rows and columns are dropped; the two date
    ''' pickers decide which timesheets contribute.
    ''' </summary>
    Public Sub ProcessTimeSheets()
        JobsTable = New DataTable()
        With JobsTable
            .Columns.Add(CStr(LookupItem(46654)))
            ' The check box only swaps the order of these two text columns; both are added either
            ' way, so the row writes below can address them by name.
            If chkswaproleanddept.Checked Then
                .Columns.Add(CStr(LookupItem(304398)))
                .Columns.Add(CStr(LookupItem(44968)))
            Else
                .Columns.Add(CStr(LookupItem(44968)))
                .Columns.Add(CStr(LookupItem(304398)))
            End If
            .Columns.Add(CStr(LookupItem(26986)), GetType(Date))
            ' This column is added here when names are shown and near the end otherwise, so it
            ' exists in both cases and only its position changes.
            If chkShowStaffNames.Checked Then
                .Columns.Add(CStr(LookupItem(272234)))
            End If
            .Columns.Add(CStr(LookupItem(515180)))
            .Columns.Add(CStr(LookupItem(515198)), GetType(Date))
            .Columns.Add(StringTable.StringTable.GetMessageText(515218), GetType(Double))
            .Columns.Add(CStr(LookupItem(515242)), GetType(Double))
            ' Adds one Double column per entry of ColumnNames to hold per-column hours; these
            ' names are also the keys of the per-split SortedList built further down.
            For x = 0 To ColumnNames.Count - 1
                .Columns.Add(ColumnNames(x), GetType(Double))
            Next
            .Columns.Add(StringTable.StringTable.GetMessageText(43298))
            .Columns.Add(StringTable.StringTable.GetMessageText(515264), GetType(Integer))
            .Columns.Add(CStr(LookupItem(67442)))
            If Not chkShowStaffNames.Checked Then
                .Columns.Add(StringTable.StringTable.GetMessageText(272234))
            End If
        End With
        JobsTable.Rows.Clear()

        ' Only the date part is kept, so a timesheet that starts on the end date at any time of
        ' day still passes the inclusive range test below.
        Dim sr As DateTime = dtpStartDate.Value.Date
        Dim er As DateTime = dtpEndDate.Value.Date

        Try
            For Each x As String In SubmittedBySite.Keys
                Dim siteName As String = SiteNames(x)
                ' Uses the value from _comodMain.Clone unless _globalSettingsByKey has its own
                ' entry for this site key.
                Dim glb As clGlobalSettings = _comodMain.Clone(Of clGlobalSettings)(_comodFiles.GlobalSettings)
                If _globalSettingsByKey.Keys.Contains(x) Then
                    glb = _globalSettingsByKey(x)
                End If
                Dim xtsrow As List(Of clSubmitted) = SubmittedBySite(x)
                If xtsrow IsNot Nothing AndAlso xtsrow.Count > 0 Then
                    For Each sel As clSubmitted In xtsrow
                        ' The award is resolved once per submission and reused in every split's
                        ' wage calculation.
                        Dim award As ObsaTo.Core.CustomisedAward = ApplyCustomisedAward(sel, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)
                        Dim StartDate As Date = sel.TimeSheetStartDate
                        Dim DateIncrement As Date = StartDate
                        For Each clms As clSubmitted.clRow In sel.Rows
                            Dim dayCount As Integer = 0
                            Dim empID As String = clms.StaffCode
                            ' IndexOf gives a negative index when the staff code is not found, and
                            ' that case skips the hidden-from-non-admin check below.
                            Dim RowInc As Integer = _staffByName(x).IndexOf(empID, True)
                            Dim empName As String = ""
                            ' When no name is known for the staff code, a name is built by
                            ' wrapping the code in two looked-up strings.
                            If _nestedSettings(x).Keys.Contains(empID) Then
                                empName = _nestedSettings(x)(empID)
                            Else
                                empName = CStr(LookupItem(16318)) & empID & StringTable.StringTable.GetMessageText(16318)
                            End If
                            ' Visibility starts true and is cleared for hidden staff. For users
                            ' who are not system engineers it is then ANDed with SEE_FINANCIALS
                            ' and ORed with SEE_ADMIN_FINANCIALS. For example, hidden staff gives
                            ' False, and False And True is False, but Or True with the admin
                            ' permission gives True again. Engineers keep only the result of the
                            ' hidden check.
                            Dim showFinancials As Boolean = True
                            Dim gr As clStaffExt = _extendedStaffByName(x)
                            If RowInc >= 0 AndAlso IsHiddenFromNonAdmin(gr, _staffByName(x)(RowInc)) Then
                                showFinancials = False
                            End If
                            If Not IsSystemEngineer(_comodFiles.Access) Then
                                showFinancials = showFinancials And _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex)(enumUserPerm.SEE_FINANCIALS)
                                showFinancials = showFinancials Or _comodFiles.Access.Users(_comodFiles.Access.LoggedInUserIndex)(enumUserPerm.SEE_ADMIN_FINANCIALS)
                            End If
                            sel.PayGroups.IndexOfGroup(clms.PayGroup)
                            ' With names hidden, the staff code and name are replaced by fixed
                            ' strings, so all staff of a site share one identity and their rows
                            ' merge in the lookup below.
                            If Not chkShowStaffNames.Checked Then
                                empID = StringTable.StringTable.GetMessageText(515278)
                                empName = StringTable.StringTable.GetMessageText(515298)
                            End If

                            For Each cnt As clSubmitted.clDay In clms.Days
                                ' DateIncrement moves one day per entry of Days; the third day,
                                ' for example, gives StartDate plus 2. dayCount grows for every
                                ' day, including skipped ones, so each day keeps its offset.
                                DateIncrement = StartDate.AddDays(dayCount)
                                ' The range test uses the submission's start date, so all days of
                                ' a submission are included or skipped together.
                                If StartDate >= sr And StartDate <= er Then
                                    empName.Contains(CStr(LookupItem(515320)))
                                    For pos = 0 To cnt.PaidSplits.Count - 1
                                        Dim AllowName As String = cnt.PaidSplits(pos).AllowanceName
                                        Dim byRole = glb.MYOB.ByRole
                                        Dim Department As String = cnt.PaidSplits(pos).Department
                                        Dim minutes As Integer = cnt.PaidSplits(pos).Span.Minutes
                                        Dim wage As Double = 0
                                        ' Wage stays 0 when financials are hidden; otherwise it is
                                        ' the sum of GetColumnWage over every column of the
                                        ' submission for this split.
                                        If showFinancials Then
                                            For clmIndex = 0 To sel.Columns.Count - 1
                                                wage += cnt.PaidSplits(pos).GetColumnWage(clmIndex, True, sel.Columns, award)
                                            Next
                                        End If

                                        ' Every name in ColumnNames starts at 0, so each row gets
                                        ' a value for every hours column; each submission column
                                        ' name is then read as a key here, so it needs to be among
                                        ' ColumnNames.
                                        Dim rs As New SortedList(Of String, Double)
                                        For colIndex = 0 To ColumnNames.Count - 1
                                            rs.Add(ColumnNames(colIndex), 0)
                                        Next
                                        For colIndex = 0 To sel.Columns.Count - 1
                                            Dim colMinutes As Double = 0
                                            ' Minutes from the split's raw column are rounded to
                                            ' two decimals and turned into hours, e.g. 45 minutes
                                            ' adds 0.75.
                                            colMinutes = cnt.PaidSplits(pos).rawTSColumns(colIndex).rawGetMinutes(0)
                                            colMinutes = Math.Round(colMinutes, 2)
                                            rs(sel.Columns(colIndex).Name) += colMinutes / 60
                                        Next

                                        ' The job code comes from the department's MYOBJob when
                                        ' that department is found for this site; an allowance's
                                        ' own non-empty JobCode replaces it.
                                        Dim jobCode As String = ""
                                        If mslDepartments.ContainsKey(x) Then
                                            Dim deptIndex As Integer = mslDepartments(x).IndexOf(Department)
                                            If deptIndex >= 0 Then
                                                jobCode = mslDepartments(x).Items(deptIndex).MYOBJob
                                            End If
                                        End If
                                        If _allowancesByKey.ContainsKey(x) Then
                                            Dim allowIndex As Integer = _allowancesByKey(x).IndexOf(AllowName)
                                            ' When the allowance has its own code, that code is
                                            ' appended to the allowance name. Otherwise a
                                            ' department-derived code is appended to the
                                            ' department. Either way the code becomes part of a
                                            ' matched name, so splits with different codes stay in
                                            ' separate rows.
                                            If allowIndex >= 0 AndAlso _allowancesByKey(x)(allowIndex).JobCode <> "" Then
                                                jobCode = _allowancesByKey(x)(allowIndex).JobCode
                                                If jobCode <> "" Then
                                                    AllowName = AllowName & StringTable.StringTable.GetMessageText(44902) & jobCode & CStr(LookupItem(16844))
                                                End If
                                            ElseIf jobCode <> "" Then
                                                Department = Department & CStr(LookupItem(44902)) & jobCode & CStr(LookupItem(16844))
                                            End If
                                        End If

                                        If (AllowName <> "" OrElse Department <> "") Or True Then
                                            Dim quote As String = CStr(LookupItem(32296))
                                            Dim escapedQuote As String = StringTable.StringTable.GetMessageText(32344)
                                            ' The filter matches staff code, site key, allowance,
                                            ' department, start date and day. Inside each text
                                            ' value, the value held in quote is replaced by
                                            ' escapedQuote, so names containing it still form a
                                            ' valid Select expression.
                                            Dim rowSearch As String = CStr(LookupItem(515334)) & empID.Replace(quote, escapedQuote) & StringTable.StringTable.GetMessageText(32296)
                                            rowSearch &= CStr(LookupItem(515364)) & Replace(x, quote, escapedQuote) & CStr(LookupItem(32296))
                                            rowSearch &= StringTable.StringTable.GetMessageText(515402) & Replace(AllowName, quote, escapedQuote) & CStr(LookupItem(32296))
                                            rowSearch &= CStr(LookupItem(515432)) & Replace(Department, quote, escapedQuote) & CStr(LookupItem(32296))
                                            ' Both dates are formatted with the same looked-up
                                            ' pattern, which must suit the filter syntax of
                                            ' DataTable.Select for the match to find earlier rows.
                                            rowSearch &= StringTable.StringTable.GetMessageText(515474) & StartDate.ToString(StringTable.StringTable.GetMessageText(12760)) & StringTable.StringTable.GetMessageText(36696)
                                            rowSearch &= CStr(LookupItem(515514)) & DateIncrement.ToString(CStr(LookupItem(12760))) & CStr(LookupItem(36696))
                                            Dim rw As DataRow() = JobsTable.Select(rowSearch)
                                            Dim dr As DataRow = Nothing
                                            ' With no match, a new row starts with this split's
                                            ' hours and wage; hours are minutes over 60, e.g. 90
                                            ' minutes gives 1.5.
                                            If rw.Length = 0 Then
                                                dr = JobsTable.NewRow
                                                dr(CStr(LookupItem(43298))) = x
                                                dr(StringTable.StringTable.GetMessageText(46654)) = siteName
                                                dr(CStr(LookupItem(272234))) = empName
                                                dr(CStr(LookupItem(45532))) = StartDate
                                                dr(CStr(LookupItem(304398))) = AllowName
                                                dr(CStr(LookupItem(44968))) = Department
                                                dr(CStr(LookupItem(515180))) = Format(DateIncrement, StringTable.StringTable.GetMessageText(52292))
                                                dr(StringTable.StringTable.GetMessageText(515552)) = DateIncrement
                                                dr(CStr(LookupItem(515218))) = minutes / 60
                                                dr(CStr(LookupItem(515242))) = wage
                                                dr(CStr(LookupItem(67442))) = empID
                                                For colIndex = 0 To ColumnNames.Count - 1
                                                    dr(ColumnNames(colIndex)) = rs(ColumnNames(colIndex))
                                                Next
                                                JobsTable.Rows.Add(dr)
                                            Else
                                                ' On a match the first row found is reused, and this
                                                ' split's column hours, total hours and wage are
                                                ' added to it.
                                                dr = rw(0)
                                                For colIndex = 0 To ColumnNames.Count - 1
                                                    dr(ColumnNames(colIndex)) += rs(ColumnNames(colIndex))
                                                Next
                                                dr(CStr(LookupItem(515218))) += minutes / 60
                                                dr(CStr(LookupItem(515242))) += wage
                                            End If
                                        End If
                                    Next
                                End If
                                dayCount += 1
                            Next
                        Next
                    Next
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub
End Class
End Namespace
