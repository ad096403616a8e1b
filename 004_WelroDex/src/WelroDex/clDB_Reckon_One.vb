' Exports payroll to Reckon One behind PayrollExporter.IAppInfo. It pulls a store's employees and
' its pay, super and leave categories from the service, collects timesheet hours into per-employee
' lists, and sends them as a pay run. Start_Next_Store must run first for each store, because it
' resets the shared lists and connects to the book that GetCompanyFileForMapping picks.
' Write_Timesheet is then called once per timesheet line and merges hours through FindOrCreate and
' clEmpLines.AddMap. Finish_Current_Store builds one pay run from mEmpLines, may merge in the
' leave lines of an existing run for the same period, replaces that run, and then posts leave
' entries one by one. The other members answer interface questions, refresh category lists for
' mapping screens, or push changed hourly rates back through Write_Staff_Record.
Option Explicit On

Imports WelroDex.Reckon_One
Imports WelroDex.Xero

Namespace WelroDex
''' <summary>
''' One instance serves one store at a time. Start_Next_Store replaces every list field, so hours
''' collected for a store are lost if it is called again before Finish_Current_Store.
''' </summary>
Public Class clDB_Reckon_One
    Implements PayrollExporter.IAppInfo
    ''' <summary>
    ''' mBookID is the book chosen by GetCompanyFileForMapping and passed to SetCompanyInfo. mEmail
    ''' and mPassword are filled only by the two refresh methods.
    ''' </summary>
    Dim mBookID As String, mEmail As String, mPassword As String, mCompanyCode As String
    ''' <summary>
    ''' mPeriodEndDate comes from Initialise and mIsWeekly from Start_Next_Store. Together they fix
    ''' the pay run's first and last day in Finish_Current_Store.
    ''' </summary>
    Dim mPeriodEndDate As Date, mIsWeekly As Boolean
    ''' <summary>
    ''' One element per pair of staff code and payroll contact, filled by Write_Timesheet and read
    ''' in Finish_Current_Store.
    ''' </summary>
    Dim mEmpLines As New List(Of clEmpLines)
    ''' <summary>
    ''' Groups the hours of one staff member against one external payroll contact. Map holds one
    ''' entry per distinct pay category name and ID.
    ''' </summary>
    Class clEmpLines
        Public StaffCode As String, StaffName As String, ExternalPayrollCode As String
        ''' <summary>
        ''' Entries are merged rather than appended, so the list keeps one element per category
        ''' however many timesheet lines arrive.
        ''' </summary>
        Public Map As List(Of clEntries)
        ''' <summary>
        ''' One pay category total. Units is the summed hours, the two dates span the days seen,
        ''' PayRate is the rate of the line that created the entry, and IsLeave sends the entry
        ''' through the leave call instead of the pay run body.
        ''' </summary>
        Class clEntries
            Public Units As Single
            Public PayCategoryID As String
            Public PayCategoryName As String
            Public PayType As PayType
            Public IsLeave As Boolean
            Public PayItemFromDate As Date
            Public PayItemToDate As Date
            Public PayRate As Double
        End Class
        Public Sub New()
            Map = New List(Of clEntries)
        End Sub
        ''' <summary>
        ''' Resolves the category name to an ID, then either adds Units to a matching entry or
        ''' appends a new one. It returns True on every path, so callers see no failure even when
        ''' the name matches no category.
        ''' </summary>
        Public Function AddMap(CategoryName As String, PayCats As List(Of modXero.clsPayCat), PayCatsSuper As List(Of modXero.clsPayCat), LeaveCats As List(Of modXero.clsPayCat),
                               Units As Single, PayRate As Double, PayItemDate As Date, ByRef Job As String) As Boolean
            ' CategoryID and CategoryType stay empty when the name is empty or unmatched, which
            ' makes the new entry an Earnings entry with no ID.
            Dim NewM As New clEntries, TestMap As clEntries, CategoryID As String = "", CategoryType As String = ""
            Dim bIsLeave As Boolean = False
            ' Lookups go in a fixed order: pay categories first (the only list that supplies a
            ' type), then super categories, then leave categories. A name present in several lists
            ' takes the ID from the first list that holds it.
            If CategoryName <> "" Then
                For i As Integer = 0 To PayCats.Count - 1
                    If CategoryName = PayCats(i).Name Then
                        CategoryID = PayCats(i).ID
                        CategoryType = PayCats(i).Type
                        Exit For
                    End If
                Next
                ' Super categories set no type here, so their entries fall to Earnings in the
                ' Select Case below.
                If CategoryID = "" Then
                    For i As Integer = 0 To PayCatsSuper.Count - 1
                        If CategoryName = PayCatsSuper(i).Name Then
                            CategoryID = PayCatsSuper(i).ID
                            Exit For
                        End If
                    Next
                End If
                ' Only a match in this last list marks the entry as leave, which
                ' Finish_Current_Store posts separately from the pay run body.
                If CategoryID = "" Then
                    For i As Integer = 0 To LeaveCats.Count - 1
                        If CategoryName = LeaveCats(i).Name Then
                            CategoryID = LeaveCats(i).ID
                            bIsLeave = True
                            Exit For
                        End If
                    Next
                End If
            End If
            ' An entry matches only when both the name and the resolved ID agree. Example: lines
            ' of 4 and 3.5 hours in one category on two days give a single entry of 7.5 units
            ' whose dates span both days; the second line's rate is not used.
            For i As Integer = 0 To Map.Count - 1
                TestMap = Map.Item(i)

                If TestMap.PayCategoryName = CategoryName Then
                    If TestMap.PayCategoryID = CategoryID Then
                        If TestMap.PayItemFromDate > PayItemDate Then TestMap.PayItemFromDate = PayItemDate
                        If TestMap.PayItemToDate < PayItemDate Then TestMap.PayItemToDate = PayItemDate
                        TestMap.Units += Units
                        Return True
                    End If
                End If
            Next
            NewM.PayCategoryName = CategoryName
            NewM.PayCategoryID = CategoryID
            ' The type strings come from the Type field of the pay category. Any other string,
            ' including an empty one, maps to Earnings.
            Select Case CategoryType
                Case "EARNINGSTYPEALLOWANCE"
                    NewM.PayType = PayType.Allowance
                Case "EARNINGSTYPEDEDUCTION"
                    NewM.PayType = PayType.Deduction
                Case "EARNINGSTYPEREIMBURSEMENT"
                    NewM.PayType = PayType.Reimbursement
                Case Else
                    NewM.PayType = PayType.Earnings
            End Select
            NewM.PayItemFromDate = PayItemDate
            NewM.PayItemToDate = PayItemDate
            NewM.IsLeave = bIsLeave
            NewM.PayRate = PayRate
            NewM.Units = Units
            Map.Add(NewM)

            Return True
        End Function
        ''' <summary>
        ''' Decides which list of the pay run body an entry goes to. Finish_Current_Store has no
        ''' separate case for Reimbursement, so it is handled like Earnings.
        ''' </summary>
        Public Enum PayType As Integer
            Earnings = 0
            Allowance = 1
            Deduction = 2
            Reimbursement = 3
        End Enum
    End Class
    ''' <summary>
    ''' Owner window from Initialise, passed to every service call and message box.
    ''' </summary>
    Private mForm As Form
    ''' <summary>
    ''' Progress callback set by UpdateProgressInternally and invoked with a site name and a
    ''' percentage. It must be set before Read_Staff_Details or Finish_Current_Store run.
    ''' </summary>
    Private mChangeProgress As PayrollExporter.delChangeProgress
    ''' <summary>
    ''' Employees of the current book, loaded by Start_Next_Store. They match timesheet staff by
    ''' name and supply current pay rates.
    ''' </summary>
    Private mEmployees As List(Of modReckon_One.Employees)
    ''' <summary>
    ''' The three category lists are reloaded for each store and searched in this order by AddMap
    ''' and Read_Staff_Details.
    ''' </summary>
    Private mPayCats As New List(Of modXero.clsPayCat)
    Private mPayCatsSuper As New List(Of modXero.clsPayCat)
    Private mLeaveCats As New List(Of modXero.clsPayCat)

    ''' <summary>
    ''' Returns the index in mEmpLines for the pair of staff code and external payroll code,
    ''' appending a new clEmpLines when no pair matches. The name is stored only on the first call,
    ''' so a later, different name for the same pair is ignored.
    ''' </summary>
    Public Function FindOrCreate(StaffCode As String, StaffName As String, ExternalPayrollCode As String) As Integer
        For i As Integer = 0 To mEmpLines.Count - 1
            If mEmpLines.Item(i).StaffCode = StaffCode Then
                If mEmpLines.Item(i).ExternalPayrollCode = ExternalPayrollCode Then
                    Return i
                End If
            End If
        Next
        Dim NewLine As New clEmpLines
        NewLine.StaffCode = StaffCode
        NewLine.StaffName = StaffName
        NewLine.ExternalPayrollCode = ExternalPayrollCode
        mEmpLines.Add(NewLine)
        ' The new element is last, so Count - 1 is its index.
        Return mEmpLines.Count - 1
    End Function
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Reckon One"
        End Get
    End Property
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return True 'for Reckon One ONLY
    End Function
    ''' <summary>
    ''' Only the owner form and the period end date are kept; the mappings and previous path are not
    ''' read.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        mForm = Form
        mPeriodEndDate = PeriodEndDate
        Return True
    End Function

    ''' <summary>
    ''' Begin, commit and rollback do no work; each store's data is sent in one go by
    ''' Finish_Current_Store.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Adds one timesheet line to the current store. The staff member is matched to a service
    ''' employee by first name and surname, and the hours are merged under PayrollCategory. Of the
    ''' many parameters only the staff entity, category, date, hours and rate are read, and
    ''' Start_Next_Store must have loaded mEmployees first.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings,
                                    StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String,
                                    PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String,
                                    PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim Response As Boolean

        Dim StaffCode As String = "", index As Integer
        ' The first employee whose first name and surname both equal those of the staff entry
        ' wins, so two employees with the same name both map to the first one.
        For i As Integer = 0 To mEmployees.Count - 1
            If mEmployees.Item(i).EmployeeInfo.FirstNameBranchName = StaffEnt.FirstName Then
                If mEmployees.Item(i).EmployeeInfo.SurnameBusinessName = StaffEnt.Surname Then
                    StaffCode = mEmployees.Item(i).EmployeeInfo.ContactId

                    Exit For
                End If
            End If
        Next
        ' With no match the line is refused with a message naming the staff member, and the caller
        ' receives False.
        If StaffCode = "" Then
            outError = "Unable to find H.R. Staff record for staff member " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, False, False, True, False, False, False, False)
            Return False
        End If
        ' The employee's ContactId becomes the external payroll code. It later serves as the
        ' EmployeeId in the pay run and as the key for rate lookups.
        index = FindOrCreate(StaffEnt.Code, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, False, False, True, False, False, False, False), StaffCode)

        Response = mEmpLines(index).AddMap(PayrollCategory, mPayCats, mPayCatsSuper, mLeaveCats, Hours, Rate, TimesheetDate, Job1)
        Return Response
    End Function

    ''' <summary>
    ''' Stores the callback and the site name. Read_Staff_Details reports progress under this stored
    ''' name, while Finish_Current_Store uses its own parameter.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        mFullSiteName = FullSiteName
        mChangeProgress = ChangeProgress
        Return True
    End Function

    ''' <summary>
    ''' Sends the collected hours as one pay run when Success is True; when it is False, nothing is
    ''' sent and True is returned. The order matters: look for an existing run, ask the user, build
    ''' the body from non-leave entries, merge old leave lines if the run is kept, delete the old
    ''' run, create the new one, and only then post leave entries to the new run's ID.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat,
                                          Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments,
                                          Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance),
                                          ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        If Success Then
            ' The period is seven days inclusive when weekly and fourteen otherwise. Subtracting 6
            ' or 13 from the end date gives the first day, and the end date set below adds the
            ' same count back.
            Dim PayPeriodDate As Date = mPeriodEndDate.AddDays(If(mIsWeekly, -6, -13))
            Dim PayRunFind As New modReckon_One.PayRun
            Dim ExistingPayRun As Boolean = False, DeletePayRun As Boolean = False
            If modReckon_One.GetPayRuns(mForm, PayPeriodDate, PayRunFind, ExistingPayRun, outError) Then
                If ExistingPayRun Then
                    ' Yes and No both continue. Cancel returns False without setting outError, so
                    ' the caller gets a failure with no message.
                    Select Case MessageBox.modMessageBox.Show(mForm, "This pay period already exists in Reckon One - if you continue this data will be overwritten." & vbNewLine & vbNewLine & "Would you like to delete the current pay run and write over this data?", My.Application.Info.AssemblyName, MessageBoxButtons.YesNoCancel)
                        Case Windows.Forms.DialogResult.Yes
                            DeletePayRun = True
                        Case Windows.Forms.DialogResult.No
                            DeletePayRun = False
                        Case Else
                            Return False
                    End Select
                End If
            ElseIf outError <> "" Then
                ' GetPayRuns also returns False, with no message, when no pay run matches the
                ' period; only a failed request stops here.
                Return False
            End If
            Dim PayRunId As String = ""
            ' Any exception while reading the ID leaves PayRunId empty. The ID is used only for
            ' the delete further down.
            Try
                PayRunId = PayRunFind.PayRunId
            Catch
            End Try
            Dim CreatePayRun As New modReckon_One.ReckonTimesheets
            ' The run's name carries the first day in day/month/year form, while the three dates
            ' sent to the service use year-month-day. The pay date is this machine's current date.
            CreatePayRun.PayRunName = "Roster Payroll " & PayPeriodDate.ToString("dd/MM/yyyy")
            CreatePayRun.PayStartDate = PayPeriodDate.ToString("yyyy-MM-dd")
            CreatePayRun.PayEndDate = PayPeriodDate.AddDays(If(mIsWeekly, 6, 13)).ToString("yyyy-MM-dd")
            CreatePayRun.PayDate = Now.Date.ToString("yyyy-MM-dd")
            ' Builds one employee block per clEmpLines, even when none of its entries become
            ' lines, for example when all of them are leave.
            For i As Integer = 0 To mEmpLines.Count - 1
                ' Progress counts employees: with three lines it reports 33, 67 and 100.
                mChangeProgress.Invoke(FullSiteName, CInt((i + 1) / mEmpLines.Count * 100))
                Dim AddEmployee As New modReckon_One.CustomEmployeeData
                AddEmployee.EmployeeId = mEmpLines(i).ExternalPayrollCode
                For j As Integer = 0 To mEmpLines(i).Map.Count - 1
                    ' Leave entries are skipped here and sent once the pay run exists.
                    If Not mEmpLines(i).Map(j).IsLeave Then

                        Dim PayRate As Double = mEmpLines(i).Map(j).PayRate

                        ' With DoNotUpdateHourlyRates set, the rate comes from the employee's own
                        ' pay setup earnings line with the same category ID. If the employee, the
                        ' pay setup or the line is missing, the timesheet rate stays. The search
                        ' uses the earnings list for allowances and deductions too.
                        If Mappings.DoNotUpdateHourlyRates Then
                            For k As Integer = 0 To mEmployees.Count - 1
                                If mEmployees(k).EmployeeInfo.ContactId = mEmpLines(i).ExternalPayrollCode Then
                                    If mEmployees(k).EmployeeInfo.EmployeeData.PaySetup Is Nothing OrElse mEmployees(k).EmployeeInfo.EmployeeData.PaySetup.Earnings Is Nothing Then Exit For
                                    For l As Integer = 0 To mEmployees(k).EmployeeInfo.EmployeeData.PaySetup.Earnings.Count - 1
                                        If mEmployees(k).EmployeeInfo.EmployeeData.PaySetup.Earnings(l).PayItemsEarningsId = mEmpLines(i).Map(j).PayCategoryID Then
                                            PayRate = mEmployees(k).EmployeeInfo.EmployeeData.PaySetup.Earnings(l).Rate
                                            Exit For
                                        End If
                                    Next
                                    Exit For
                                End If
                            Next
                        End If

                        ' Allowance and deduction entries are added whatever their ID. Earnings,
                        ' super and reimbursement entries are dropped when they have no category
                        ' ID, which covers names that matched no list.
                        Select Case mEmpLines(i).Map(j).PayType
                            Case Is = clDB_Reckon_One.clEmpLines.PayType.Allowance
                                Dim Add As New modReckon_One.AllowanceDetails
                                Add.PayItemAllowanceId = mEmpLines(i).Map(j).PayCategoryID
                                ' Quantities are sent as text made from the Single units, so 7.5
                                ' hours becomes "7.5" in the current culture's number format.
                                Add.Qty = mEmpLines(i).Map(j).Units.ToString
                                Add.Rate = PayRate
                                Add.CustomerId = ""
                                AddEmployee.PayDetailAllowances.Add(Add)
                            Case Is = clDB_Reckon_One.clEmpLines.PayType.Deduction
                                Dim Add As New modReckon_One.DeductionDetails
                                Add.PayeeId = ""
                                Add.PayItemDeductionId = mEmpLines(i).Map(j).PayCategoryID
                                Add.Qty = mEmpLines(i).Map(j).Units.ToString
                                Add.Rate = PayRate
                                AddEmployee.PayDetailDeductions.Add(Add)
                            Case Else
                                If mEmpLines(i).Map(j).PayCategoryID <> "" Then
                                    Dim Add As New modReckon_One.EarningsDetails
                                    Add.PayItemEarningId = mEmpLines(i).Map(j).PayCategoryID
                                    Add.Qty = mEmpLines(i).Map(j).Units.ToString
                                    Add.Rate = PayRate
                                    Add.CustomerId = ""
                                    AddEmployee.PayDetailEarnings.Add(Add)
                                End If
                        End Select
                    End If
                Next
                CreatePayRun.CustomEmployeeData.Add(AddEmployee)
            Next
            'track missing pay lines/rooms (staff has no category but pay run does)
            If ExistingPayRun AndAlso Not DeletePayRun Then
                ' Runs only when the user kept the existing run. Each leave earnings line of the
                ' old run is folded into the new body: if its pay item matches an earnings line of
                ' the same employee, its quantity is added to that line; otherwise it is appended.
                ' Employees absent from the new body get a block of their own holding only those
                ' lines.
                For i As Integer = 0 To PayRunFind.EmployeeData.Count - 1
                    Dim Added As Boolean = False
                    For j As Integer = 0 To CreatePayRun.CustomEmployeeData.Count - 1
                        If PayRunFind.EmployeeData.Item(i).EmployeeId = CreatePayRun.CustomEmployeeData.Item(j).EmployeeId Then
                            For k As Integer = 0 To PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Count - 1
                                Dim Updated As Boolean = False
                                For l As Integer = 0 To CreatePayRun.CustomEmployeeData.Item(j).PayDetailEarnings.Count() - 1
                                    If PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Item(k).PayItemId = CreatePayRun.CustomEmployeeData.Item(j).PayDetailEarnings.Item(l).PayItemEarningId Then
                                        CreatePayRun.CustomEmployeeData.Item(j).PayDetailEarnings.Item(l).Qty += PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Item(k).Quantity
                                        Updated = True
                                        Exit For
                                    End If
                                Next
                                ' Unmatched leave lines keep their old quantity and rate and are
                                ' added without a customer ID.
                                If Not Updated Then
                                    Dim AddEarning As New modReckon_One.EarningsDetails
                                    AddEarning.PayItemEarningId = PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Item(k).PayItemId
                                    AddEarning.Qty = PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Item(k).Quantity.ToString
                                    AddEarning.Rate = PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Item(k).Rate
                                    CreatePayRun.CustomEmployeeData.Item(j).PayDetailEarnings.Add(AddEarning)
                                End If
                            Next
                            Added = True
                            Exit For
                        End If
                    Next
                    ' Keeps employees who have leave in the old run but no timesheet hours in this
                    ' export.
                    If Not Added Then
                        Dim AddEmployee As New modReckon_One.CustomEmployeeData
                        AddEmployee.EmployeeId = PayRunFind.EmployeeData.Item(i).EmployeeId
                        For j As Integer = 0 To PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Count - 1
                            Dim AddEarning As New modReckon_One.EarningsDetails
                            AddEarning.PayItemEarningId = PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Item(j).PayItemId
                            AddEarning.Qty = PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Item(j).Quantity.ToString
                            AddEarning.Rate = PayRunFind.EmployeeData.Item(i).PayDetailEarningsLeave.Item(j).Rate
                            AddEmployee.PayDetailEarnings.Add(AddEarning)
                        Next
                        CreatePayRun.CustomEmployeeData.Add(AddEmployee)
                    End If
                Next
            End If
            ' An empty result from the serialiser ends the method with True and nothing sent.
            Dim Seralise As String = JSONUtils.JSON_Serialise(CreatePayRun)
            If Seralise <> "" Then
                ' Whenever a run for the period exists, it is deleted before the new one is
                ' created, whichever of Yes or No was chosen. No only decides whether its leave
                ' lines were carried into the body above. A failed delete or create returns False
                ' with outError from that call.
                If ExistingPayRun AndAlso Not modReckon_One.DeletePayRun(mForm, PayRunId, outError) Then Return False
                Dim ReturnPayRunId As String = ""
                ' ReturnPayRunId receives the new run's ID, which the leave posts below need.
                If Not modReckon_One.CreatePayRun(mForm, Seralise, ReturnPayRunId, outError) Then Return False
                ' A second pass over the same employees, again reporting progress up to 100, now
                ' sending only leave entries.
                For i As Integer = 0 To mEmpLines.Count - 1
                    mChangeProgress.Invoke(FullSiteName, CInt((i + 1) / mEmpLines.Count * 100))

                    For j = 0 To mEmpLines.Item(i).Map.Count - 1
                        If mEmpLines.Item(i).Map.Item(j).IsLeave Then
                            Dim PayCategory As New modReckon_One.TimesheetLeaveDetail
                            Dim PayRate As Double = mEmpLines.Item(i).Map.Item(j).PayRate

                            ' The same rate override as for earnings above, matching the leave
                            ' category ID against the employee's pay setup earnings.
                            If Mappings.DoNotUpdateHourlyRates Then
                                For k As Integer = 0 To mEmployees.Count - 1
                                    If mEmployees.Item(k).EmployeeInfo.ContactId = mEmpLines.Item(i).ExternalPayrollCode Then
                                        If mEmployees.Item(k).EmployeeInfo.EmployeeData.PaySetup Is Nothing OrElse mEmployees.Item(k).EmployeeInfo.EmployeeData.PaySetup.Earnings Is Nothing Then Exit For
                                        For l As Integer = 0 To mEmployees.Item(k).EmployeeInfo.EmployeeData.PaySetup.Earnings.Count - 1
                                            If mEmployees.Item(k).EmployeeInfo.EmployeeData.PaySetup.Earnings.Item(l).PayItemsEarningsId = mEmpLines.Item(i).Map.Item(j).PayCategoryID Then
                                                PayRate = mEmployees.Item(k).EmployeeInfo.EmployeeData.PaySetup.Earnings.Item(l).Rate
                                                Exit For
                                            End If
                                        Next
                                        Exit For
                                    End If
                                Next
                            End If

                            PayCategory.BaseRate = PayRate
                            ' Leave is sent as time taken, not cashed out, with no loading and no
                            ' customer or project.
                            PayCategory.IsCashout = False
                            PayCategory.LoadingRate = 0
                            PayCategory.Qty = mEmpLines.Item(i).Map.Item(j).Units.ToString
                            PayCategory.PayItemId = mEmpLines.Item(i).Map.Item(j).PayCategoryID
                            PayCategory.CustomerId = ""
                            PayCategory.ProjectId = ""
                            Dim Serialise As String = JSONUtils.JSON_Serialise(PayCategory)
                            ' Quotes are stripped from the returned ID before use. Each entry is
                            ' posted separately. The first failure returns False, and the pay run
                            ' already created keeps the leave posted so far.
                            If Not modReckon_One.AddLeaveToExistingPayrun(mForm, ReturnPayRunId.Replace("""", ""), mEmpLines.Item(i).ExternalPayrollCode, Serialise, outError) Then Return False
                        End If
                    Next
                Next
            End If
        End If

        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Resets all per-store lists, then connects and loads data in a fixed order: book ID, login
    ''' with the mapped email and password, employees, then pay, super and leave categories. Any
    ''' failing step returns False. The book lookup shows its own message and leaves outError
    ''' untouched, while the later steps report through outError.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String,
                                     UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        mIsWeekly = IsWeekly
        mEmpLines = New List(Of clEmpLines)
        mEmployees = New List(Of modReckon_One.Employees)
        mPayCats = New List(Of modXero.clsPayCat)
        mPayCatsSuper = New List(Of modXero.clsPayCat)
        mLeaveCats = New List(Of modXero.clsPayCat)
        ' No form is passed, so the lookup's message boxes have no owner window.
        If Not GetCompanyFileForMapping(Nothing, Mappings, SiteName, mBookID) Then Return False
        ' SetCompanyInfo signals failure by returning a non-empty message rather than False.
        outError = modReckon_One.SetCompanyInfo(mForm, _comodMain.GetMyMYOBEmailForPayrollSystem(Mappings), _comodMain.GetMyMYOBPasswordForPayrollSystem(Mappings), mBookID, Mappings.UseManualXeroAuth)
        If outError <> "" Then Return False
        If Not modReckon_One.GetEmployees(mForm, mEmployees, outError) Then Return False
        If Not modReckon_One.GetPayCats(mForm, mPayCats, outError) Then Return False
        If Not modReckon_One.GetPayCatsWithSuper(mForm, mPayCatsSuper, outError) Then Return False
        If Not modReckon_One.GetLeaveCats(mForm, mLeaveCats, outError) Then Return False
        Return True
    End Function

    Public Function Read_Base_Hourly_Name( ByRef outResult As String,ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo,
        ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True 'not relevant
    End Function

    ''' <summary>
    ''' Lists each department's job, using the parallel job name when RunningParallel is set, and
    ''' appends an empty string as a last choice for no job.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        outResult = New List(Of String)
        For i As Integer = 0 To _comodFiles.GarviDex.Departments.Count - 1
            outResult.Add(If(RunningParallel, _comodFiles.GarviDex.Departments.Item(i).ParallelMYOBJob, _comodFiles.GarviDex.Departments.Item(i).MYOBJob))
        Next
        outResult.Add("")
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    ''' <summary>
    ''' Produces one clDBEmpInfo entry per earnings line of each employee, so an employee with three
    ''' earnings lines appears three times, each with that line's category name and rate. Employees
    ''' with no info or no pay setup add nothing.
    ''' </summary>
    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        outResult = New clDBEmpInfo
        For i As Integer = 0 To mEmployees.Count - 1
            ' Reports progress under mFullSiteName, so UpdateProgressInternally must run before
            ' this method.
            mChangeProgress.Invoke(mFullSiteName, CInt((i + 1) / mEmployees.Count * 100))
            Dim PayRate As Single = 0
            Dim PayCategoryName As String = ""

            If mEmployees.Item(i).EmployeeInfo IsNot Nothing Then
                If mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup IsNot Nothing AndAlso mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings IsNot Nothing Then
                    For j As Integer = 0 To mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings.Count - 1
                        PayCategoryName = ""
                        ' The category name is found by ID in the same order AddMap uses: pay,
                        ' then super, then leave. An ID found in none of them leaves the name
                        ' empty.
                        For k As Integer = 0 To mPayCats.Count - 1
                            If mPayCats.Item(k).ID = mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings.Item(j).PayItemsEarningsId Then
                                PayCategoryName = mPayCats.Item(k).Name
                                Exit For
                            End If
                        Next
                        If PayCategoryName = "" Then
                            For k As Integer = 0 To mPayCatsSuper.Count - 1
                                If mPayCatsSuper.Item(k).ID = mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings.Item(j).PayItemsEarningsId Then
                                    PayCategoryName = mPayCatsSuper.Item(k).Name
                                    Exit For
                                End If
                            Next
                        End If
                        If PayCategoryName = "" Then
                            For k As Integer = 0 To mLeaveCats.Count - 1
                                If mLeaveCats.Item(k).ID = mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings.Item(j).PayItemsEarningsId Then
                                    PayCategoryName = mLeaveCats.Item(k).Name
                                    Exit For
                                End If
                            Next
                        End If
                        ' PayRate is declared once per employee, so if reading a rate throws, the
                        ' value from that employee's previous line is passed on.
                        Try
                            PayRate = mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings.Item(j).Rate
                        Catch
                        End Try

                        ' The rate is passed twice, with PayRate > 0 as the flag beside it, so a
                        ' zero rate gives False there.
                        outResult.Add(mEmployees.Item(i).EmployeeInfo.ContactId, mEmployees.Item(i).EmployeeInfo.SurnameBusinessName, mEmployees.Item(i).EmployeeInfo.FirstNameBranchName,
                                      False, PayRate, PayCategoryName, PayRate > 0, 0, _comodFiles.GarviDex.FortnightlyTimesheet, "", "", False)
                    Next
                End If
            End If
        Next

        Return True
    End Function

    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    ''' <summary>
    ''' Pushes changed hourly rates back to the service for the employee whose ContactId equals the
    ''' record ID. A wage is matched by name to pay categories only, not to super or leave ones, and
    ''' an update is sent only when a new rate was set and differs from the stored one. The first
    ''' failed update returns False; when no employee matches, True is returned with nothing sent.
    ''' </summary>
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single,
                                       Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        For i As Integer = 0 To mEmployees.Count - 1
            If mEmployees.Item(i).EmployeeInfo.ContactId = EmpInf.RecordID Then
                For k = 0 To EmpInf.Wages.Count - 1
                    Dim PayCategoryID As String = ""
                    For j As Integer = 0 To mPayCats.Count - 1
                        If EmpInf.Wages.Item(k).WageName = mPayCats.Item(j).Name Then
                            PayCategoryID = mPayCats.Item(j).ID
                            Exit For
                        End If
                    Next
                    If PayCategoryID <> "" Then
                        If mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup IsNot Nothing Then
                            If mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings IsNot Nothing Then
                                For j As Integer = 0 To mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings.Count - 1
                                    If PayCategoryID = mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings.Item(j).PayItemsEarningsId Then
                                        If EmpInf.Wages.Item(k).NewRateSet AndAlso EmpInf.Wages.Item(k).NewRate <> mEmployees.Item(i).EmployeeInfo.EmployeeData.PaySetup.Earnings.Item(j).Rate Then
                                            If Not modReckon_One.UpdatePayDetails(mForm, EmpInf.RecordID, PayCategoryID, EmpInf.Wages.Item(k).NewRate, outError) Then Return False
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
                Exit For
            End If
        Next
        Return True
    End Function

    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Departments are labelled as projects and may be mapped to codes.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Projects"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' Connects to the site's book and returns the pay, super and leave categories merged into one
    ''' list sorted by name; outTrackCats is left unchanged. While it runs, the form is disabled and
    ''' shows a wait cursor.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String,
                                                   Password As String, SiteName As String, ByRef outPayCats As List(Of modXero.clsPayCat), ByRef outTrackCats As List(Of modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Form.Enabled = False
        Form.UseWaitCursor = True
        Try
            outPayCats = New List(Of modXero.clsPayCat)
            Dim out As String = "", BookID As String = ""
            ' GetCompanyFileForMapping shows its own message. A login error from SetCompanyInfo
            ' returns False without one, whereas each list failure is shown before returning.
            If Not GetCompanyFileForMapping(Form, Mappings, SiteName, BookID) Then
                Return False
            End If
            mEmail = _comodMain.GetMyMYOBEmailForPayrollSystem(Mappings)
            mPassword = _comodMain.GetMyMYOBPasswordForPayrollSystem(Mappings)
            ' The login details and book are kept in fields; Start_Next_Store sets mBookID again
            ' for its own site.
            mBookID = BookID
            out = modReckon_One.SetCompanyInfo(Form, mEmail, mPassword, mBookID, Mappings.UseManualXeroAuth)
            If out <> "" Then
                Return False
            End If
            Dim PayCats As New List(Of modXero.clsPayCat)
            If Not modReckon_One.GetPayCats(Form, PayCats, out) Then
                MessageBox.modMessageBox.Show(Form, out, My.Application.Info.AssemblyName)
                Return False
            End If
            Dim PayCatsSuper As New List(Of modXero.clsPayCat)
            If Not modReckon_One.GetPayCatsWithSuper(Form, PayCatsSuper, out) Then
                MessageBox.modMessageBox.Show(Form, out, My.Application.Info.AssemblyName)
                Return False
            End If
            Dim LeaveCats As New List(Of modXero.clsPayCat)
            If Not modReckon_One.GetLeaveCats(Form, LeaveCats, out) Then
                MessageBox.modMessageBox.Show(Form, out, My.Application.Info.AssemblyName)
                Return False
            End If
            outPayCats.AddRange(PayCats)
            outPayCats.AddRange(PayCatsSuper)
            outPayCats.AddRange(LeaveCats)

            ' The sort uses String.CompareTo, which is culture-aware, so entries from the three
            ' lists interleave by name.
            outPayCats.Sort(Function(a As modXero.clsPayCat, b As modXero.clsPayCat) a.Name.CompareTo(b.Name))

        Finally
            ' The form is re-enabled here, on every path out.
            Form.UseWaitCursor = False
            Form.Enabled = True
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Picks the book ID for a site in one of three modes: per site when MYOBBySite is set, per pay
    ''' group batch when batches are on and MYOBByBatch is set, and otherwise the first company
    ''' file. Every failure shows a message on Form and returns False.
    ''' </summary>
    Public Function GetCompanyFileForMapping(Form As Form, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outBookID As String) As Boolean
        With Mappings
            If _comodFiles.GarviDex.MYOBBySite Then
                Dim Index As Integer = .IndexOfCompanyFile(SiteName)
                If Index = -1 Then
                    MessageBox.modMessageBox.Show(Form, "I can't find any mapped BookIDs for this site.")
                    Return False
                End If
                outBookID = .CompanyFiles(Index).CompanyFile
                If outBookID = "" Then
                    MessageBox.modMessageBox.Show(Form, "Site """ & _comodFiles.GarviDex.GetFullSiteName(.CompanyFiles(Index).SiteName) & """ does not have a book ID.")
                    Return False
                End If
            ElseIf _comodFiles.GarviDex.UsePayGroupBatches AndAlso _comodFiles.GarviDex.MYOBByBatch Then
                Dim Index2 As Integer = _comodFiles.GarviDex.Sites.IndexOf(SiteName)
                If Index2 = -1 Then
                    MessageBox.modMessageBox.Show(Form, "I can't find any mapped BookIDs for """ & SiteName & """.")
                    Return False
                End If
                Dim Found As Boolean = False
                Dim SiteName2 As String = _comodFiles.GarviDex.Sites.Item(Index2).PayGroupBatch
                For i As Integer = 0 To .CompanyFiles.Count - 1
                    Dim SiteNameCheck As Integer = _comodFiles.GarviDex.Sites.IndexOf(.CompanyFiles(i).SiteName)
                    If SiteNameCheck = -1 Then
                        MessageBox.modMessageBox.Show(Form, "I couldn't find any website settings for Room """ & .CompanyFiles(i).SiteName & """.")
                        Return False
                    End If
                    If _comodFiles.GarviDex.Sites.Item(SiteNameCheck).PayGroupBatch = SiteName2 Then
                        outBookID = .CompanyFiles(i).CompanyFile
                        If outBookID = "" Then
                            MessageBox.modMessageBox.Show(Form, "Room """ & _comodFiles.GarviDex.GetFullSiteName(.CompanyFiles(i).SiteName) & """ does not have a book ID.")
                            Return False
                        End If
                        Found = True
                        Exit For
                    End If
                Next
                If Not Found Then
                    MessageBox.modMessageBox.Show(Form, "I can't find the company file associated with """ & SiteName2 & """.")
                    Return False
                End If
            Else
                ' Without per-site or per-batch mapping only the first company file is used; the
                ' rest are ignored.
                If .CompanyFiles.Count = 0 Then
                    MessageBox.modMessageBox.Show(Form, "A book ID has not been selected in your Site Setup.")
                    Return False
                End If
                If .CompanyFiles(0).CompanyFile <> "" Then
                    outBookID = .CompanyFiles(0).CompanyFile
                Else
                    MessageBox.modMessageBox.Show(Form, "Room """ & _comodFiles.GarviDex.GetFullSiteName(.CompanyFiles(0).SiteName) & """ does not have a book ID.")
                    Return False
                End If
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Timesheet columns map to pay categories, may be set per staff member, and are picked from a
    ''' list rather than typed.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Pay Categories"
        Return "Pay Category"
    End Function

    ''' <summary>
    ''' The whole-period action submits to the service; a part period is exported as a spreadsheet
    ''' instead.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If Not ForPartPeriod Then
            CentralisedPayrollButtonText = "Submit payroll to Reckon One"
        Else
            CentralisedPayrollButtonText = "Export as Excel (xlsx)..."
        End If
        Return CentralisedPayrollButtonText
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "xls"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        FreeText = False
        Return ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Works like RefreshTimesheetColumnCodeList but returns only leave categories. outAccruals is
    ''' added to, not replaced, so the caller supplies the list, and any entries already in it are
    ''' sorted along with the new ones.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Form.Enabled = False
        Form.UseWaitCursor = True
        Try
            Dim out As String = "", BookID As String = ""
            If Not GetCompanyFileForMapping(Form, Mappings, SiteName, BookID) Then
                Return False
            End If
            mEmail = _comodMain.GetMyMYOBEmailForPayrollSystem(Mappings)
            mPassword = _comodMain.GetMyMYOBPasswordForPayrollSystem(Mappings)
            mBookID = BookID
            out = modReckon_One.SetCompanyInfo(Form, mEmail, mPassword, mBookID, Mappings.UseManualXeroAuth)
            If out <> "" Then
                Return False
            End If
            Dim LeaveCats As New List(Of modXero.clsPayCat)
            If Not modReckon_One.GetLeaveCats(Form, LeaveCats, out) Then
                MessageBox.modMessageBox.Show(Form, out, My.Application.Info.AssemblyName)
                Return False
            End If
            outAccruals.AddRange(LeaveCats)

            outAccruals.Sort(Function(a As modXero.clsPayCat, b As modXero.clsPayCat) a.Name.CompareTo(b.Name))

        Finally
            Form.UseWaitCursor = False
            Form.Enabled = True
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Site name for progress reports in Read_Staff_Details, set by UpdateProgressInternally.
    ''' </summary>
    Private mFullSiteName As String
End Class
End Namespace
