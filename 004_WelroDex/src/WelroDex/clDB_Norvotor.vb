' Collects per-employee timesheet amounts during a payroll export run and writes them to quoted,
' comma-separated text files, one per site, in one of two column layouts. The host calls
' Initialise to pass in the owning form and output folder, then Start_Next_Store to reset the
' collected lines, the warning list and the current site name. Write_Timesheet is then called once
' per timesheet entry, and Finish_Current_Store picks a layout and file name from the site name
' and saves. Write_Timesheet sends accepted entries into the nested cPayrollExport accumulator and
' records rejected ones as warning text, and any warning stops the finish step from writing. Most
' of the other interface members return fixed values.
Imports ObsaTo.Core

Namespace WelroDex
''' <summary>
''' The fields below last for the whole run, except PayExp, filePrideNexArrow and StoreName, which
''' Start_Next_Store resets for each site.
''' </summary>
Public Class clDB_Norvotor
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Owner form for every message box shown here. It is only set by Initialise.
    ''' </summary>
    Private frmRef As Form
    ''' <summary>
    ''' Output folder prefix. File names are appended to it with no separator, so it must already
    ''' end with one for files to land inside the folder.
    ''' </summary>
    Public Path As String
    ''' <summary>
    ''' Site part of the output file name. The PrideNex and Lantavia finish steps set it to the
    ''' mapped company file name when a mapping exists, and otherwise to the raw site name.
    ''' </summary>
    Public SaveFileSiteName As String
    ''' <summary>
    ''' Warning lines for entries skipped by Write_Timesheet. If it holds any line when a finish
    ''' step runs, no file is written for that site.
    ''' </summary>
    Private filePrideNexArrow As New List(Of String)

    ''' <summary>
    ''' Accumulator for one site's output rows. Rows are grouped per payroll code, employees come
    ''' out in the dictionary's sorted key order, and each employee's rows keep the order they were
    ''' added in.
    ''' </summary>
    Public Class cPayrollExport
        ''' <summary>
        ''' One output row: employee code, pay code type, mapped column, amount and cost centre.
        ''' </summary>
        Public Class cEmpHours
            Public PayRollCode As String
            Public PayCodeType As String
            Public MappedColumn As String
            ''' <summary>
            ''' Running total for this row. It can grow when AddItem merges a later entry into it.
            ''' </summary>
            Public Value As Single
            Public CostCenter As String
        End Class
        Public EmpLines As New Generic.SortedDictionary(Of String, Generic.List(Of cEmpHours))
        'EmpLines key=PayrollCode Value=Generic.List(Of cEmpHours)
        Public Sub AddItem(ByVal PayRollCode As String, ByVal PayCodeType As String, ByVal MappedColumn As String, ByVal Value As Single, ByVal CostCentre As String, Optional ByVal CombineColumns As Boolean = False)
            Dim ai As cEmpHours
            Dim dblVal As Single
            If EmpLines.ContainsKey(PayRollCode) = False Then
                EmpLines.Add(PayRollCode, New Generic.List(Of cEmpHours))
            End If
            ai = Nothing
            dblVal = Value
            ' Worked example: the code holds a row for column ORD, type HOURS, cost centre J1 with
            ' value 7.5. A call with the same three keys and 4.0 raises that row to 11.5 and
            ' returns without adding a row. With CombineColumns False, a second ORD/HOURS/J1 row
            ' of 4.0 is appended instead.
            If CombineColumns = True Then
                Dim oh As Integer
                oh = EmpLines(PayRollCode).Count - 1
                Dim o As cEmpHours
                For I As Integer = 0 To oh
                    o = EmpLines(PayRollCode).Item(I)
                    If o.MappedColumn = MappedColumn Then
                        If o.PayCodeType = PayCodeType Then
                            If o.CostCenter = CostCentre Then
                                o.Value += Value
                                Return
                            End If
                        End If
                    End If
                    o = Nothing
                Next
            End If
            ' ai is never assigned before this test, so every call that gets this far appends a
            ' new row.
            If ai Is Nothing Then
                ai = New cEmpHours
                EmpLines(PayRollCode).Add(ai)
            End If
            ' The type is stored upper-cased, and the merge loop compares against this stored
            ' value. Merges therefore only hit when the caller passes an upper-case type, which
            ' Write_Timesheet does.
            ai.PayCodeType = PayCodeType.ToUpper
            ai.PayRollCode = PayRollCode
            ai.MappedColumn = MappedColumn
            ' A new row starts at 0, so this sets the value to the passed amount.
            ai.Value += dblVal
            ai.CostCenter = CostCentre
            Return
        End Sub
        ''' <summary>
        ''' Wraps a field in double quotes. A null or empty value becomes an empty, unquoted field,
        ''' so "" gives nothing between the commas rather than two quote marks.
        ''' </summary>
        Private Function FixXML_Val(ByVal val As String) As String
            Dim strResponse As String
            If String.IsNullOrEmpty(val) Then
                strResponse = ""
            Else
                strResponse = """" & val & """"
            End If
            Return strResponse
        End Function
        ''' <summary>
        ''' Builds the five-field layout: payroll code, type, column, amount and cost centre. For
        ''' example, code E01, HOURS, ORD, 7.5, J1 gives "E01","HOURS","ORD","7.50","J1". An empty
        ''' accumulator makes both loops run zero times and returns an empty string.
        ''' </summary>
        Public Function OutPutCSVPrideNex_And_Arrow() As String
            Dim strResponse As String
            Dim InitSum As Integer
            Dim CurrentSum As Integer
            strResponse = ""
            'This should give us the number of staff with items
            InitSum = EmpLines.Count - 1
            Dim EmpName As String
            Dim PayCodeTypes As List(Of String)
            Dim AllLinesForStaff As Integer
            Dim CurrentLines As Integer
            Dim F As cEmpHours
            'DISPLAY LINES FOR EACH WORKER
            'payroll code/batch identifer is used as staff identifier
            'paycodetype is hours, oncosts,leave etc
            'colun name (comes from mappings)
            'Value (actual hours )
            'each hours is on a seperate line
            For CurrentSum = 0 To InitSum
                ' Keys are taken by position in sorted order, so the outer loop visits each
                ' payroll code once.
                EmpName = EmpLines.Keys(CurrentSum)
                AllLinesForStaff = EmpLines(EmpName).Count - 1
                For CurrentLines = 0 To AllLinesForStaff
                    PayCodeTypes = New List(Of String)
                    F = EmpLines(EmpName).Item(CurrentLines)
                    If PayCodeTypes.Contains(F.PayCodeType) = False Then
                        PayCodeTypes.Add(F.PayCodeType)
                    End If
                    strResponse = strResponse & FixXML_Val(F.PayRollCode) & ","
                    strResponse = strResponse & FixXML_Val(F.PayCodeType) & ","
                    strResponse = strResponse & FixXML_Val(F.MappedColumn) & ","
                    ' The amount always has two decimals and at least one integer digit: 7.5 gives
                    ' 7.50 and 0.333 gives 0.33.
                    strResponse = strResponse & FixXML_Val(Format(F.Value, "#0.00")) & ","
                    strResponse &= FixXML_Val(F.CostCenter)
                    ' Every row, including the last, ends with CR LF.
                    strResponse = strResponse & vbCrLf
                    F = Nothing
                Next
            Next
            Return strResponse
        End Function
        ''' <summary>
        ''' Builds the six-field layout: code, type, column, an always-empty field, then the amount
        ''' in the fifth field when the type is HOURS and in the sixth field otherwise.
        ''' E01/HOURS/ORD/7.5 gives "E01","HOURS","ORD",,"7.50", and E01/TIMESHEET COLUMN/ORD/7.5
        ''' gives "E01","TIMESHEET COLUMN","ORD",,,"7.50".
        ''' </summary>
        Public Function OutPutCSVLantavia() As String
            Dim strResponse As String
            Dim InitSum As Integer
            Dim CurrentSum As Integer
            strResponse = ""
            'This should give us the number of staff with items
            InitSum = EmpLines.Count - 1
            Dim EmpName As String
            Dim PayCodeTypes As List(Of String)
            Dim AllLinesForStaff As Integer
            Dim CurrentLines As Integer
            Dim F As cEmpHours
            'DISPLAY LINES FOR EACH WORKER
            'payroll code/batch identifer is used as staff identifier
            'paycodetype is hours, oncosts,leave etc
            'colun name (comes from mappings)
            'Value (actual hours )
            'each hours is on a seperate line
            For CurrentSum = 0 To InitSum
                EmpName = EmpLines.Keys(CurrentSum)
                AllLinesForStaff = EmpLines(EmpName).Count - 1
                For CurrentLines = 0 To AllLinesForStaff
                    PayCodeTypes = New List(Of String)
                    F = EmpLines(EmpName).Item(CurrentLines)
                    If PayCodeTypes.Contains(F.PayCodeType) = False Then
                        PayCodeTypes.Add(F.PayCodeType)
                    End If
                    strResponse = strResponse & FixXML_Val(F.PayRollCode) & ","
                    strResponse = strResponse & FixXML_Val(F.PayCodeType) & ","
                    strResponse = strResponse & FixXML_Val(F.MappedColumn) & ","
                    strResponse = strResponse & FixXML_Val("") & ","
                    ' The type is upper-cased again here, so a lower-case HOURS type still lands
                    ' in the fifth field.
                    strResponse = strResponse & FixXML_Val(If(F.PayCodeType.ToUpper = "HOURS", Format(F.Value, "#0.00"), "")) & ","
                    strResponse = strResponse & FixXML_Val(If(F.PayCodeType.ToUpper <> "HOURS", Format(F.Value, "#0.00"), ""))
                    strResponse = strResponse & vbCrLf
                    F = Nothing
                Next
            Next
            Return strResponse
        End Function
    End Class

    ''' <summary>
    ''' Replaced with a fresh instance by Start_Next_Store, so rows never carry over from one site
    ''' to the next.
    ''' </summary>
    Private PayExp As New cPayrollExport

    Private StoreName As String = ""

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Norvotor"
        End Get
    End Property

    ''' <summary>
    ''' No database work is done here, so the transaction calls succeed without touching outError.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        Return
    End Sub

    ''' <summary>
    ''' Writes the five-field layout to a per-site file whose name carries the site or company-file
    ''' name and the timesheet start date in year_month_day form. The file is overwritten each time.
    ''' </summary>
    Public Function Finish_Current_StorePrideNex(ByVal SiteName As String, ByVal FullSiteName As String, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByRef outError As String) As Boolean
        Dim strXML As String
        Dim ItemText As String

        ' Any skipped entry blocks the whole file. All warning texts are joined into one message,
        ' the call returns False, and outError is left unchanged.
        If filePrideNexArrow.Count > 0 Then
            ItemText = "Timesheet Column"
            For Each Item As String In filePrideNexArrow
                ItemText = ItemText & Item & ", "
            Next
            MessageDialogs.MessageBoxCompat.ShowMessage(frmRef, ItemText, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        Dim intSiteMapping As Integer

        ' An index of -1 is treated as no mapping for this site name.
        intSiteMapping = Mappings.IndexOfCompanyFile(SiteName)
        If intSiteMapping <> -1 Then
            SaveFileSiteName = Mappings.CompanyFiles(intSiteMapping).CompanyFile
        Else
            SaveFileSiteName = SiteName
        End If
        strXML = PayExp.OutPutCSVPrideNex_And_Arrow
        Try
            ' Append is False, so an existing file of the same name is replaced. Writing as ASCII
            ' turns characters outside that range into question marks.
            My.Computer.FileSystem.WriteAllText(Path & "Roster_CloudPayroll_PrideNex_And_Arrow_Comms_" & SaveFileSiteName & "_" & useSubmit.TimeSheetStartDate.ToString("yyyy_MM_dd") & ".txt", strXML, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            ' A write failure is both returned through outError and shown to the user. The method
            ' then returns False.
            outError = ex.Message
            MessageDialogs.MessageBoxCompat.ShowMessage(frmRef, "An error has occured:" & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Uses the same five-field layout, but appends to one fixed file name. Output from every Arrow
    ''' site in a run, and from earlier runs, builds up in that single file, and SaveFileSiteName is
    ''' not updated.
    ''' </summary>
    Public Function Finish_Current_StoreArrow(ByVal SiteName As String, ByVal FullSiteName As String, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByRef outError As String) As Boolean
        Dim strXML As String
        Dim ItemText As String

        If filePrideNexArrow.Count > 0 Then
            ItemText = "Timesheet Column"
            For Each Item As String In filePrideNexArrow
                ItemText = ItemText & Item & ", "
            Next
            MessageDialogs.MessageBoxCompat.ShowMessage(frmRef, ItemText, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        strXML = PayExp.OutPutCSVPrideNex_And_Arrow
        Try
            My.Computer.FileSystem.WriteAllText(Path & "Roster_CloudPayroll_Arrow.txt", strXML, True, System.Text.Encoding.ASCII)
        Catch ex As Exception
            outError = ex.Message
            MessageDialogs.MessageBoxCompat.ShowMessage(frmRef, "An error has occured:" & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Uses the six-field layout and the same file-name pattern as the PrideNex step. A Lantavia
    ''' site's file therefore starts with the same prefix, followed by its own site name and date.
    ''' </summary>
    Public Function Finish_Current_StoreLantavia(ByVal SiteName As String, ByVal FullSiteName As String, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByRef outError As String) As Boolean
        Dim strXML As String
        Dim ItemText As String

        If filePrideNexArrow.Count > 0 Then
            ItemText = "Timesheet Column"
            For Each Item As String In filePrideNexArrow
                ItemText = ItemText & Item & ", "
            Next
            MessageDialogs.MessageBoxCompat.ShowMessage(frmRef, ItemText, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        Dim intSiteMapping As Integer
        intSiteMapping = Mappings.IndexOfCompanyFile(SiteName)
        If intSiteMapping <> -1 Then
            SaveFileSiteName = Mappings.CompanyFiles(intSiteMapping).CompanyFile
        Else
            SaveFileSiteName = SiteName
        End If
        strXML = PayExp.OutPutCSVLantavia
        Try
            My.Computer.FileSystem.WriteAllText(Path & "Roster_CloudPayroll_PrideNex_And_Arrow_Comms_" & SaveFileSiteName & "_" & useSubmit.TimeSheetStartDate.ToString("yyyy_MM_dd") & ".txt", strXML, False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            outError = ex.Message
            MessageDialogs.MessageBoxCompat.ShowMessage(frmRef, "An error has occured:" & ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Chooses the finish step by exact site name. The Arrow list here must match the one in
    ''' Write_Timesheet so that merged rows and the append-only file go together. A site in none of
    ''' the lists throws an exception instead of returning False.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Select Case SiteName
            Case "WA_PrideNex", "QLD_PrideNex", "NSW_PrideNex", "VIC_PrideNex"
                Return Finish_Current_StorePrideNex(SiteName, FullSiteName, Mappings, useSubmit, Success, ComparisonOnly, Departments, outError)
            Case "WA_Arrow", "QLD_Arrow", "NSW_Arrow", "VIC_Arrow", "SA_Arrow", "TAS_Arrow", "NT_Arrow", "ACT_Arrow", "NZ_Arrow", "WA_Arrow_2", "QLD_Arrow_2", "NSW_Arrow_2", "VIC_Arrow_2"
                Return Finish_Current_StoreArrow(SiteName, FullSiteName, Mappings, useSubmit, Success, ComparisonOnly, Departments, outError)
            Case "WA_Lantavia"
                Return Finish_Current_StoreLantavia(SiteName, FullSiteName, Mappings, useSubmit, Success, ComparisonOnly, Departments, outError)

        End Select
        Throw New Exception(FullSiteName & " is an unknown file")
    End Function

    ''' <summary>
    ''' Returns the index of the first mapping whose batch, pay group and column all match, or -1.
    ''' The batch is compared against the passed Batch only when both flags on _comodFiles.GarviDex
    ''' are set, and otherwise against an empty string.
    ''' </summary>
    Private Function FindMappingIndex(ByVal Batch As String, ByVal MappingList As List(Of clGlobalSettings.MyobSettings.clMapping), ByVal PayGroup As String, ByVal ColumnName As String, ByVal GarviDexSettings As clGarviDexSettings) As Integer
        Dim aname As String
        aname = ""
        For I As Integer = 0 To MappingList.Count - 1
            If _comodFiles.GarviDex.UsePayGroupBatches Then
                If _comodFiles.GarviDex.MYOBByBatch Then
                    aname = Batch
                End If
            End If
            If MappingList(I).Batch = aname Then
                If MappingList(I).PayGroup = PayGroup Then
                    If MappingList(I).ColumnName = ColumnName Then
                        Return I
                    End If
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Keeps the form and the folder for later calls. inoutPreviousPath is returned unchanged.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        frmRef = Form
        Path = inoutPreviousPath
        Return True

    End Function

    ''' <summary>
    ''' The read members below report success without filling their output arguments, so callers get
    ''' back whatever they passed in.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Does nothing, so an abandoned site keeps its collected rows until the next Start_Next_Store.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    ''' <summary>
    ''' Must run before any Write_Timesheet for a site, because it clears the rows and warnings and
    ''' sets StoreName, which Write_Timesheet uses to decide about merging.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        PayExp = New cPayrollExport
        filePrideNexArrow.Clear()
        StoreName = SiteName
        Return True
    End Function

    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Turns one timesheet entry into an output row. The entry's PayrollCategory must encode an
    ''' item name and a column. Problems are recorded as warnings and never as a False return, so
    ''' each path returns True.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal timesheetDate As System.DateTime, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim ItemName As String
        Dim CombineColumns As Boolean
        Dim newLantavia As List(Of String)
        Dim parts As String()

        ' The only item names accepted. They are compared after upper-casing.
        newLantavia = New List(Of String)
        newLantavia.Add("TIMESHEET COLUMN")
        newLantavia.Add("HOURS")
        ItemName = ""

        ' A category of "Hours ~ ORD ~ 123" splits into item name HOURS and column ORD, with the
        ' third part kept untrimmed as " 123". A category without "~" leaves the item name empty,
        ' so the entry is later skipped as not available.
        If PayrollCategory.Contains("~") Then
            parts = PayrollCategory.Split("~")
            ItemName = parts(0).Trim
            ItemName = ItemName.ToUpper
            PayrollCategory = parts(1).Trim
            If parts.Length > 2 Then
                PayrollCodeFromBackEnd = parts(2)
            End If
        End If

        ' An empty column after splitting skips the hours and records the employee's name and
        ' column in the warning list.
        If PayrollCategory = "" Then
            filePrideNexArrow.Add(StaffEnt.FirstName & "   " & StaffEnt.Surname & "  column '" & ColumnNameOrAlias & "' has no payroll category - hours skipped")
            Return True
        End If

        ' Any item name other than the two accepted ones is skipped the same way, with its own
        ' warning text.
        If newLantavia.Contains(ItemName) = False Then
            filePrideNexArrow.Add(StaffEnt.FirstName & "   " & StaffEnt.Surname & "  column '" & ColumnNameOrAlias & "' found in setup but not available in csv file - hours skipped")
            Return True
        End If

        ' Only Arrow sites merge repeated column, type and cost-centre rows. Every other site
        ' keeps one row per entry.
        CombineColumns = False
        Select Case StoreName
            Case "WA_Arrow", "QLD_Arrow", "NSW_Arrow", "VIC_Arrow", "SA_Arrow", "TAS_Arrow", "NT_Arrow", "ACT_Arrow", "NZ_Arrow", "WA_Arrow_2", "QLD_Arrow_2", "NSW_Arrow_2", "VIC_Arrow_2"
                CombineColumns = True
        End Select

        ' Both accepted item names take the same path: the employee's external payroll code is the
        ' key, the split column is the mapped column, Hours is the amount and Job1 is the cost
        ' centre.
        If ItemName = "TIMESHEET COLUMN" Then
            PayExp.AddItem(StaffEnt.ExternalPayrollCode, ItemName, PayrollCategory, Hours, Job1, CombineColumns)
        ElseIf ItemName = "HOURS" Then
            PayExp.AddItem(StaffEnt.ExternalPayrollCode, ItemName, PayrollCategory, Hours, Job1, CombineColumns)
        Else
            filePrideNexArrow.Add(StaffEnt.FirstName & "   " & StaffEnt.Surname & "  column '" & ColumnNameOrAlias & "' found in setup but not available in csv file - hours skipped")
        End If
        Return True

    End Function

    ''' <summary>
    ''' Tells the host that departments may be mapped to codes, and labels that code Job 1 Code.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Job 1 Code"
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return False
    End Function

    ''' <summary>
    ''' Allows per-staff, free-text column mappings, which Write_Timesheet then splits on "~".
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Pluralised = "Timesheet Columns"
        Return "Pay Code"
    End Function

    ''' <summary>
    ''' Button label depends on whether only part of the period is being sent.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        Dim strResponse As String
        If ForPartPeriod Then
            strResponse = "Send Staff Payroll"
        Else
            strResponse = "Write Payroll Generated Timesheets"
        End If
        Return strResponse
    End Function

    ''' <summary>
    ''' Returns a fixed label to the host.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "XML file"
    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' Reports success without filling outPayCats or outTrackCats, in line with
    ''' AllowRefreshTimesheetColumnCodeList returning False.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As Generic.List(Of WelroDex.Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' An empty title is returned and FreeText is not set.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""

    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return False
    End Function

    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return True

    End Function

    ''' <summary>
    ''' Returns False and leaves ChangeProgress as passed.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False


    End Function
End Class
End Namespace
