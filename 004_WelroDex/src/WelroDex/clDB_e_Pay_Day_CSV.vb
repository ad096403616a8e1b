' Exports timesheet hours as a Pay Day CSV file through the PayrollExporter.IAppInfo interface.
' Initialise records the period end date and asks the user for a pay date. Each Write_Timesheet
' call adds one category's hours to a per-employee accumulator held in the shared DataJob state.
' Finish_Current_Store then picks the destination folder and writes Transactions.csv from that
' state. Most other interface members report success or fixed values without doing any work,
' because this exporter does not read from or connect to a payroll system.
Namespace WelroDex
Public Class clDB_e_Pay_Day_CSV
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Form captured in Initialise; Finish_Current_Store uses it as the owner of its error message
    ''' box, so Initialise must run first.
    ''' </summary>
    Private _Form As Form
    ''' <summary>
    ''' Accumulated export data that lives for the whole life of this object. It is cleared only
    ''' after a successful centralised write.
    ''' </summary>
    Private DataJob As New clDB_e_Pay_Day_CSV.ExportState
    Private PrevPath As String
    Public Path As String

    ''' <summary>
    ''' Holds everything written to Transactions.csv: header dates, leave group names, the
    ''' destination, and one ExportEmployee per staff/payroll-code pair.
    ''' </summary>
    Private Class ExportState
        Public CompanyFile As String
        Public LeaveGroupNames As New List(Of String)
        Public Timesheets As New List(Of ExportEmployee)
        Public PeriodEndDate As Date
        Public PayDate As Date
        Public OutputFile As String

        ''' <summary>
        ''' Does a linear search on both codes together, so the same staff code with two different
        ''' payroll codes gets two separate entries. If no match is found, it appends a new empty
        ''' entry and returns its index, so the result is never -1.
        ''' </summary>
        Function FindEmployeeIndex(StaffCode As String, PayrollCode As String) As Integer
            Dim Job As ExportEmployee

            For Count As Integer = 0 To Timesheets.Count - 1
                If Timesheets(Count).StaffCode = StaffCode Then
                    If Timesheets(Count).PayrollCode = PayrollCode Then
                        Return Count
                    End If
                End If
            Next
            Job = New ExportEmployee
            With Job
                .StaffCode = StaffCode
                .PayrollCode = PayrollCode
            End With
            Timesheets.Add(Job)
            Return Timesheets.Count - 1
        End Function

        ''' <summary>
        ''' Builds the file as one HDR line followed by each employee's row block. Blocks are joined
        ''' with CRLF, and the text has no trailing line break.
        ''' </summary>
        Public Function BuildCsv(Mappings As clGlobalSettings.MyobSettings) As String
            Dim Strn As String = ""
            Dim Frequency As String = "Weekly"
            ' The frequency comes from the global GarviDex setting, not from anything stored in
            ' this state.
            If _comodFiles.GarviDex.FortnightlyTimesheet Then
                Frequency = "Fortnightly"
            End If
            ' Example header: "HDR,Weekly,15/03/2024,10/03/2024,2". The count is Timesheets.Count,
            ' so it includes employees whose row block turns out empty.
            Strn = Strn & "HDR," & Frequency & "," & PayDate.ToString("dd/MM/yyyy") & "," & PeriodEndDate.Date.ToString("dd/MM/yyyy") & "," & CStr(Timesheets.Count) & vbCrLf
            For Count As Integer = 0 To Timesheets.Count - 1
                Strn &= Timesheets(Count).BuildRowText(LeaveGroupNames, Mappings)
                ' The separator is skipped after the last employee, so the file ends without a
                ' newline. An employee whose row text is empty still leaves a blank line here.
                If Count <> Timesheets.Count - 1 Then
                    Strn &= vbCrLf
                End If
            Next
            Return Strn
        End Function

        ''' <summary>
        ''' One employee's accumulated hours, keyed by cost centre and pay code, and the logic that
        ''' renders them as EMP, HRS/HRN and AMT/AMN lines.
        ''' </summary>
        Public Class ExportEmployee
            Public StaffCode As String
            Public PayrollCode As String
            Public Totals As New HoursAccumulator

            ''' <summary>
            ''' Allowances are pooled under the shared TotalsKey centre instead of their job, so
            ''' BuildRowText emits them as AMT/AMN lines rather than per-centre HRS lines.
            ''' Deductions and ordinary hours both keep Job as their cost centre.
            ''' </summary>
            Public Sub AddHours(Category As String, Job As String, Hours As Single, EntryType As String, Rate As Single)
                Dim CostCentre As String = Job
                If EntryType = "Allowance" Then
                    CostCentre = HoursAccumulator.TotalsKey
                End If
                Totals.Add(CostCentre, Hours, Category, Rate)
            End Sub

            ''' <summary>
            ''' Returns "" when nothing was accumulated. Otherwise it emits the EMP line, then
            ''' non-deduction codes, then deduction codes with their prefix removed, then allowance
            ''' amounts, and finally trims the last CRLF.
            ''' </summary>
            Public Function BuildRowText(LeaveGroups As List(Of String), Mappings As clGlobalSettings.MyobSettings) As String
                Dim Result As String
                Dim Strn As String = ""
                Dim CentreCount As Integer = Totals.CountCentreCodes()
                Dim Centres As String = Totals.GetAllCentres()
                ' An employee created by FindEmployeeIndex but never given hours produces an empty
                ' block.
                If Totals.HoursByCentreAndCode.Count = 0 Then
                    Result = Strn
                Else
                    ' Example: 7.5 ORD hours on job A and 2 on job B give "EMP,P1,2,A,B". The
                    ' centre list is omitted when GetAllCentres finds no named centres.
                    Strn = "EMP," & PayrollCode & "," & CentreCount.ToString() & If(Centres <> "", "," & Centres, "") & vbCrLf
                    Dim Amounts As SortedList(Of String, SortedList(Of String, Single)) = Totals.AmountsByCode
                    For Count As Integer = 0 To Amounts.Count - 1
                        Dim Code As String = Amounts.Keys(Count)
                        ' Ordinary codes go first, in sorted key order, because AmountsByCode is a
                        ' SortedList. Deductions are held back for the second loop so they always
                        ' follow.
                        If Not Code.StartsWith("DEDUCTION: ") Then
                            Dim CentreHours As String = Totals.GetCentreHoursText(Code)
                            Dim RateText As String = Totals.GetRateText(Code)
                            Dim TotalText As String = Totals.GetTotalText(Code)
                            ' The DoNotUpdateHourlyRates mapping switches the record type to HRN
                            ' and drops the rate column. The ORD example gives
                            ' "HRS,ORD,9.50,<rate>,7.50,2.00".
                            Strn &= If(Mappings.DoNotUpdateHourlyRates, "HRN,", "HRS,")
                            Strn = Strn & Code & ","
                            Strn &= TotalText
                            ' The total column sums the per-centre hours for this code. Per-centre
                            ' values follow, in centre key order, only when named centres exist.
                            Strn &= If(Mappings.DoNotUpdateHourlyRates, "", "," & RateText)
                            Strn &= If(Centres <> "", "," & CentreHours, "")
                            Strn &= vbCrLf
                        End If
                    Next
                    For Count As Integer = 0 To Amounts.Count - 1
                        Dim Code As String = Amounts.Keys(Count)
                        If Code.StartsWith("DEDUCTION: ") Then
                            Dim CentreHours As String = Totals.GetCentreHoursText(Code)
                            Dim RateText As String = Totals.GetRateText(Code)
                            Dim TotalText As String = Totals.GetTotalText(Code)
                            Strn &= If(Mappings.DoNotUpdateHourlyRates, "HRN,", "HRS,")
                            ' The "DEDUCTION: " prefix only decides ordering; it is stripped so
                            ' the file carries the plain code.
                            Strn = Strn & Code.Replace("DEDUCTION: ", "") & ","
                            Strn &= TotalText
                            Strn &= If(Mappings.DoNotUpdateHourlyRates, "", "," & RateText)
                            Strn &= If(Centres <> "", "," & CentreHours, "")
                            Strn &= vbCrLf
                        End If
                    Next
                    ' The TotalsKey centre exists only when an allowance was added, and
                    ' AmountsByCode never holds it, so these lines come only from
                    ' HoursByCentreAndCode.
                    If Totals.HoursByCentreAndCode.ContainsKey(HoursAccumulator.TotalsKey) Then
                        Dim TotalEntries As SortedList(Of String, HoursAccumulator.CentreTotal) = Totals.HoursByCentreAndCode(HoursAccumulator.TotalsKey)
                        For Count As Integer = 0 To TotalEntries.Count - 1
                            ' At this point Strn always ends with CRLF from the EMP line at least,
                            ' so this extra break leaves a blank line before the first AMT/AMN
                            ' line.
                            If Count = 0 AndAlso Strn <> "" Then
                                Strn &= vbCrLf
                            End If
                            Dim Key As String = TotalEntries.Keys(Count)
                            ' Hours are rounded half-to-even to two places, so 2.125 becomes
                            ' "2.12". The rate is the last one passed to Add for this code.
                            Dim HoursText As String = Math.Round(CDbl(TotalEntries(Key).Hours), 2, MidpointRounding.ToEven).ToString("0.00")
                            Dim RateText As String = TotalEntries(Key).Rate.ToString("0.00")
                            Strn = Strn & If(Mappings.DoNotUpdateHourlyRates, "AMN,", "AMT,") & Key & "," & HoursText & If(Mappings.DoNotUpdateHourlyRates, "", "," & RateText)
                            Strn &= vbCrLf
                        Next
                    End If
                    ' Removes the trailing line break so BuildCsv controls the separation between
                    ' employees.
                    If Strn.EndsWith(vbCrLf) Then
                        Strn = Left(Strn, Len(Strn) - Len(vbCrLf))
                    End If
                    Result = Strn
                End If
                Return Result
            End Function

            ''' <summary>
            ''' Holds a label, a rate and a per-centre amount list, which the constructor seeds with
            ''' the given centre and amount.
            ''' </summary>
            Public Class AmountGroup
                Public Label As String
                Public Rate As Single
                Public AmountsByCentre As SortedList(Of String, Single)
                Public Sub New(title As String, NewRate As Single, CostCentre As String, Amount As Single)
                    Me.AmountsByCentre = New SortedList(Of String, Single)
                    Me.Label = title
                    Me.Rate = NewRate
                    If Not Me.AmountsByCentre.ContainsKey(CostCentre) Then
                        Me.AmountsByCentre.Add(CostCentre, Amount)
                    End If
                End Sub
            End Class

            Public Class RateEntry
                Public Description As String
                Public Amount As Single
                Public Sub New(Description As String, Amount As Single)
                    Me.Description = Description
                    Me.Amount = Amount
                End Sub
            End Class

            ''' <summary>
            ''' Accumulates hours three ways: by centre then code (including allowances), by code
            ''' then centre (excluding allowances), and the first rate seen per code.
            ''' </summary>
            Public Class HoursAccumulator
                ''' <summary>
                ''' Pseudo cost-centre name under which allowance entries are pooled. It is excluded
                ''' from centre counts and from the EMP centre list.
                ''' </summary>
                Public Shared TotalsKey As String = "Totals"
                ''' <summary>
                ''' Centre, then code, to the running hours and latest rate. This map decides
                ''' whether a row block is produced at all.
                ''' </summary>
                Public HoursByCentreAndCode As New SortedList(Of String, SortedList(Of String, CentreTotal))
                ''' <summary>
                ''' Code, then centre, to hours. FillMissingCentres pads it with zero entries so
                ''' every code carries a value for every known centre.
                ''' </summary>
                Public AmountsByCode As New SortedList(Of String, SortedList(Of String, Single))
                ''' <summary>
                ''' The first rate recorded for each code. Later rates for the same code do not
                ''' replace it here.
                ''' </summary>
                Public RatesByCode As New SortedList(Of String, Single)

                ''' <summary>
                ''' Creates the centre and code buckets on first use, so callers never need to
                ''' pre-register a centre or code.
                ''' </summary>
                Public Sub Add(ByVal CostCentre As String, ByVal Hours As Single, code As String, rate As Single)
                    If Not HoursByCentreAndCode.ContainsKey(CostCentre) Then
                        HoursByCentreAndCode.Add(CostCentre, New SortedList(Of String, CentreTotal))
                    End If
                    If Not HoursByCentreAndCode(CostCentre).ContainsKey(code) Then
                        HoursByCentreAndCode(CostCentre).Add(code, New CentreTotal)
                    End If
                    ' The rate is overwritten on every call, so AMT/AMN lines show the most recent
                    ' rate, while RatesByCode keeps the first.
                    HoursByCentreAndCode(CostCentre)(code).Rate = rate
                    HoursByCentreAndCode(CostCentre)(code).Hours += Hours
                    ' Allowance hours stay out of AmountsByCode, which keeps them off the HRS/HRN
                    ' lines.
                    If CostCentre <> TotalsKey Then
                        If Not AmountsByCode.ContainsKey(code) Then
                            AmountsByCode.Add(code, New SortedList(Of String, Single))
                        End If
                        If Not AmountsByCode(code).ContainsKey(CostCentre) Then
                            AmountsByCode(code).Add(CostCentre, 0.0!)
                        End If
                        AmountsByCode(code)(CostCentre) += Hours
                    End If
                    If Not RatesByCode.ContainsKey(code) Then
                        RatesByCode.Add(code, rate)
                    End If
                    ' Runs after every Add, so a centre first seen late still gets zero entries
                    ' under codes added earlier. Example: ORD on A, then SAT on B, gives ORD
                    ' {A:7.5, B:0}.
                    FillMissingCentres()
                End Sub

                ''' <summary>
                ''' Walks every key in HoursByCentreAndCode, including TotalsKey when present, and
                ''' adds a zero entry for each centre a code lacks.
                ''' </summary>
                Private Sub FillMissingCentres()
                    For CentreIndex As Integer = 0 To HoursByCentreAndCode.Count - 1
                        Dim Centre As String = HoursByCentreAndCode.Keys(CentreIndex)
                        For CodeIndex As Integer = 0 To AmountsByCode.Count - 1
                            Dim Code As String = AmountsByCode.Keys(CodeIndex)
                            If Not AmountsByCode(Code).ContainsKey(Centre) Then
                                AmountsByCode(Code).Add(Centre, 0.0!)
                            End If
                        Next
                    Next
                End Sub

                ''' <summary>
                ''' Sums the unrounded Single values first and rounds once. The total can therefore
                ''' differ in the last place from the sum of the rounded per-centre figures.
                ''' </summary>
                Public Function GetTotalText(Code As String) As String
                    Dim Total As Single = 0.0!
                    For Count As Integer = 0 To AmountsByCode(Code).Values.Count - 1
                        Total += AmountsByCode(Code).Values(Count)
                    Next
                    Return Math.Round(CDbl(Total), 2, MidpointRounding.ToEven).ToString("0.00")
                End Function

                ''' <summary>
                ''' Comma-joins each centre's hours for the code, rounded half-to-even to two
                ''' places, in the SortedList's key order.
                ''' </summary>
                Public Function GetCentreHoursText(Code As String) As String
                    Dim Strn As String = ""
                    For Count As Integer = 0 To AmountsByCode(Code).Values.Count - 1
                        Strn &= Math.Round(CDbl(AmountsByCode(Code).Values(Count)), 2, MidpointRounding.ToEven).ToString("0.00")
                        If Count < AmountsByCode(Code).Values.Count - 1 Then
                            Strn &= ","
                        End If
                    Next
                    Return Strn
                End Function

                ''' <summary>
                ''' Every code that passed through Add has an entry here, so the "0.00" fallback
                ''' applies only to codes never added.
                ''' </summary>
                Public Function GetRateText(Code As String) As String
                    If RatesByCode.ContainsKey(Code) Then
                        Return RatesByCode(Code).ToString("0.00")
                    Else
                        Return "0.00"
                    End If
                End Function

                ''' <summary>
                ''' Counts centres excluding TotalsKey. A lone unnamed centre counts as zero, so
                ''' hours with no job give "EMP,P1,0".
                ''' </summary>
                Public Function CountCentreCodes() As Integer
                    Dim Result As Integer = HoursByCentreAndCode.Count
                    If HoursByCentreAndCode.ContainsKey(TotalsKey) Then
                        Result -= 1
                    End If
                    ' This adjustment applies only when the unnamed centre is the sole key. With
                    ' both "" and TotalsKey present, the result is 1.
                    If HoursByCentreAndCode.Count = 1 Then
                        If HoursByCentreAndCode.ContainsKey("") Then
                            Result -= 1
                        End If
                    End If
                    Return Result
                End Function

                ''' <summary>
                ''' Lists named centres in sorted order, skipping TotalsKey and the unnamed centre.
                ''' An empty result makes BuildRowText omit the centre columns.
                ''' </summary>
                Public Function GetAllCentres() As String
                    Dim Strn As String = ""
                    For Count As Integer = 0 To HoursByCentreAndCode.Count - 1
                        Dim Centre As String = HoursByCentreAndCode.Keys(Count)
                        If Centre <> TotalsKey AndAlso Centre <> "" Then
                            If Strn <> "" Then
                                Strn &= ","
                            End If
                            Strn &= Centre
                        End If
                    Next
                    Return Strn
                End Function

                Public Class CentreTotal
                    Public Rate As Single = 0.0!
                    Public Hours As Single = 0.0!
                End Class
            End Class
        End Class

    End Class

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Pay Day CSV"
        End Get
    End Property

    ''' <summary>
    ''' Nothing is opened per transaction; the file is written only in Finish_Current_Store.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction

        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function
    ''' <summary>
    ''' Returning False means no live payroll connection is used; output goes to a file instead.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect

        Return False
    End Function
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
    End Sub

    ''' <summary>
    ''' Resolves the destination folder, merges leave group names from useSubmit, and writes
    ''' Transactions.csv from everything accumulated so far. It returns False with outError set when
    ''' no destination is configured or the write throws.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' Outside centralised mode, the first site's name replaces the caller's. Here it only
        ' feeds the error message.
        If _comodFiles.GarviDex.CentralisedPayrollBureau = False Then
            FullSiteName = _comodFiles.GarviDex.Sites(0).FullSiteName
        End If
        Dim DestFolder As String = ""
        ' Centralised mode looks up the company-file entry by site name; otherwise the first entry
        ' is always used.
        Dim Ind As Integer = If(_comodFiles.GarviDex.CentralisedPayrollBureau, Mappings.IndexOfCompanyFile(SiteName), 0)
        ' A -1 index is tested before the entry is read, so the OrElse short-circuit avoids an
        ' out-of-range access.
        If Ind = -1 OrElse Mappings.CompanyFiles(Ind).CompanyFile.Trim = "" Then
            outError = "Pay Day CSV: Cannot find the destination file for " & FullSiteName & ".  Have you specified this file in Options?"
            Return False
        Else
            DestFolder = Mappings.CompanyFiles(Ind).CompanyFile.Trim
            DataJob.CompanyFile = DestFolder
            ' Leave roles are added without duplicates and accumulate across stores, because
            ' DataJob is never reset here.
            For count As Integer = 0 To useSubmit.PayGroups.Roles.Count - 1
                If useSubmit.PayGroups.Roles(count).IsLeave = True Then
                    If DataJob.LeaveGroupNames.Contains(useSubmit.PayGroups.Roles(count).Name) = False Then
                        DataJob.LeaveGroupNames.Add(useSubmit.PayGroups.Roles(count).Name)
                    End If
                End If
            Next
        End If
        Dim TransDestination = Mappings.CompanyFiles(Ind).CompanyFile.Trim
        If TransDestination = "" Then
            outError = "Pay Day CSV: Cannot find the destination file.  Have you specified this file in Options?"
            Return False
        Else
            DataJob.OutputFile = TransDestination

            Try
                ' The configured company-file value is treated as a folder, and Transactions.csv
                ' inside it is overwritten each call. ASCII encoding replaces non-ASCII characters
                ' with '?'.
                My.Computer.FileSystem.WriteAllText(TransDestination & "\Transactions.csv", DataJob.BuildCsv(Mappings), False, System.Text.Encoding.ASCII)
                ' Only centralised runs clear employees after writing. Otherwise later calls
                ' rewrite the file with all employees accumulated so far.
                If _comodFiles.GarviDex.CentralisedPayrollBureau Then
                    DataJob.Timesheets.Clear()
                End If
            Catch ex As Exception
                ' Shows the error to the user and also returns it through outError, so the caller
                ' gets the message either way.
                MessageDialogs.MessageBoxCompat.ShowMessage(_Form, "Error: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                outError = "Pay Day CSV: " & ex.Message
                Return False
            End Try
            Return True
        End If

    End Function

    ''' <summary>
    ''' Always returns True. If the date picker is cancelled, PayDate keeps its previous or default
    ''' value, and that value goes into the HDR line.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        _Form = Form

        DataJob.PeriodEndDate = PeriodEndDate
        Dim Picker As New frmDatePicker
        If Picker.ShowDialog(Form) = DialogResult.OK Then
            DataJob.PayDate = Picker.dtpEnding.Value.Date
        End If
        Return True
    End Function


    ''' <summary>
    ''' The read, start and write-staff members below do no work and report success, because all
    ''' output data arrives through Write_Timesheet.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name


        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

        Return True
    End Function

    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details

        Return True
    End Function

    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store


        Return True
    End Function

    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record

        Return True
    End Function

    ''' <summary>
    ''' Only StaffEnt, PayrollCategory, Job1, Hours and Rate feed the export; the other parameters
    ''' are accepted to satisfy the interface.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, ByVal PayrollCategory As String, timesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        ' Staff without an external payroll code are rejected before any entry is created, so they
        ' never appear in the file.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "No external payroll code (" & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & ") is set up for the Staff Member.  " & "Staff Member will not be included in the payroll."
            Return False
        End If
        ' Finds or creates the employee entry keyed by staff code and external payroll code.
        Dim EmplInd = DataJob.FindEmployeeIndex(StaffEnt.Code, StaffEnt.ExternalPayrollCode)
        Dim CategoryAllow As String = PayrollCategory
        ' "DEDUCTION: " categories keep their prefix so BuildRowText can list them last. A "C:"
        ' prefix is stripped and marks the hours as an allowance, pooled under TotalsKey.
        If CategoryAllow.StartsWith("DEDUCTION: ") Then
            DataJob.Timesheets(EmplInd).AddHours(CategoryAllow, Job1, Hours, "Deduction", Rate)
        ElseIf CategoryAllow.StartsWith("C:") Then
            DataJob.Timesheets(EmplInd).AddHours(CategoryAllow.Substring(2), Job1, Hours, "Allowance", Rate)
        Else
            DataJob.Timesheets(EmplInd).AddHours(CategoryAllow, Job1, Hours, "Hours", Rate)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Tells the caller that departments may be mapped to codes shown under the "Department Code"
    ''' heading.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Department Code"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList

        Return False
    End Function

    ''' <summary>
    ''' Column codes are free text and cannot be mapped per staff member. Pluralised is left
    ''' unchanged.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle

        AllowTimesheetColumnMapByStaffMember = False
        FreeText = True

        Return ""
    End Function

    ''' <summary>
    ''' The ampersand marks the access key letter in the button caption.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText

        If ForPartPeriod Then
            Return "CSV &File(s)"
        Else
            Return "CSV &File"
        End If
    End Function

    ''' <summary>
    ''' Gets the format in which the data will be stored.  E.g. CSV, Text Files, Excel, etc.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType

        Return "CSV Format"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        Return True

    End Function

    Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle

        Return ""
    End Function

    Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function


    Function RefreshAccrualsList(ByVal Form As Form, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList

        Return True
    End Function

    ''' <summary>
    ''' Returning False leaves progress reporting to the caller.
    ''' </summary>
    Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function

End Class

End Namespace
