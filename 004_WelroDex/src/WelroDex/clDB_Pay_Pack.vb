' Writes one store's timesheet as a CSV file for a payroll package. Most interface members here
' only return a fixed value or True. Finish_Current_Store does the work: for each submitted staff
' row and each payroll-fed column, it resolves a pay category through IndexOfMapping. It then adds
' employee, hour, allowance or leave lines to the nested builder, which is keyed by staff code.
' The builder's OutPutCSV re-sorts the employees and renders each line from a format array chosen
' by its line type. Finish_Current_Store relies on Initialise having set the parent form and
' output folder.
Imports StrTable = StringTable.StringTable

Namespace WelroDex
''' <summary>
''' Each exported store reuses the same instance, so Path and SaveFileSiteName carry over from one
''' Finish_Current_Store call to the next.
''' </summary>
Public Class clDB_Pay_Pack
    Implements PayrollExporter.IAppInfo
    ''' <summary>
    ''' Owner for every message box this class shows; it is Nothing until Initialise stores the
    ''' caller's form.
    ''' </summary>
    Private ParentForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Output folder, copied from inoutPreviousPath in Initialise. File names are appended after a
    ''' backslash, so the folder must not end in one.
    ''' </summary>
    Public Path As String
    ''' <summary>
    ''' Only assigned when the site has a company-file mapping, so a site without one keeps the
    ''' value from the previous call, or Nothing on the first call.
    ''' </summary>
    Public SaveFileSiteName As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Application Title
    ''' </summary>
    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "PayPack"
        End Get
    End Property

    ''' <summary>
    ''' Begin Transaction
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        ' There is nothing to open or commit, because the only output is the file written at the
        ' end of Finish_Current_Store; begin and commit both report success.
        Return True
    End Function

    ''' <summary>
    ''' Commit Transaction
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Feeds to backend
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        ' False tells the interface that this exporter produces a file rather than connecting to a
        ' back end.
        Return False
    End Function

    ''' <summary>
    ''' Finalise the interface
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Finish the current store
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        ' Final result: False when any column is unmapped, True once both files are written.
        Dim Success2 As Boolean

        Dim StaffNodes As New List(Of String)

        ' A fresh builder on each call, so the file holds only the rows of this call's submission.
        Dim OutCSV As New cDalnovioPayPackv85

        Dim BaseHourlyName As String = Nothing
        ' A site name that is not found falls back to the first site's settings.
        Dim i As Integer = GarviDex.Sites.IndexOf(SiteName)
        If i = -1 Then i = 0
        Dim SeparatePayToWageRateIfAvailable = GarviDex.Sites(i).SeparatePayrollForMainSite
        ' The batch name is used only when both batch flags are on. Otherwise it stays Nothing,
        ' and IndexOfMapping then matches only mappings with an empty Batch.
        If GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then
            BaseHourlyName = GarviDex.Sites(i).PayGroupBatch
        End If
        ' The index variable is reused here for the company-file lookup; the site index is not
        ' needed after this point.
        i = Mappings.IndexOfCompanyFile(SiteName)
        If i <> -1 Then
            SaveFileSiteName = Mappings.CompanyFiles(i).CompanyFile
        End If

        ' Go through each row (staff member)
        Dim categoryUse = UseCustomisedAwardFromTimesheetOrServer(useSubmit, CustomisedAwardBatches.Items(If(BaseHourlyName Is Nothing, "", BaseHourlyName)).CustomisedAward)
        ' The award category is resolved once before this loop (Nothing is looked up as ""), and
        ' every row reuses it for multipliers and allowance wages.
        For Row = 0 To useSubmit.Rows.Count - 1
            Dim HaveRecord = False
            ' Rows whose staff code has no staff entry are skipped, and they are not reported as
            ' unmapped.
            Dim StaffCodeRowFound = useSubmit.Staff.IndexOf(useSubmit.Rows(Row).StaffCode, True)

            If StaffCodeRowFound <> -1 Then
                Dim StaffRow = useSubmit.Staff(StaffCodeRowFound)

                ' Staff hidden from the timesheet produce no lines at all.
                If Not StaffRow.DoNotShowOnTimesheet Then

                    Dim Group = GetPayGroup(useSubmit.Staff, useSubmit.Rows(Row).StaffCode, useSubmit.PayGroups)

                    Dim BridaToStaffCode = useSubmit.Rows(Row).StaffCode
                    Dim BridaToStaffFirstname = useSubmit.Staff(StaffCodeRowFound).FirstName
                    Dim BridaToStaffSurname = useSubmit.Staff(StaffCodeRowFound).Surname
                    Dim PayPackPayrollCode = useSubmit.Staff(StaffCodeRowFound).ExternalPayrollCode

                    Dim Rate As Single

                    ' The base rate is taken as at the moment of export, not at the timesheet
                    ' dates, and it is passed to every hour line for this staff member.
                    Rate = StaffRow.GetBaseHourlyRate(Date.Now, True)

                    ' A staff member without a pay group gets no employee line and no pay lines,
                    ' because mappings are keyed by pay group.
                    If Not Group Is Nothing Then

                        ' Go through each column (work type)
                        For Col = 0 To useSubmit.Columns.Count - 1
                            Dim payColumn = useSubmit.Columns(Col)

                            If payColumn.ShowOnTimesheet AndAlso Not payColumn.DoNotFeedToPayroll Then
                                ' The employee line is added on the first fed column, even if its
                                ' minutes are zero. It must come before any Add*Record call,
                                ' because those throw for an unknown staff code. Each staff code
                                ' may appear in only one row, since AddEmployeeRecord throws on a
                                ' repeat.
                                If Not HaveRecord Then
                                    OutCSV.AddEmployeeRecord(BridaToStaffCode, BridaToStaffFirstname, BridaToStaffSurname, PayPackPayrollCode)
                                    HaveRecord = True
                                End If
                                ' Minutes are the split column minutes plus the adjustment, which
                                ' is held in hours. For example, 450 minutes and an adjustment of
                                ' 0.5 give 450 + 30 = 480 minutes, which is 8 hours.
                                Dim Mins = CInt(useSubmit.Rows(Row).GetSplitColumnMinutes(Col) + useSubmit.Rows(Row).Adjustments(Col) * 60)

                                If Mins <> 0 Then
                                    Dim Hrs As Single = CSng(Mins / 60)

                                    ' Looks up the mapping by batch, pay group and column name; -1
                                    ' means there is no mapping, and the code stays empty.
                                    Dim MyobIndex = IndexOfMapping(BaseHourlyName, Mappings.Mappings, Group.Name, payColumn.Name, GarviDex)
                                    Dim AccCode = ""
                                    Dim AccType = ""
                                    ' Grouping used when the mapped code does not carry its own
                                    ' third part.
                                    Dim myobFF As String = cDalnovioPayPackv85.cDispOptions.defGroupingCode
                                    Dim ColName As String = payColumn.Name
                                    If MyobIndex <> -1 Then
                                        AccCode = Mappings.Mappings(MyobIndex).MYOBPayCategory
                                    Else : AccCode = "" : End If

                                    ' A code of the form TYPE~CODE~GROUPING is split into an
                                    ' upper-cased type, a code and an optional grouping. For
                                    ' example, "a~B~C,D" gives type "A", code "B" and grouping
                                    ' "C,D". A code without "~" keeps an empty type and so falls
                                    ' to the hour case. "A~" leaves an empty code and is reported
                                    ' as unmapped.
                                    If AccCode.Contains("~") Then
                                        Dim sp() As String = AccCode.Split("~"c)
                                        AccType = sp(0).Trim.ToUpper 'metadata type
                                        AccCode = sp(1).Trim       'code
                                        If sp.Length > 2 Then
                                            myobFF = sp(2) 'comma delimited grouping
                                        End If
                                    End If

                                    ' Unmapped columns are collected rather than stopping the
                                    ' loop, so one message can list every gap. Any entry here
                                    ' stops the file from being written.
                                    If AccCode = "" Then
                                        StaffNodes.Add(BridaToStaffFirstname & StrTable.GetMessageText(4832) & BridaToStaffSurname & " has not been mapped for payroll-feed column '" & payColumn.Name & "'." & vbCrLf)
                                    Else
                                        ' The type is matched against string-table texts. The
                                        ' allowance case derives a unit rate from the column wage
                                        ' divided by hours: a wage of 100 over 240 minutes gives 4
                                        ' hours and a rate of 25. Mins is nonzero here, so the
                                        ' division is defined.
                                        Select Case AccType
                                            Case StrTable.GetMessageText(67422)
                                                OutCSV.AddAllowanceRecord(BridaToStaffCode, Hrs, CSng(useSubmit.Rows(Row).GetColumnWage(Col, False, useSubmit.Columns, categoryUse, -1, "") / (Mins / 60)), AccCode, myobFF)
                                            ' The leave types pass the column name as the
                                            ' description. The leave routine re-reads the minutes
                                            ' day by day, so Hrs from above is not used for leave.
                                            Case StrTable.GetMessageText(23376), StrTable.GetMessageText(23702), StrTable.GetMessageText(159142), StrTable.GetMessageText(135802), StrTable.GetMessageText(32030), StrTable.GetMessageText(23642)
                                                AddLeaveDataToPayPack(OutCSV, BridaToStaffCode, useSubmit.TimeSheetStartDate, useSubmit.Rows(Row), Col, AccType, ColName)

                                            Case Else

                                                ' Every other type, including an empty one, becomes
                                                ' an hour line with the award multiplier for this
                                                ' column.
                                                Dim Mult = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(payColumn, categoryUse)
                                                OutCSV.AddHourRecord(BridaToStaffCode, Hrs, Rate, AccCode, Mult, myobFF)
                                        End Select
                                    End If
                                    AccCode.StartsWith("@Accrues")
                                End If
                            End If
                        Next
                    End If

                End If
            End If
        Next
        ' With any unmapped entry, no file is written and False is returned; outError is left
        ' unset in this case.
        If StaffNodes.Count > 0 Then

            Dim msg As String = "Some staff members are yet to be mapped. Return to the previous screen and click Configure Mapping..."
            For Each S In StaffNodes
                ' Each entry already ends with a line break, and message 12150 is appended after
                ' it.
                msg &= S & StrTable.GetMessageText(12150)
            Next

            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, msg, MsgBoxStyle.OkOnly, Nothing)
            Success2 = False
        Else

            ' OutPutCSV runs outside the Try, so its exceptions, such as a duplicate sort key,
            ' reach the caller.
            Dim Output = OutCSV.OutPutCSV

            Try

                ' write to file using first site name
                Dim SaveFileName As String = SaveFileSiteName & " " & useSubmit.TimeSheetStartDate.ToString("yyyy MMM dd")
                ' The file name is the company-file name, a space and the start date as year,
                ' abbreviated month and day; the month text follows the current culture. Every
                ' occurrence of message 4832 is then replaced with message 25222.
                SaveFileName = SaveFileName.Replace(StrTable.GetMessageText(4832), StrTable.GetMessageText(25222))
                Dim FullPath As String = Path & "\" & SaveFileName & ".csv"
                ' ASCII encoding turns any non-ASCII character, such as an accented name, into
                ' "?".
                My.Computer.FileSystem.WriteAllText(FullPath, Output, False, System.Text.Encoding.ASCII)

                ' The same text is written again under a fixed name. Each call overwrites that
                ' file, so it holds whichever store was exported last.
                FullPath = Path & "\FULL PRODUCTION ROSTER.csv"
                My.Computer.FileSystem.WriteAllText(FullPath, Output, False, System.Text.Encoding.ASCII)

            Catch ex As Exception
                ' On failure the user sees the message and outError gets the same text. If the
                ' first file was written before the error, it stays on disk.
                MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, "Error saving data: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                outError = "Error saving data: " & ex.Message
                Return False
            End Try

            Success2 = True


        End If

        Return Success2

    End Function

    ''' <summary>
    ''' This builds the text directly instead of through cDalnovioPayPackv85, and returns True
    ''' whether or not the file was saved. It writes only the dated file, not the fixed-name copy.
    ''' </summary>
    Public Function Finish_Current_Store_Old(SiteName As String, FullSiteName As String, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, ByRef outError As String) As Boolean
        ' Records are joined with message 4824 as a separator, so no separator comes before the
        ' first record.
        Dim Output As String = ""

        Dim BaseHourlyName As String = Nothing
        Dim i As Integer = GarviDex.Sites.IndexOf(SiteName)
        If i = -1 Then i = 0
        Dim SeparatePayToWageRateIfAvailable = GarviDex.Sites(i).SeparatePayrollForMainSite
        If GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then
            BaseHourlyName = GarviDex.Sites(i).PayGroupBatch
        End If
        i = Mappings.IndexOfCompanyFile(SiteName)
        If i <> -1 Then
            SaveFileSiteName = Mappings.CompanyFiles(i).CompanyFile
        End If

        ' Go through each row (staff member)
        Dim categoryUse = UseCustomisedAwardFromTimesheetOrServer(useSubmit, CustomisedAwardBatches.Items(BaseHourlyName).CustomisedAward)
        ' Unlike Finish_Current_Store, the batch name is passed to the award lookup unchanged,
        ' even when it is Nothing.
        For Row = 0 To useSubmit.Rows.Count - 1
            Dim HaveRecord = False
            Dim StaffCodeRowFound = useSubmit.Staff.IndexOf(useSubmit.Rows(Row).StaffCode, True)

            If StaffCodeRowFound <> -1 Then

                If Not useSubmit.Staff(StaffCodeRowFound).DoNotShowOnTimesheet Then

                    Dim Group = GetPayGroup(useSubmit.Staff, useSubmit.Rows(Row).StaffCode, useSubmit.PayGroups)

                    If Not Group Is Nothing Then

                        ' Go through each column (work type)
                        For Col = 0 To useSubmit.Columns.Count - 1
                            Dim payColumn = useSubmit.Columns(Col)

                            If payColumn.ShowOnTimesheet AndAlso Not payColumn.DoNotFeedToPayroll Then
                                Dim Mins = CInt(useSubmit.Rows(Row).GetSplitColumnMinutes(Col) + useSubmit.Rows(Row).Adjustments(Col) * 60)

                                If Mins <> 0 Then
                                    Dim IsAllowance = False
                                    Dim MyobIndex = IndexOfMapping(BaseHourlyName, Mappings.Mappings, Group.Name, payColumn.Name, GarviDex)
                                    Dim AccCode = ""
                                    If MyobIndex <> -1 Then AccCode = Mappings.Mappings(MyobIndex).MYOBPayCategory

                                    ' Here the staff header is written only once a column has
                                    ' nonzero minutes, so staff with no time get no header.
                                    If Not HaveRecord Then
                                        If Output <> "" Then Output &= StrTable.GetMessageText(4824)
                                        Output &= StrTable.GetMessageText(162898) & useSubmit.Staff(StaffCodeRowFound).Surname & StrTable.GetMessageText(21468) & useSubmit.Staff(StaffCodeRowFound).FirstName
                                        HaveRecord = True
                                    End If

                                    ' An allowance is recognised by message 67422 appearing
                                    ' anywhere in the mapped code, not by a "~" prefix.
                                    If AccCode.Contains(StrTable.GetMessageText(67422)) Then IsAllowance = True

                                    Dim Mult As Single = AwardUtilsv2_0.modAPIAwardv2_0.GetMultiplier(useSubmit.Columns(Col), categoryUse)

                                    ' Allowance lines carry the multiplier, code and hours. Leave
                                    ' columns emit one record per day, and other columns emit the
                                    ' multiplier and hours without the mapped code.
                                    If IsAllowance Then
                                        If Output <> "" Then Output &= StrTable.GetMessageText(4824)
                                        Output &= StrTable.GetMessageText(162906) & CStr(Mult) & StrTable.GetMessageText(21468) & AccCode & StrTable.GetMessageText(134476) & Format(Mins / 60, StrTable.GetMessageText(134282))
                                    ElseIf payColumn.isLeave Then
                                        Dim LeaveRecord = WriteLeaveRecord(useSubmit.TimeSheetStartDate, useSubmit.Rows(Row), Col)
                                        If LeaveRecord <> "" Then
                                            If Output <> "" Then Output &= StrTable.GetMessageText(4824)
                                            Output &= LeaveRecord
                                        End If
                                    Else
                                        If Output <> "" Then Output &= StrTable.GetMessageText(4824)
                                        Output &= StrTable.GetMessageText(162906) & CStr(Mult) & StrTable.GetMessageText(134360) & Format(Mins / 60, StrTable.GetMessageText(134282))
                                    End If
                                End If
                            End If
                        Next
                    End If

                End If
            End If
        Next

        ' The file uses the company-file name and start date with no character replacement, and no
        ' fixed-name copy is made.
        Try

            ' write to file using first site name
            My.Computer.FileSystem.WriteAllText(Path & "\" & SaveFileSiteName & " " & useSubmit.TimeSheetStartDate.ToString("yyyy MMM dd") & ".csv", Output, False, System.Text.Encoding.ASCII)

        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, "Error saving data: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Add leave to payroll feed
    ''' </summary>
    Private Sub AddLeaveDataToPayPack(ByRef OutCSV As cDalnovioPayPackv85, ByVal BridaToStaffCode As String, ByVal TimeSheetStartDate As Date, ByVal rowTimePeriod As clSubmitted.clRow, ByVal Col As Integer, ByVal LeaveType As String, ByVal LeaveDescription As String)
        ' Holds the date of the day being written; it is recomputed for each day that has leave.
        Dim StartDateToday As Date

        ' A timesheet spans 14 days, so the row's Days must hold at least 14 entries.
        For Dy = 0 To 13
            ' The adjustment (in hours) is added to day 0 only. For example, 0 minutes on day 0
            ' with an adjustment of 2 gives 120 minutes, which becomes a 2-hour leave line dated
            ' at the timesheet start.
            Dim Mins As Double = rowTimePeriod.Days(Dy).GetSplitColumnMinutes(Col) + If(Dy = 0, rowTimePeriod.Adjustments(Col) * 60, 0)
            Dim Hrs = (Mins) / 60

            ' Only zero days are skipped; negative minutes still produce a line.
            If Mins = 0 Then Continue For 'Possible that the balance of the leave is pending... so don't automatically exit.
            StartDateToday = TimeSheetStartDate.AddDays(Dy)

            ' One leave line per day with time, dated at the start date plus the day offset.
            OutCSV.AddLeaveRecord(BridaToStaffCode, LeaveType, CSng(Hrs), StartDateToday, LeaveDescription)
        Next
    End Sub

    ''' <summary>
    ''' Write Leave record if any
    ''' </summary>
    Private Function WriteLeaveRecord(ByVal TimeSheetStartDate As Date, ByVal rowTimePeriod As clSubmitted.clRow, ByVal Col As Integer) As String
        ' Special check for days... and leave
        Dim Output As String = ""
        ' Same 14-day walk, but only positive minutes make a record. An empty result tells the
        ' caller there is nothing to add.
        For Dy = 0 To 13
            Dim Mins As Double = 0
            Mins = rowTimePeriod.Days(Dy).GetSplitColumnMinutes(Col) + If(Dy = 0, rowTimePeriod.Adjustments(Col) * 60, 0)
            If Mins > 0 Then
                If Output <> "" Then Output &= StrTable.GetMessageText(4824)
                ' Each record holds the hours formatted with message 134282 and the date formatted
                ' with message 131112.
                Output &= StrTable.GetMessageText(162918) & Format(Mins / 60, StrTable.GetMessageText(134282)) & StrTable.GetMessageText(21468) & TimeSheetStartDate.AddDays(Dy).ToString(StrTable.GetMessageText(131112))
            End If
        Next

        Return Output
    End Function

    ''' <summary>
    ''' Find the mapping for a batch, pay group and column
    ''' </summary>
    Private Function IndexOfMapping(ByVal BatchName As String, ByVal MappingList As List(Of clGlobalSettings.MyobSettings.clMapping), ByVal PayGroup As String, ByVal ColumnName As String, ByVal Settings As clGarviDexSettings) As Integer
        ' The batch to match is "" unless both batch flags are on. VB string equality treats
        ' Nothing as equal to "", so a Nothing batch name also matches mappings with an empty
        ' Batch.
        Dim UseBatch As String = ""
        For Idx = 0 To MappingList.Count - 1
            If GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then
                UseBatch = BatchName
            End If
            ' All three keys must match, and the first matching mapping wins.
            If MappingList(Idx).Batch = UseBatch AndAlso MappingList(Idx).PayGroup = PayGroup AndAlso MappingList(Idx).ColumnName = ColumnName Then
                Return Idx
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Initialise
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        ' Stores the form and folder used later by Finish_Current_Store; the incoming path is not
        ' changed.
        ParentForm = Form
        Path = inoutPreviousPath
        Return True
    End Function

    ''' <summary>
    ''' Read Base Hour Name
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        ' This exporter reads nothing from a back end, so the reads report success and leave their
        ' out arguments as they are.
        Return True
    End Function

    ''' <summary>
    ''' Read current timesheets
    ''' </summary>
    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    ''' <summary>
    ''' Read Jobs
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    ''' <summary>
    ''' Read Salary Wage Items
    ''' </summary>
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    ''' <summary>
    ''' Read Staff Details
    ''' </summary>
    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Rollback the transaction and finish the current store
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ''' <summary>
    ''' Start next store
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' Nothing to prepare per store; per-store work happens in Finish_Current_Store.
        Return True
    End Function

    ''' <summary>
    ''' Write staff record
    ''' </summary>
    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, ByVal SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Write timesheet - nothing to write yet... don't save...
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        ' Lines are not written per timesheet entry; all lines are built from the submission in
        ' Finish_Current_Store.
        Return True
    End Function

    ''' <summary>
    ''' Department code title
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        ' Departments cannot be mapped to codes for this exporter.
        outAllowMappingDepartmentsToCodes = False
        Return "Department Code"
    End Function

    ''' <summary>
    ''' Allow refresh timesheet column code list?
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Timesheet column title for configure mapping
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        ' Column mapping may vary by staff member and accepts free-typed codes, which
        ' Finish_Current_Store splits on "~".
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "item types"

        Return "Payroll Code"
    End Function

    ''' <summary>
    ''' Get centralised payroll button text
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim UseDesc As String
        ' Chooses between two string-table texts depending on whether only part of the period is
        ' exported.
        If ForPartPeriod = True Then
            UseDesc = StrTable.GetMessageText(134906)
        Else
            UseDesc = StrTable.GetMessageText(134968)
        End If
        Return UseDesc
    End Function

    ''' <summary>
    ''' Description of output type
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "CSV"
    End Function

    ''' <summary>
    ''' Show db settings button
    ''' </summary>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function


    ''' <summary>
    ''' Refresh timesheet column names
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        ' No code list is fetched; both lists are left unchanged.
        Return True
    End Function

    ''' <summary>
    ''' Get description for accruals
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        ' An empty title, with the free-text flag left as passed; accrual refresh is also disabled
        ' below.
        Return ""
    End Function

    ''' <summary>
    ''' Allow refresh accrual list
    ''' </summary>
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    ''' <summary>
    ''' Get list of accruals
    ''' </summary>
    Public Function RefreshAccrualsList(Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True
    End Function
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        ' False leaves progress reporting to the caller.
        Return False
    End Function

    ''' <summary>
    ''' Collects CSV lines per staff member and renders them in one pass. The Add methods need
    ''' AddEmployeeRecord to have run first for the same staff code.
    ''' </summary>
    Public Class cDalnovioPayPackv85
        ''' <summary>
        ''' Keyed by staff code. Each list begins with the employee line that AddEmployeeRecord
        ''' creates, and OutPutCSV relies on that order.
        ''' </summary>
        Public EmpLines As New SortedDictionary(Of String, List(Of cDalnovioPayPackv85Line))

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Nothing or empty becomes the bare text null; any other value is wrapped in double
        ''' quotes, so Smith becomes "Smith" with the quotes.
        ''' </summary>
        Private Function QuoteValue(ByVal Value As String) As String
            If (String.IsNullOrEmpty(Value)) Then
                Return "null"
            End If
            Return String.Concat("""", Value, """")
        End Function

        ''' <summary>
        ''' Renders every line through a format array chosen by its type. An entry equal to message
        ''' 23376 writes the column quoted, one equal to message 12132 writes it unquoted, and any
        ''' other entry is written literally in place of the column. The array length sets how many
        ''' columns appear.
        ''' </summary>
        Public Function OutPutCSV() As String
            Dim LineFormats As New SortedList(Of String, Array)
            With LineFormats
                ' The employee and leave formats have six entries, so only Cols 0 to 5 of those
                ' lines are written; the hour and allowance formats use all eight.
                .Add(StrTable.GetMessageText(30740), New String() {StrTable.GetMessageText(23376), StrTable.GetMessageText(23376), StrTable.GetMessageText(23376), StrTable.GetMessageText(12132), StrTable.GetMessageText(5324), StrTable.GetMessageText(23376)})
                .Add(StrTable.GetMessageText(159142), New String() {StrTable.GetMessageText(23376), StrTable.GetMessageText(23376), StrTable.GetMessageText(12132), StrTable.GetMessageText(12132), StrTable.GetMessageText(23376), StrTable.GetMessageText(5324), StrTable.GetMessageText(12132), StrTable.GetMessageText(23376)})
                .Add(StrTable.GetMessageText(67422), New String() {StrTable.GetMessageText(23376), StrTable.GetMessageText(23376), StrTable.GetMessageText(12132), StrTable.GetMessageText(5324), StrTable.GetMessageText(23376), StrTable.GetMessageText(5324), StrTable.GetMessageText(12132), StrTable.GetMessageText(23376)})
                .Add(StrTable.GetMessageText(32030), New String() {StrTable.GetMessageText(23376), StrTable.GetMessageText(23376), StrTable.GetMessageText(23376), StrTable.GetMessageText(12132), StrTable.GetMessageText(23376), StrTable.GetMessageText(23376)})
            End With

            ' A second builder holds the same line lists under the sort keys, so the employee
            ' order is by payroll code rather than staff code.
            Dim Sorted As New cDalnovioPayPackv85
            For row0 As Integer = 0 To EmpLines.Count - 1
                Dim key As String = EmpLines.Keys(row0)
                ' The output is re-keyed by payroll code, then first name, then surname, taken
                ' from each staff member's first line, then staff code. That first line is always the employee line
                ' because AddEmployeeRecord creates the list with it. The keys must be unique,
                ' because SortedDictionary.Add throws ArgumentException on a duplicate key.
                Dim SortKey As String = EmpLines(key)(0).Cols(3) & "~" & EmpLines(key)(0).Cols(2) & "~" & EmpLines(key)(0).Cols(1) & "~" & key
                Dim empDetails = EmpLines(key)
                Sorted.EmpLines.Add(SortKey, empDetails)
            Next

            Dim retStr As String = ""
            With Sorted
                For row0 As Integer = 0 To .EmpLines.Count - 1
                    Dim key As String = .EmpLines.Keys(row0)

                    For col0 As Integer = 0 To .EmpLines(key).Count - 1
                        Dim linetype As String = .EmpLines(key)(col0).Cols(0)
                        ' A line whose type has no format entry throws here.
                        Dim LineFormat As Array = LineFormats(linetype)
                        Dim LastCol As Integer = LineFormat.Length - 1

                        For ColIndex As Integer = 0 To LastCol
                            Dim FormatItem As String = CStr(LineFormat(ColIndex))
                            If FormatItem = StrTable.GetMessageText(23376) Then
                                retStr = String.Concat(retStr, Me.QuoteValue(.EmpLines(key)(col0).Cols(ColIndex)))
                            ElseIf FormatItem = StrTable.GetMessageText(12132) Then
                                retStr &= .EmpLines(key)(col0).Cols(ColIndex)
                            Else
                                retStr &= FormatItem
                            End If
                            ' Columns are separated with message 21468, and each line ends with
                            ' message 4824.
                            If ColIndex < LastCol Then retStr &= StrTable.GetMessageText(21468)
                        Next
                        retStr &= StrTable.GetMessageText(4824)
                    Next
                Next
            End With
            Return retStr
        End Function

        Public Function AddLeaveRecord(ByVal BridaToStaffCode As String, ByVal LeaveType As String, ByVal Hoursleave As Single, ByVal LeaveDate As Date?, ByVal WlLeaveCode As String) As cDalnovioPayPackv85Line
            Dim NewLine As New cDalnovioPayPackv85Line
            ' Leave can only follow AddEmployeeRecord for the same code. A Nothing list is
            ' replaced with an empty one before the exception is thrown.
            If Not EmpLines.ContainsKey(BridaToStaffCode) Then
                Throw New Exception(StrTable.GetMessageText(1027076))
            End If
            If EmpLines(BridaToStaffCode) Is Nothing Then
                EmpLines(BridaToStaffCode) = New List(Of cDalnovioPayPackv85Line)
                Throw New Exception(StrTable.GetMessageText(1027076))
            End If
            NewLine.SetLeaveDetails(LeaveType, Hoursleave, LeaveDate, WlLeaveCode)
            EmpLines(BridaToStaffCode).Add(NewLine)
            Return NewLine
        End Function

        ''' <summary>
        ''' Starts a staff member's list with the employee line. A repeated staff code throws, with
        ''' the code appended to the message.
        ''' </summary>
        Public Function AddEmployeeRecord(ByVal BridaToStaffCode As String, ByVal Firstname As String, ByVal Surname As String, Optional ByVal PayPackPayrollCode As String = "", Optional ByVal PayPackDept As String = "") As cDalnovioPayPackv85Line
            If EmpLines.ContainsKey(BridaToStaffCode) Then
                Throw New Exception(StrTable.GetMessageText(1027164) & BridaToStaffCode)
            End If
            EmpLines.Add(BridaToStaffCode, New List(Of cDalnovioPayPackv85Line))
            Dim NewLine As New cDalnovioPayPackv85Line
            NewLine.SetEmployeeDetails(Firstname, Surname, PayPackPayrollCode, PayPackDept)
            EmpLines(BridaToStaffCode).Add(NewLine)
            Return NewLine
        End Function

        ''' <summary>
        ''' The Factor default here is 0, unlike 1 in SetHourDetails. Finish_Current_Store always
        ''' passes a multiplier, so the default applies only to other callers.
        ''' </summary>
        Public Function AddHourRecord(ByVal BridaToStaffCode As String, ByVal NumberOfWorkedHours As Single, ByVal HourlyRate As Single, ByVal PayPackColumnName As String, Optional ByVal Factor As Single = 0, Optional ByVal Grouping As String = "") As cDalnovioPayPackv85Line
            If Not EmpLines.ContainsKey(BridaToStaffCode) Then
                Throw New Exception(StrTable.GetMessageText(1027076))
            End If
            If EmpLines(BridaToStaffCode) Is Nothing Then
                EmpLines(BridaToStaffCode) = New List(Of cDalnovioPayPackv85Line)
                Throw New Exception(StrTable.GetMessageText(1027076))
            End If
            Dim NewLine As New cDalnovioPayPackv85Line
            NewLine.SetHourDetails(NumberOfWorkedHours, HourlyRate, PayPackColumnName, Factor, Grouping)
            EmpLines(BridaToStaffCode).Add(NewLine)
            Return NewLine
        End Function

        ''' <summary>
        ''' Staff must already be registered, exactly as for hour lines; the unit rate and unit
        ''' count become columns 2 and 6.
        ''' </summary>
        Public Function AddAllowanceRecord(ByVal BridaToStaffCode As String, ByVal NumberOfUnits As Single, ByVal UnitRate As Single, ByVal PayPackAllowanceDescription As String, Optional ByVal Grouping As String = "") As cDalnovioPayPackv85Line
            If Not EmpLines.ContainsKey(BridaToStaffCode) Then
                Throw New Exception(StrTable.GetMessageText(1027076))
            End If
            If EmpLines(BridaToStaffCode) Is Nothing Then
                EmpLines(BridaToStaffCode) = New List(Of cDalnovioPayPackv85Line)
                Throw New Exception(StrTable.GetMessageText(1027076))
            End If
            Dim NewLine As New cDalnovioPayPackv85Line
            NewLine.SetAllowanceDetails(NumberOfUnits, UnitRate, PayPackAllowanceDescription, Grouping)
            EmpLines(BridaToStaffCode).Add(NewLine)
            Return NewLine
        End Function

        ''' <summary>
        ''' Shared settings that apply to every builder in the process. They are read when a line is
        ''' built, not when it is rendered, so they must be set before lines are added.
        ''' </summary>
        Public Class cDispOptions
            Public Shared sendBaseRate As Boolean = False
            Public Shared sendNames As Boolean = True
            ''' <summary>
            ''' Evaluated once, when the class is first used.
            ''' </summary>
            Public Shared defGroupingCode As String = StrTable.GetMessageText(23642)
            Public Shared sendMultiplierAsStringInTimeSheetColumn As Boolean = True
        End Class

        ''' <summary>
        ''' One CSV line. Cols always has eight slots, and Cols(0) holds the line type that selects
        ''' the format.
        ''' </summary>
        Public Class cDalnovioPayPackv85Line
            Public Cols As String()
            ''' <summary>
            ''' Set to 0 in the constructor, and nothing here changes it; allowance lines write it,
            ''' formatted, as column 3.
            ''' </summary>
            Private pVal3 As Single

            ''' <summary>
            ''' Blanks every slot so that the Set methods start from empty strings rather than
            ''' Nothing.
            ''' </summary>
            Private Sub ClearColumns()
                Dim em As Integer
                em = Me.Cols.Length - 1
                For j = 0 To em
                    Me.Cols(j) = ""
                Next
            End Sub

            ''' <summary>
            ''' Names are blanked when sendNames is off. Column 3 (payroll code), column 2 and
            ''' column 1 also form the OutPutCSV sort key, and the department is cut to three
            ''' characters.
            ''' </summary>
            Friend Sub SetEmployeeDetails(ByVal Firstname As String, ByVal Surname As String, Optional ByVal PayrollCode As String = "", Optional ByVal Dept As String = "")
                ClearColumns()
                Dim SurnameOut As String = ""
                Dim FirstnameOut As String = ""
                If cDispOptions.sendNames Then
                    SurnameOut = Surname
                    FirstnameOut = Firstname
                End If
                Me.Cols(0) = StrTable.GetMessageText(30740)
                Me.Cols(1) = SurnameOut
                Me.Cols(2) = FirstnameOut
                Me.Cols(3) = PayrollCode
                Me.Cols(4) = StrTable.GetMessageText(5324)
                Me.Cols(5) = Left(Dept, 3)
            End Sub

            ''' <summary>
            ''' With the default flags, the rate column is blank and column 1 carries the multiplier
            ''' text, so ColumnName is not written. Column 1 is cut to 20 characters. Columns 3 and
            ''' 6 hold the factor and hours formatted with message 17134.
            ''' </summary>
            Friend Sub SetHourDetails(ByVal Hours As Single, ByVal Rate As Single, ByVal ColumnName As String, Optional ByVal Factor As Single = 1, Optional ByVal Grouping As String = "")
                ClearColumns()
                Dim GroupUse As String = Grouping
                If Grouping = "" Then
                    GroupUse = cDispOptions.defGroupingCode
                End If
                Dim RateText As String = ""
                If cDispOptions.sendBaseRate Then
                    RateText = Format(Rate, StrTable.GetMessageText(17134))
                End If
                Dim ColText As String = ColumnName
                If cDispOptions.sendMultiplierAsStringInTimeSheetColumn Then
                    Dim FactorText As String = Factor.ToString()
                    Dim MultText As String = ""
                    ' When the factor text contains message 17374, only the part before the first
                    ' occurrence and the next two characters after it are kept.
                    If FactorText.Contains(StrTable.GetMessageText(17374)) Then
                        Dim strs() As String = Split(FactorText, StrTable.GetMessageText(17374), -1, CompareMethod.Binary)
                        strs(1) = Left(strs(1), 2)
                        strs(1).EndsWith(StrTable.GetMessageText(5324))
                        MultText = strs(0) & StrTable.GetMessageText(17374) & strs(1)
                    Else
                        MultText = FactorText
                    End If
                    ColText = MultText
                End If
                Me.Cols(0) = StrTable.GetMessageText(159142)
                Me.Cols(1) = Left(ColText, 20)
                Me.Cols(2) = RateText
                Me.Cols(3) = Format(Factor, StrTable.GetMessageText(17134))
                Me.Cols(4) = GroupUse
                Me.Cols(5) = ""
                Me.Cols(6) = Format(Hours, StrTable.GetMessageText(17134))
                Me.Cols(7) = ""
            End Sub

            ''' <summary>
            ''' The description is trimmed and cut to 20 characters. An empty grouping falls back to
            ''' the shared default.
            ''' </summary>
            Friend Sub SetAllowanceDetails(ByVal Units As Single, ByVal UnitRate As Single, ByVal Description As String, Optional ByVal Grouping As String = "")
                ClearColumns()
                Dim str As String = Grouping
                If Grouping = "" Then
                    str = cDispOptions.defGroupingCode
                End If
                Me.Cols(0) = StrTable.GetMessageText(67422)
                Me.Cols(1) = Left(Description.Trim(), 20)
                Me.Cols(2) = Format(UnitRate, StrTable.GetMessageText(17134))
                Me.Cols(3) = Format(Me.pVal3, StrTable.GetMessageText(17134))
                Me.Cols(4) = str
                Me.Cols(5) = ""
                Me.Cols(6) = Format(Units, StrTable.GetMessageText(17134))
                Me.Cols(7) = ""
            End Sub

            Friend Sub SetLeaveDetails(ByVal LeaveType As String, ByVal Hours As Single, ByVal LeaveDate As Date?, ByVal LeaveCode As String)
                ClearColumns()
                ' Only the six types accepted by the leave case in Finish_Current_Store are
                ' allowed; any other type throws.
                If Not (New String() {StrTable.GetMessageText(23376), StrTable.GetMessageText(23702), StrTable.GetMessageText(159142), StrTable.GetMessageText(135802), StrTable.GetMessageText(32030), StrTable.GetMessageText(23642)}).ToList().Contains(LeaveType) Then
                    Throw New Exception(StrTable.GetMessageText(1054958))
                End If
                Dim str As String = ""
                ' A missing date leaves only the separator and code in column 4.
                If Not IsNothing(LeaveDate) Then
                    str = Format(LeaveDate, StrTable.GetMessageText(566340))
                End If
                str = str & StrTable.GetMessageText(4832) & LeaveCode
                Me.Cols(0) = StrTable.GetMessageText(32030)
                Me.Cols(1) = LeaveType.Trim().ToUpper()
                ' For the type equal to message 32030, the quantity is a fixed 1 with a fixed unit
                ' text, whatever the hours. Other types carry the hours.
                If (LeaveType = StrTable.GetMessageText(32030)) Then
                    Me.Cols(2) = StrTable.GetMessageText(23586)
                    Me.Cols(3) = Format(1, StrTable.GetMessageText(17134))
                Else
                    Me.Cols(2) = StrTable.GetMessageText(159142)
                    Me.Cols(3) = Format(Hours, StrTable.GetMessageText(17134))
                End If
                Me.Cols(4) = str
                Me.Cols(5) = ""
                Me.Cols(6) = ""
                Me.Cols(7) = ""
            End Sub

            Public ReadOnly Property LineType() As String
                Get
                    Return Cols(0)
                End Get
            End Property

            ''' <summary>
            ''' Allocates the eight slots (indexes 0 to 7); they stay Nothing until a Set method
            ''' clears them.
            ''' </summary>
            Public Sub New()
                Me.Cols = New String(7) {}
                Me.pVal3 = 0
            End Sub

        End Class

    End Class

End Class
End Namespace
