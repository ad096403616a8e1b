' Exports submitted timesheets for the Viewpoint payroll target by writing a comma-separated text
' file into a folder, rather than posting records to a payroll database. Initialise stores the
' form, the period end date and the output folder. Start_Next_Store then resolves the company
' settings and loads four lookup lists through RosterLoader, optionally filtered by a
' comma-separated value. Finish_Current_Store walks every submitted staff row, day and paid split,
' maps each onto those lists, and writes one file per store under impersonation. The per-record
' writer methods and the transaction methods accept calls but produce no output, so the file's
' content comes entirely from the submitted data handed to Finish_Current_Store.
Imports System.Text
Imports RosterData

Namespace WelroDex

    ''' <summary>
    ''' Implements the exporter interface; Start_Next_Store must run before Finish_Current_Store,
    ''' because only Start_Next_Store fills the lookup lists, IsWeekly and Advanced that
    ''' Finish_Current_Store reads.
    ''' </summary>
    Public Class clDB_Viewpoint
        Implements PayrollExporter.IAppInfo

        ''' <summary>
        ''' Owner window from Initialise; it parents the export confirmation and is passed to the
        ''' RosterLoader loaders.
        ''' </summary>
        Private Form As Form
        ''' <summary>
        ''' Period end date; it forms part of the output file name and is the latest date an
        ''' optional allowance's EffTo must cover.
        ''' </summary>
        Private ThisFortnight As Date
        ''' <summary>
        ''' Set by Start_Next_Store; it chooses whether Finish_Current_Store scans 7 or 14 days from
        ''' TimeSheetStartDate.
        ''' </summary>
        Private IsWeekly As Boolean

        ''' <summary>
        ''' Roster entries used to find a staff member by first name (Column2) and surname
        ''' (Column3); Column1 becomes the first field of every output row, and Column0 is the value
        ''' the staff filter checks.
        ''' </summary>
        Private LinesToImport As New List(Of RosterLoader.RosterEntry)
        ''' <summary>
        ''' Department lookup: a record whose Role equals a department's job code supplies its Email
        ''' value as Job1.
        ''' </summary>
        Private DepartmentsToImport As New List(Of RosterLoader.ContactRecord)
        ''' <summary>
        ''' Allowance lookup: a record whose Region equals an allowance job code supplies its City
        ''' value as Job2.
        ''' </summary>
        Private AllowancesToImport As New List(Of RosterLoader.AddressRecord)
        ''' <summary>
        ''' Category lookup for optional allowances, matched on "Kind Label" and returning Kind.
        ''' </summary>
        Private TimesheetColumnsToImport As New List(Of RosterLoader.PhoneRecord)

        ''' <summary>
        ''' Filled by TryResolveMyobCompany in Start_Next_Store; URL holds the filter list, and
        ''' ClientId and ClientSecret are used for the impersonated file write.
        ''' </summary>
        Private Advanced As clGlobalSettings.MyobSettings.clMYOBAdvanced
        Private SortedListOptAllowances As New SortedList(Of Long, ObsaTo.Core.OptAllowance)

        ''' <summary>
        ''' Folder the export file is written into, taken from the path passed to Initialise.
        ''' </summary>
        Private HashDBPath As String

        Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
            Get
                Return "Viewpoint"
            End Get
        End Property
        ''' <summary>
        ''' Returns False, so this exporter reports that it does not connect directly to a payroll
        ''' database.
        ''' </summary>
        Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
            Return False
        End Function

        Public Function Initialise(ByRef Form As System.Windows.Forms.Form,
                                   Mappings As clGlobalSettings.MyobSettings,
                                   ByRef inoutPreviousPath As String,
                                   PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
            ' The form and period end are kept for later calls; the period end appears in the file
            ' name and bounds optional allowance validity.
            Me.Form = Form
            ThisFortnight = PeriodEndDate

            ' The previous path is stored as the output folder before the empty check, so an empty
            ' path is still stored while Initialise returns False.
            HashDBPath = inoutPreviousPath

            If inoutPreviousPath = "" Then Return False

            Return True
        End Function
        ''' <summary>
        ''' No transaction exists for a file export, so this always succeeds without touching
        ''' outError.
        ''' </summary>
        Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
            Return True

        End Function

        ''' <summary>
        ''' Accepts each timesheet line and returns True without storing it; the exported rows are
        ''' rebuilt from the clSubmitted data in Finish_Current_Store instead.
        ''' </summary>
        Public Function Write_Timesheet(RegisteredLicensee As String,
                                        RegisteredStore As String,
                                        PayrollFormat As modEnums.enmPayrollFormat,
                                        Mappings As clGlobalSettings.MyobSettings,
                                        StaffEnt As ObsaTo.Core.StaffListItem,
                                        payDetUse As ObsaTo.Core.PayDetails,
                                        Rate As Single,
                                        Multiplier As Single,
                                        FixedRate As Single,
                                        EmpRecID As String,
                                        PayrollCategory As String,
                                        timesheetDate As Date,
                                        Hours As Single,
                                        ColumnNameOrAlias As String,
                                        ColumnName As String,
                                        PayrollCodeFromBackEnd As String,
                                        Department As String,
                                        Allowance As String,
                                        Job1 As String,
                                        Job2 As String,
                                        ReallocatedFrom As String,
                                        ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

            Return True
        End Function

        ''' <summary>
        ''' Builds the whole export text for one store and writes it to a single file. Any missing
        ''' department, allowance or category mapping stops the export with a message in outError
        ''' and returns False, and no file is written. Exceptions, including write failures, are
        ''' caught and turned into outError.
        ''' </summary>
        Public Function Finish_Current_Store(SiteName As String,
                                             FullSiteName As String,
                                             RunningParallel As Boolean,
                                             PayrollFormat As modEnums.enmPayrollFormat,
                                             Mappings As clGlobalSettings.MyobSettings,
                                             useSubmit As clSubmitted,
                                             Success As Boolean,
                                             ComparisonOnly As Boolean,
                                             Departments As clDepartments,
                                             Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance),
                                             ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store


            Try
                Dim strFile As String = ""

                ' This value is passed only to the impersonation call as its first argument; the
                ' staff lines do not use it.
                Dim strDelimiter As String = GetMyMYOBEmailForPayrollSystem(Mappings)
                Dim strDelimiter2 As String = ""
                ' A site name that is not found falls back to the first site, so PayGroupBatch and
                ' the batch delimiter come from site 0.
                Dim useSiteIndex As Integer = GarviDex.Sites.IndexOf(SiteName)
                If useSiteIndex = -1 Then useSiteIndex = 0

                Dim PayGroupBatch As String = GarviDex.Sites(useSiteIndex).SeparatePayrollForMainSite

                ' strDelimiter2 stays empty unless pay-group batches are used and batching by MYOB
                ' is on; it is passed through to GetDBMapping.
                If GarviDex.UsePayGroupBatches Then
                    If GarviDex.MYOBByBatch Then strDelimiter2 = GarviDex.Sites(useSiteIndex).PayGroupBatch
                End If

                For intSubStaff = 0 To useSubmit.Rows.Count - 1
                    ' Submitted rows whose staff code has no entry in the staff list are skipped,
                    ' as are staff hidden from the timesheet.
                    Dim intStaff As Integer = useSubmit.Staff.IndexOf(useSubmit.Rows(intSubStaff).StaffCode, True)
                    If intStaff <> -1 Then
                        If Not useSubmit.Staff(intStaff).DoNotShowOnTimesheet Then
                            ' Staff are matched to the loaded roster by exact first name and
                            ' surname, and the first match wins. Staff with no roster match write
                            ' nothing, and no error is raised.
                            Dim recPNS As RosterLoader.RosterEntry = GetPNSRecord(LinesToImport, useSubmit.Staff(intStaff).FirstName, useSubmit.Staff(intStaff).Surname)
                            If Not recPNS Is Nothing Then
                                ' Staff with no pay group, or whose pay group is flagged
                                ' NotToPayroll, are left out of the file.
                                Dim payGroup As clGroups.clGroup = GetPayGroup(useSubmit.Staff, useSubmit.Rows(intSubStaff).StaffCode, useSubmit.PayGroups)
                                If Not payGroup Is Nothing Then
                                    If Not payGroup.NotToPayroll Then

                                        ' Collects all rows for one staff member across the
                                        ' period; they are appended to strFile only once every day
                                        ' and split has been processed.
                                        Dim extra_dataStart As String = ""

                                        For intDate = 0 To If(IsWeekly, 6, 13) ' 7 or 14 days in sheet
                                            Dim TimeSheetDate As Date = useSubmit.TimeSheetStartDate.AddDays(intDate)

                                            ' Only paid splits are exported; a day with none adds
                                            ' no rows.
                                            If useSubmit.Rows(intSubStaff).Days(intDate).PaidSplits.Count > 0 Then

                                                For intSplit = 0 To useSubmit.Rows(intSubStaff).Days(intDate).PaidSplits.Count - 1
                                                    Dim recSplit As clSubmitted.clPaidSplit = useSubmit.Rows(intSubStaff).Days(intDate).PaidSplits(intSplit)
                                                    ' Zero-length splits, where start equals end, are
                                                    ' skipped, so they never produce a 0-hour row.
                                                    If recSplit.Span.StartTime <> recSplit.Span.EndTime Then
                                                        ' Both ends of the split are converted to full dates
                                                        ' on the timesheet day; these give the printed start
                                                        ' and end times and the hours.
                                                        Dim dtStart As Date = recSplit.Span.StartTime.ToDate(TimeSheetDate.Date, False)
                                                        Dim dtEnd As Date = recSplit.Span.EndTime.ToDate(TimeSheetDate.Date, False)

                                                        Dim strDepartmentCode As String = ""
                                                        ' The split's department name resolves to a job code
                                                        ' from the Departments list. RunningParallel picks
                                                        ' the parallel job code instead of the normal one.
                                                        ' An unknown name leaves the code empty, so no Job1
                                                        ' is written.
                                                        If recSplit.Department <> "" Then
                                                            Dim intDept As Integer = Departments.IndexOf(recSplit.Department)
                                                            If intDept <> -1 Then
                                                                strDepartmentCode = If(RunningParallel, Departments.Items(intDept).ParallelMYOBJob, Departments.Items(intDept).MYOBJob)
                                                            End If
                                                        End If

                                                        Dim strAllowanceCode As String = ""
                                                        If recSplit.AllowanceName <> "" Then
                                                            ' Allowance names not present in the dictionary
                                                            ' leave strAllowanceCode empty, and the split is
                                                            ' then written without a Job2.
                                                            If Allowances.ContainsKey(recSplit.AllowanceName) Then
                                                                strAllowanceCode = If(RunningParallel, Allowances(recSplit.AllowanceName).ParallelJobCode, Allowances(recSplit.AllowanceName).JobCode)
                                                            End If
                                                        End If

                                                        ' With this flag True, department codes resolve
                                                        ' through the department list and allowance codes
                                                        ' through the allowance list.
                                                        Dim CheckDeptAllSame As Boolean = True

                                                        Dim strJob1 As String = ""
                                                        If strDepartmentCode <> "" Then
                                                            If CheckDeptAllSame Then
                                                                ' A department code that cannot be found in the
                                                                ' loaded list aborts the whole store. The error
                                                                ' names the code, the date and the roster entry's
                                                                ' Column1, Column2 and Column3 so the failing row
                                                                ' can be found.
                                                                strJob1 = GetCodeFromJobCode(DepartmentsToImport, strDepartmentCode)
                                                                If strJob1 = "" Then
                                                                    outError = "Job Code for Department '" & strDepartmentCode & "' not found for row on " & TimeSheetDate.ToString("dd-MMM-yyyy") & " for " & recPNS.Column1 & ", " & recPNS.Column2 & " " & recPNS.Column3
                                                                    Return False
                                                                End If
                                                            Else
                                                                strJob1 = GetCodeFromAllowanceName(AllowancesToImport, strDepartmentCode)
                                                                If strJob1 = "" Then
                                                                    outError = "Job Code for Department '" & strDepartmentCode & "' not found for row on " & TimeSheetDate.ToString("dd-MMM-yyyy") & " for " & recPNS.Column1 & ", " & recPNS.Column2 & " " & recPNS.Column3
                                                                    Return False
                                                                End If
                                                            End If
                                                        End If

                                                        Dim strJob2 As String = ""
                                                        If strAllowanceCode <> "" Then
                                                            If CheckDeptAllSame Then
                                                                ' Allowance codes are matched against the Region of
                                                                ' the loaded allowance records, and the City value
                                                                ' is exported as Job2.
                                                                strJob2 = GetCodeFromAllowanceName(AllowancesToImport, strAllowanceCode)
                                                                If strJob2 = "" Then
                                                                    outError = "Job Code for Allowance '" & strAllowanceCode & "' not found for row on " & TimeSheetDate.ToString("dd-MMM-yyyy") & " for " & recPNS.Column1 & ", " & recPNS.Column2 & " " & recPNS.Column3
                                                                    Return False
                                                                End If
                                                            Else
                                                                strJob2 = GetCodeFromJobCode(DepartmentsToImport, strAllowanceCode)
                                                                If strJob2 = "" Then
                                                                    outError = "Job Code for Allowance '" & strAllowanceCode & "' not found for row on " & TimeSheetDate.ToString("dd-MMM-yyyy") & " for " & recPNS.Column1 & ", " & recPNS.Column2 & " " & recPNS.Column3
                                                                    Return False
                                                                End If
                                                            End If
                                                        End If


                                                        ' These four fields open every row. Dates use
                                                        ' dd-MMM-yyyy and times use H:mm, a 24-hour clock
                                                        ' without a leading zero.
                                                        Dim strEmpRecID As String = recPNS.Column1
                                                        Dim strTSDate As String = TimeSheetDate.ToString("dd-MMM-yyyy")
                                                        Dim strStartTime As String = dtStart.ToString("dd-MMM-yyyy H:mm")
                                                        Dim strEndTime As String = dtEnd.ToString("dd-MMM-yyyy H:mm")

                                                        ' Hours come from the converted span. For example,
                                                        ' 9:00 to 17:30 gives 8.5, written as "8.5"
                                                        ' regardless of the machine culture.
                                                        Dim fltHours As Single = (dtEnd - dtStart).TotalHours

                                                        'get the column name
                                                        Dim strColumnName As String = ""
                                                        ' Finds the pay column for the split's role. It
                                                        ' takes the first role with the same name that
                                                        ' applies to this staff member's pay group, then the
                                                        ' first rule of that role that is not marked
                                                        ' not-applicable on this weekday, then the column
                                                        ' that rule names. The column is mapped through
                                                        ' GetDBMapping unless it is flagged NotToPayroll.
                                                        ' strColumnName stays empty when nothing matches.
                                                        If recSplit.RoleType <> "" Then
                                                            For intRole = 0 To useSubmit.PayGroups.Roles.Count - 1
                                                                If useSubmit.PayGroups.Roles(intRole).Name = recSplit.RoleType AndAlso useSubmit.PayGroups.Roles(intRole).ApplicGroups.Contains(payGroup.Name) Then
                                                                    For intRule = 0 To useSubmit.PayGroups.Roles(intRole).Rules.Count - 1

                                                                        ' The weekday index selects the entry of the rule's
                                                                        ' NADays array that says whether the rule is off for
                                                                        ' this day.
                                                                        Dim DayIndex As Integer = GetDayIndexFromMonday(TimeSheetDate)

                                                                        If Not useSubmit.PayGroups.Roles(intRole).Rules(intRule).NADays(DayIndex) Then
                                                                            For intCol = 0 To useSubmit.PayGroups.Columns.Count - 1
                                                                                If useSubmit.PayGroups.Columns(intCol).Name = useSubmit.PayGroups.Roles(intRole).Rules(intRule).Col Then
                                                                                    If Not useSubmit.PayGroups.Columns(intCol).NotToPayroll Then
                                                                                        strColumnName = GetDBMapping(useSubmit.PayGroups,
                                                                                            RunningParallel,
                                                                                            strDelimiter2,
                                                                                            SiteName,
                                                                                            PayGroupBatch,
                                                                                            useSubmit.Staff(intStaff),
                                                                                            Mappings,
                                                                                            payGroup.Name,
                                                                                            useSubmit.PayGroups.Columns(intCol).NameOrAlias(),
                                                                                            False)
                                                                                    End If
                                                                                    ' Only the first column with the rule's name is
                                                                                    ' considered, whether or not it goes to payroll.
                                                                                    Exit For
                                                                                End If
                                                                            Next
                                                                            ' After the first rule that applies on this day, no
                                                                            ' later rules are checked.
                                                                            Exit For
                                                                        End If

                                                                    Next
                                                                    ' Only the first role whose name matches and that
                                                                    ' applies to the pay group is examined, even when
                                                                    ' none of its rules applied on this day.
                                                                    Exit For
                                                                End If
                                                            Next
                                                        End If

                                                        ' Optional allowances on a split add extra rows
                                                        ' before the split's own hours row.
                                                        If GarviDex.Custom.UsesOptAllow Then
                                                            If recSplit.optAllow.Count > 0 Then

                                                                'Write optional allowance records if there are any optional allowances on the day
                                                                For intOptAllow = 0 To recSplit.optAllow.Count - 1

                                                                    For AllowsId = 0 To useSubmit.OptAllow.Count - 1
                                                                        ' Each allowance on the split is matched by its
                                                                        ' OptId against the API_ID of the submitted
                                                                        ' allowance definitions; only the first matching
                                                                        ' definition is used.
                                                                        If useSubmit.OptAllow(AllowsId).API_ID = recSplit.optAllow(intOptAllow).OptId Then
                                                                            ' A definition is used only if it is enabled and its
                                                                            ' effective range covers the whole period, from the
                                                                            ' timesheet start date through the period end date;
                                                                            ' otherwise that allowance adds no row.
                                                                            If useSubmit.OptAllow(AllowsId).Enabled AndAlso
                                                                               useSubmit.OptAllow(AllowsId).EffFrom <= useSubmit.TimeSheetStartDate AndAlso
                                                                               useSubmit.OptAllow(AllowsId).EffTo >= ThisFortnight Then

                                                                                Dim descr = "Description"
                                                                                Dim role = useSubmit.OptAllow(AllowsId).Role
                                                                                ' The allowance's role must equal "Kind Label" of a
                                                                                ' loaded category record. For example, Kind "NPC1"
                                                                                ' with Label "Site" matches the role "NPC1 Site",
                                                                                ' and "NPC1" is exported as the category.
                                                                                Dim categID As String = GetCodeFromCatName(TimesheetColumnsToImport, role)

                                                                                If categID = "" Then
                                                                                    outError = "Calc Accrual for Role '" & role & "' not found for row on " & TimeSheetDate.ToString("dd-MMM-yyyy") & " for " & recPNS.Column1 & ", " & recPNS.Column2 & " " & recPNS.Column3
                                                                                    Return False
                                                                                End If
                                                                                'need to determine what type of allowance opt prompt it is
                                                                                If useSubmit.OptAllow(AllowsId).Ptype = clOptAllowance.AllowancePromptType.Number_Input Then
                                                                                    extra_dataStart &= strEmpRecID & "," & strTSDate & "," & strStartTime & "," & strEndTime & "," & recSplit.optAllow(intOptAllow).Val & "," & strJob1 & "," & strJob2 & "," & strColumnName & "," & categID & "," & descr & vbCrLf
                                                                                ElseIf useSubmit.OptAllow(AllowsId).Ptype = clOptAllowance.AllowancePromptType.Radio_Button Then

                                                                                    'radio button - therefore the value can be the name of the radio button S or E
                                                                                    descr = recSplit.optAllow(intOptAllow).Val.Substring(0, 1).ToUpper
                                                                                    ' Radio-button rows have no value field, so they
                                                                                    ' have one column fewer than number-input rows.
                                                                                    extra_dataStart &= strEmpRecID & "," & strTSDate & "," & strStartTime & "," & strEndTime & "," & strJob1 & "," & strJob2 & "," & strColumnName & "," & categID & "," & descr & vbCrLf
                                                                                End If
                                                                            End If
                                                                            ' Stops at the first definition with a matching ID,
                                                                            ' whether or not it passed the enabled and date
                                                                            ' checks.
                                                                            Exit For
                                                                        End If
                                                                    Next
                                                                Next

                                                            End If

                                                        End If

                                                        ' Every non-empty split gets this hours row, with a
                                                        ' trailing comma after the column name. Allowance
                                                        ' rows for the same split come before it.
                                                        extra_dataStart &= strEmpRecID & "," & strTSDate & "," & strStartTime & "," & strEndTime & "," & fltHours.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & strJob1 & "," & strJob2 & "," & strColumnName & "," & vbCrLf


                                                    End If
                                                Next
                                            End If
                                        Next

                                        If extra_dataStart <> "" Then
                                            strFile &= extra_dataStart
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                ' The file name joins the full site name and the period end date as dd-MMM-yyyy,
                ' so exporting the same store and period again overwrites the earlier file.
                Dim strFileName As String = "Exported from BridaTo for " & FullSiteName & " " & Format(ThisFortnight, "dd-MMM-yyyy") & ".txt"
                ' The write runs inside the impersonation helper using the client credentials
                ' resolved in Start_Next_Store. It replaces any existing file and encodes as
                ' ASCII, so characters outside ASCII are written as '?'.
                Viewpoint.ImpersonationHelper.Impersonate(strDelimiter, Advanced.ClientId, Advanced.ClientSecret, Sub() My.Computer.FileSystem.WriteAllText(HashDBPath & "\" & strFileName, strFile, False, Encoding.ASCII))
                MessageDialogs.MessageBoxCompat.ShowMessage(Form, "File exported as '" & HashDBPath & "\" & strFileName, MsgBoxStyle.OkOnly, Nothing)

            Catch ex As Exception
                ' Any exception, including one from the file write or impersonation, is returned
                ' as a message rather than thrown.
                outError = ex.Message
                Return False
            End Try


            Return True

        End Function

        ''' <summary>
        ''' Linear search returning the first roster entry with equal first name and surname, or
        ''' Nothing when no entry matches.
        ''' </summary>
        Private Function GetPNSRecord(LinesList As List(Of RosterLoader.RosterEntry), FirstName As String, Surname As String) As RosterLoader.RosterEntry

            For intRec = 0 To LinesList.Count - 1
                If LinesList(intRec).Column2 = FirstName AndAlso LinesList(intRec).Column3 = Surname Then Return LinesList(intRec)
            Next
            Return Nothing

        End Function
        ''' <summary>
        ''' Returns the Email of the first department record whose Role equals the code. An empty
        ''' result is treated by the caller as a missing mapping.
        ''' </summary>
        Private Function GetCodeFromJobCode(DepartmentList As List(Of RosterLoader.ContactRecord), Description As String) As String
            For i = 0 To DepartmentList.Count - 1
                If DepartmentList(i).Role = Description Then Return DepartmentList(i).Email
            Next
            Return ""
        End Function
        ''' <summary>
        ''' Returns the City of the first allowance record whose Region equals the code, or an empty
        ''' string when none does.
        ''' </summary>
        Private Function GetCodeFromAllowanceName(AllowanceList As List(Of RosterLoader.AddressRecord), Description As String) As String
            For i = 0 To AllowanceList.Count - 1
                If AllowanceList(i).Region = Description Then Return AllowanceList(i).City
            Next
            Return ""
        End Function
        ''' <summary>
        ''' Compares against Kind and Label joined by a single space, but returns only Kind.
        ''' </summary>
        Private Function GetCodeFromCatName(AccrualList As List(Of RosterLoader.PhoneRecord), Category As String) As String
            For i = 0 To AccrualList.Count - 1

                If AccrualList(i).Kind & " " & AccrualList(i).Label = Category Then
                    Return AccrualList(i).Kind
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Nothing is pending, since the file is written in Finish_Current_Store, so committing
        ''' always succeeds.
        ''' </summary>
        Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
            Return True

        End Function

        ''' <summary>
        ''' Prepares one store. It resets the four lookup lists and Advanced, resolves the company
        ''' settings, and loads each list from RosterLoader. If resolving the company fails, it
        ''' returns False without setting outError. A failed load returns False with the loader's
        ''' error.
        ''' </summary>
        Public Function Start_Next_Store(SiteName As String,
                                         PayrollFormat As modEnums.enmPayrollFormat,
                                         Mappings As clGlobalSettings.MyobSettings,
                                         payUse As clGroups.clPayGroup,
                                         FileName As String,
                                         UserID As String,
                                         Password As String,
                                         IsWeekly As Boolean,
                                         ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

            ' Stored for Finish_Current_Store, which uses it to decide how many days to scan.
            Me.IsWeekly = IsWeekly

            ' The lists are recreated for each store so entries from the previous store cannot be
            ' matched.
            LinesToImport = New List(Of RosterLoader.RosterEntry)
            DepartmentsToImport = New List(Of RosterLoader.ContactRecord)
            AllowancesToImport = New List(Of RosterLoader.AddressRecord)
            TimesheetColumnsToImport = New List(Of RosterLoader.PhoneRecord)

            Advanced = New clGlobalSettings.MyobSettings.clMYOBAdvanced
            Dim UserId2 As String = ""
            Dim Password2 As String = ""
            If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, UserId2, Password2, False, True, Advanced) Then Return False

            Dim strUserID As String = GetUserIdForPayrollSystem(Mappings)
            Dim strUserPassword As String = GetPasswordForPayrollSystem(Mappings)
            Dim strDelimiter As String = GetMyMYOBEmailForPayrollSystem(Mappings)
            Dim strPassword As String = GetMyMYOBPasswordForPayrollSystem(Mappings)

            Dim strLimitToTheseStaff As New List(Of String)

            ' The URL setting is treated as a comma-separated filter list; for example "A,B" keeps
            ' only records whose filter field is A or B. An empty URL keeps everything. The values
            ' are not trimmed, so "A, B" yields " B".
            If Advanced.URL <> "" Then
                If Advanced.URL.Contains(",") Then
                    strLimitToTheseStaff = Advanced.URL.Split(","c).ToList
                Else
                    strLimitToTheseStaff.Add(Advanced.URL)
                End If
            End If

            If Not RosterLoader.LoadRosterEntries(Form, strDelimiter, strPassword, strUserID, strUserPassword, LinesToImport, outError) Then Return False
            ' Iterates backwards so RemoveAt does not shift entries that have not been checked
            ' yet. Roster entries are filtered on Column0.
            For j = LinesToImport.Count - 1 To 0 Step -1
                If strLimitToTheseStaff.Count > 0 Then
                    If Not strLimitToTheseStaff.Contains(LinesToImport(j).Column0) Then
                        LinesToImport.RemoveAt(j)
                    End If
                End If
            Next

            If Not RosterLoader.LoadContactRecords(Form, strDelimiter, strPassword, strUserID, strUserPassword, DepartmentsToImport, outError) Then Return False
            For j = DepartmentsToImport.Count - 1 To 0 Step -1
                If strLimitToTheseStaff.Count > 0 Then
                    ' Department records are filtered on Name.
                    If Not strLimitToTheseStaff.Contains(DepartmentsToImport(j).Name) Then
                        DepartmentsToImport.RemoveAt(j)
                    End If
                End If
            Next

            If Not RosterLoader.LoadAddressRecords(Form, strDelimiter, strPassword, strUserID, strUserPassword, AllowancesToImport, outError) Then Return False
            For j = AllowancesToImport.Count - 1 To 0 Step -1
                If strLimitToTheseStaff.Count > 0 Then
                    ' Allowance records are filtered on Street.
                    If Not strLimitToTheseStaff.Contains(AllowancesToImport(j).Street) Then
                        AllowancesToImport.RemoveAt(j)
                    End If
                End If
            Next

            If Not RosterLoader.LoadPhoneRecords(Form, strDelimiter, strPassword, strUserID, strUserPassword, TimesheetColumnsToImport, outError) Then Return False
            For j = TimesheetColumnsToImport.Count - 1 To 0 Step -1
                If strLimitToTheseStaff.Count > 0 Then
                    ' Category records are filtered on Number.
                    If Not strLimitToTheseStaff.Contains(TimesheetColumnsToImport(j).Number) Then
                        TimesheetColumnsToImport.RemoveAt(j)
                    End If
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' This exporter has no base hourly item name, so outResult is left unchanged and the call
        ''' succeeds.
        ''' </summary>
        Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name

            Return True
        End Function

        ''' <summary>
        ''' Existing timesheets are not read back; outResult is left unchanged.
        ''' </summary>
        Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo,
                                                PayrollFormat As modEnums.enmPayrollFormat,
                                                StartDate As Date,
                                                ByRef outResult As clDBTSInfo,
                                                ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets


            Return True
        End Function

        ''' <summary>
        ''' Lists the job codes from the global department list in order, using the parallel code
        ''' when RunningParallel is set; the result is empty when there are no departments.
        ''' </summary>
        Public Function Read_Jobs(ByRef outResult As List(Of String),
                                  RunningParallel As Boolean,
                                  ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

            outResult = New List(Of String)

            For intDept = 0 To GarviDex.Departments.Count - 1
                outResult.Add(If(RunningParallel, GarviDex.Departments(intDept).ParallelMYOBJob, GarviDex.Departments(intDept).MYOBJob))
            Next

            Return True

        End Function
        ''' <summary>
        ''' Salary and wage items are not read; outSalaryItems is left unchanged.
        ''' </summary>
        Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String),
                                               PayrollFormat As modEnums.enmPayrollFormat,
                                               ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

            Return True

        End Function
        ''' <summary>
        ''' Staff details are not read from the payroll side; outResult is left unchanged.
        ''' </summary>
        Public Function Read_Staff_Details(BaseHourlyName As String,
                                           PayrollFormat As modEnums.enmPayrollFormat,
                                           Mappings As clGlobalSettings.MyobSettings,
                                           ByRef outResult As clDBEmpInfo,
                                           ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

            Return True

        End Function

        ''' <summary>
        ''' Nothing needs undoing, because the file is written only at the end of
        ''' Finish_Current_Store.
        ''' </summary>
        Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String,
                                                                 FullSiteName As String) _
                    Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

        End Sub


        ''' <summary>
        ''' Staff records are not written; the export contains only timesheet rows.
        ''' </summary>
        Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry,
                                           PayrollFormat As modEnums.enmPayrollFormat,
                                           Mappings As clGlobalSettings.MyobSettings,
                                           HoursInPayPeriod As Single,
                                           Rate As Single,
                                           SalaryItems As List(Of String),
                                           ByRef outError As String) As Boolean _
                Implements PayrollExporter.IAppInfo.Write_Staff_Record

            Return True

        End Function
        Public Sub Finalise(
                           Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise


        End Sub
        ''' <summary>
        ''' Departments may be mapped to codes, and the mapping screen is titled as accrual codes.
        ''' </summary>
        Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
            outAllowMappingDepartmentsToCodes = True
            Return "Viewpoint Accrual Codes"
        End Function
        Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
            Return True
        End Function
        ''' <summary>
        ''' Timesheet columns may be mapped per staff member, and only to codes from a list (not
        ''' free text); Pluralised is not assigned.
        ''' </summary>
        Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean,
                                             ByRef FreeText As Boolean,
                                             ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
            AllowTimesheetColumnMapByStaffMember = True
            FreeText = False
            Return "Viewpoint Non-Productive Cost (Categories)"
        End Function

        ''' <summary>
        ''' Returns button text only for a part-period run, and an empty string otherwise.
        ''' </summary>
        Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
            Select Case True
                Case ForPartPeriod
                    Return "Produce Viewpoint Pay Summary"
                Case Else
                    Return ""
            End Select
        End Function

        Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
            Return "Viewpoint Input file"
        End Function

        Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
            Return True
        End Function

        ''' <summary>
        ''' Fills outPayCats with the accrual categories available for mapping. The form is disabled
        ''' with a wait cursor, and every return path shown restores both. outTrackCats is never
        ''' assigned.
        ''' </summary>
        Public Function RefreshTimesheetColumnCodeList(Form As Form,
                                                       PayrollFormat As modEnums.enmPayrollFormat,
                                                       Mappings As clGlobalSettings.MyobSettings,
                                                       UserID As String,
                                                       Password As String,
                                                       SiteName As String,
                                                       ByRef outPayCats As List(Of Xero.modXero.clsPayCat),
                                                       ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) _
                                                       As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
            Form.Enabled = False
            Form.UseWaitCursor = True

            Dim outError As String = ""
            Dim CustomerFile As String = ""
            Dim UserId2 As String = GetUserIdForPayrollSystem(Mappings)
            Dim Password2 As String = GetPasswordForPayrollSystem(Mappings)
            Dim strDelimiter As String = GetMyMYOBEmailForPayrollSystem(Mappings)
            Dim strDelimiter2 As String = GetMyMYOBPasswordForPayrollSystem(Mappings)
            ' A local settings object holds the resolved company settings, so the class field
            ' Advanced used by the export is not changed here.
            Dim Advanced As New clGlobalSettings.MyobSettings.clMYOBAdvanced

            ' If the company cannot be resolved, the method returns False without showing a
            ' message.
            If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, CustomerFile, "", False, True, Advanced) Then
                Dim strLimitToTheseStaff As List(Of String) = New List(Of String)

                If Advanced.URL <> "" Then
                    If Advanced.URL.Contains(",") Then
                        strLimitToTheseStaff = Advanced.URL.Split(","c).ToList
                    Else
                        strLimitToTheseStaff.Add(Advanced.URL)
                    End If
                End If

                Dim AccCats As List(Of RosterLoader.LookupRecord) = New List(Of RosterLoader.LookupRecord)
                ' The loader gets the Form field stored by Initialise, while the error box and the
                ' wait state use the Form parameter.
                If Not RosterLoader.LoadLookupRecords(Me.Form, strDelimiter, strDelimiter2, UserId2, Password2, AccCats, outError) Then
                    MessageBox.modMessageBox.Show(Form, outError, "Cloud Roster")
                    Form.UseWaitCursor = False
                    Form.Enabled = True
                    Return False
                End If

                outPayCats = New List(Of Xero.modXero.clsPayCat)
                For intRecord = 0 To AccCats.Count - 1
                    ' Only records whose category is "ACCRUALS", compared case-insensitively, are
                    ' offered. When a filter is set, only records whose Code is listed are kept.
                    If AccCats(intRecord).Category.ToUpper = "ACCRUALS" Then
                        If strLimitToTheseStaff.Count = 0 OrElse strLimitToTheseStaff.Contains(AccCats(intRecord).Code) Then
                            ' Each category is built from the record's Description and Title, with
                            ' an empty middle value.
                            outPayCats.Add(New Xero.modXero.clsPayCat(AccCats(intRecord).Description,
                                                                      "",
                                                                      AccCats(intRecord).Title))

                        End If
                    End If
                Next
            Else
                Form.UseWaitCursor = False
                Form.Enabled = True
                Return False
            End If

            Form.UseWaitCursor = False
            Form.Enabled = True
            Return True

        End Function

        ''' <summary>
        ''' No accrual mapping screen is offered: the title is empty and refreshing is disallowed.
        ''' </summary>
        Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
            Return ""
        End Function

        Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
            Return False
        End Function

        ''' <summary>
        ''' Returns False without filling outAccruals.
        ''' </summary>
        Function RefreshAccrualsList(Form As Form,
                                     PayrollFormat As modEnums.enmPayrollFormat,
                                     Mappings As clGlobalSettings.MyobSettings,
                                     SiteName As String,
                                     ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
            Return False
        End Function

        ''' <summary>
        ''' Returns False, so this exporter does not update the progress display itself.
        ''' </summary>
        Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
            Return False
        End Function
    End Class

End Namespace
