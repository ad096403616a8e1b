' Turns timesheet hours into one Excel workbook per store for import into MYOB Advanced.
' Initialise must run first, because it sets the period end date and the output folder in Path.
' Write_Timesheet checks each staff member's external payroll code and adds the hours to the
' shared ExportBatch in OS. That batch groups hours per staff entry, and each StaffEntry merges
' lines that share a job, category and date. Finish_Current_Store finds the store's company file,
' renders the batch as comma-separated text, loads it into a grid saved as .xls, and empties the
' batch. Most other interface members return fixed answers or do nothing.
Imports System.Globalization
Imports C1.Win.C1FlexGrid

Imports WelroDex.StaffUtilsv2_0._StaffListItem
Imports WelroDex.Xero.modXero
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_MYOB_Advanced_CSV
	Implements PayrollExporter.IAppInfo

	''' <summary>
	''' Owner window for the write-error message, set in Initialise.
	''' </summary>
	Private parentForm As Form

	''' <summary>
	''' Holds one store's hours. StaffEntries is keyed by the pair of staff code and payroll code,
	''' CompanyFile names the output file, and PeriodEndDate fills the last date column of every
	''' row.
	''' </summary>
	Private Class ExportBatch
		Public CompanyFile As String
		Public StaffEntries As New List(Of StaffEntry)

		Public PeriodEndDate As Date

		''' <summary>
		''' Searches in order for an entry whose staff code and payroll code both match, and returns
		''' the first match's index. Otherwise it appends a new entry and returns its index, which
		''' is the last. The name is stored only when the entry is created, so a later call with a
		''' different name keeps the first one. One staff code with two payroll codes gives two
		''' entries.
		''' </summary>
		Public Function FindOrAddStaffEntry(pStaffCode As String, pPayrollCode As String, pFullName As String) As Integer
			Dim Entry As StaffEntry
			Dim MaxIdx As Integer = StaffEntries.Count - 1

			For EntryIdx As Integer = 0 To MaxIdx
				If StaffEntries(EntryIdx).StaffCode <> pStaffCode Then
					Continue For
				ElseIf StaffEntries(EntryIdx).PayrollCode <> pPayrollCode Then
					Continue For
				Else
					Return EntryIdx
				End If
			Next

			Entry = New StaffEntry

			Entry.StaffCode = pStaffCode
			Entry.PayrollCode = pPayrollCode
			Entry.FullName = pFullName

			StaffEntries.Add(Entry)

			Return StaffEntries.Count - 1
		End Function

		''' <summary>
		''' Builds the header row, then one block per staff entry, with blocks joined by the line
		''' delimiter. The header's trailing comma makes it split into 13 fields, the same count as
		''' each data row. Write_Timesheets sizes the grid columns from the header alone.
		''' </summary>
		Public Function BuildExportText() As String
			Dim Result As String = ""
			Dim Entries As String

			Result &= "Employee ID,Employee Name,Earning Type,Project,Date,Hours,Description,Employee ID,Employee Name,Earning Type,Project,Period End," & modZalnoRa._DB_LINE_DELIMITER

			Entries = ""

			For I As Integer = 0 To StaffEntries.Count - 1
				If Entries <> "" Then
					Entries &= modZalnoRa._DB_LINE_DELIMITER
				End If

				Entries &= StaffEntries(I).BuildSummary(PeriodEndDate)
			Next

			Return Result & Entries
		End Function

		Public Class StaffEntry
			Public StaffCode As String
			Public PayrollCode As String
			Public FullName As String
			Public Lines As New List(Of TimesheetLine)

			''' <summary>
			''' Adds the hours to a line with the same job, category and date, or appends a new
			''' line. For example, 3.5 and then 4.25 hours for one job, category and date become a
			''' single line of 7.75. In the output the Job field sits under the Earning Type header
			''' and Category sits under Project.
			''' </summary>
			Public Sub AddHours(pJob As String, pDate As Date, pCategory As String, pHours As Single)
				Dim MaxIdx As Integer = Lines.Count - 1

				For LineIdx As Integer = 0 To MaxIdx
					If Lines(LineIdx).Job <> pJob Then
						Continue For
					ElseIf Lines(LineIdx).Category <> pCategory Then
						Continue For
					ElseIf Lines(LineIdx).Date <> pDate Then
						Continue For
					Else
						Lines(LineIdx).Hours += pHours
						Return
					End If
				Next

				Lines.Add(New TimesheetLine(pCategory, pDate, pJob, pHours))
			End Sub

			''' <summary>
			''' Writes one row per line, with 13 fields: payroll code, name, job, category, line
			''' date, hours to two decimals and an empty description. Then come the code, name, job
			''' and category again, the period end date and a trailing comma. Commas in the name
			''' become spaces so the name cannot split into extra fields.
			''' </summary>
			Public Function BuildSummary(pPeriodEndDate As Date) As String
				Dim Result As String = ""
				Dim NameField As String = FullName.Replace(",", " ")

				For I As Integer = 0 To Lines.Count - 1
					If Result.Length > 0 Then
						Result &= modZalnoRa._DB_LINE_DELIMITER
					End If

					' Dates use dd/MM/yyyy with the invariant culture, which is the exact pattern
					' Write_Timesheets parses back for columns 4 and 11.
					Result &= PayrollCode & "," & NameField & "," & Lines(I).Job & "," & Lines(I).Category & "," & Lines(I).Date.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & "," & Format(Lines(I).Hours, "0.00") & ",," & PayrollCode & "," & NameField & "," & Lines(I).Job & "," & Lines(I).Category & "," & pPeriodEndDate.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & ","
				Next

				Return Result
			End Function

			Public Class TimesheetLine
				Public Category As String
				Public Job As String
				Public Hours As Single
				Public [Date] As Date

				Public Sub New(pCategory As String, pDate As Date, pJob As String, pHours As Single)
					Category = pCategory
					[Date] = pDate
					Job = pJob
					Hours = pHours
				End Sub
			End Class
		End Class
	End Class

	''' <summary>
	''' One batch lives as long as this exporter. StaffEntries is cleared once each store has been
	''' written, so each file holds only that store's entries.
	''' </summary>
	Private OS As ExportBatch

	Public Sub New()
		MyBase.New
		OS = New ExportBatch
	End Sub

	Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
		Get
			Return "MYOB Advanced"
		End Get
	End Property

	''' <summary>
	''' Transactions do nothing in this file export. Begin and Commit report success without any
	''' work.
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

	''' <summary>
	''' Does nothing at the end of the run, because Finish_Current_Store has already written each
	''' store's file.
	''' </summary>
	Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

	End Sub

	''' <summary>
	''' Without a centralised payroll bureau, the first company-file mapping and the first site's
	''' full name are used. With the bureau, the mapping is looked up by SiteName. A failed lookup
	''' (-1) or a blank company file name fails the store through outError before anything is
	''' written.
	''' </summary>
	Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As APIDictionaryList(Of String, Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
		Dim CompFileIdx As Integer
		Dim CompanyFile As String

		If _comodFiles.GarviDex.CentralisedPayrollBureau = False Then
			FullSiteName = _comodFiles.GarviDex.Sites(0).FullSiteName
		End If

		CompanyFile = ""

		If _comodFiles.GarviDex.CentralisedPayrollBureau = True Then
			CompFileIdx = Mappings.IndexOfCompanyFile(SiteName)
		Else
			CompFileIdx = 0
		End If

		' OrElse keeps the -1 index from reaching CompanyFiles.
		If (CompFileIdx = -1) OrElse (Mappings.CompanyFiles(CompFileIdx).CompanyFile.Trim = "") Then
			outError = StrCheckMapSite1 & FullSiteName & StrCheckMapSite2
			Return False
		End If

		' The trimmed name becomes part of the output file name.
		CompanyFile = Mappings.CompanyFiles(CompFileIdx).CompanyFile.Trim

		OS.CompanyFile = CompanyFile

		' A failure while writing is shown to the user here and fails the store. The batch is
		' emptied either way.
		Try
			Write_Timesheets()
		Catch ex As Exception
			MessageDialogs.MessageBoxCompat.ShowMessage(parentForm, "Error while writing file : " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
			outError = "Error while writing file : " & ex.Message
			Return False
		Finally
			OS.StaffEntries.Clear()
		End Try

		Return True
	End Function

	''' <summary>
	''' Loads the batch text into a C1FlexGrid and saves it as .xls in the folder in Path. No rows
	''' or columns are fixed, so the header becomes grid row 0 and data line N goes to grid row N.
	''' Any exception propagates to Finish_Current_Store, for example a date that fails to parse or
	''' a failed save.
	''' </summary>
	Private Sub Write_Timesheets()
		Dim AllData, Lines() As String
		Dim DataGrid As C1FlexGrid

		DataGrid = New C1FlexGrid

		DataGrid.Rows.Fixed = 0
		DataGrid.Cols.Fixed = 0

		' CRLF pairs are folded to CR first, so a single split on CR gives one element per row
		' with no empty elements between rows.
		AllData = Replace(OS.BuildExportText, vbCrLf, vbCr)

		Lines = Split(AllData, vbCr)

		DataGrid.Rows.Count = Lines.Length

		Dim Headers() As String
		Dim HeaderIdx As Integer
		Dim EndHeaderIdx As Integer
		Dim LineIdx As Integer
		Dim EndLineIdx As Integer
		Dim Line() As String
		Dim ColIdx As Integer
		Dim EndColIdx As Integer

		DataGrid.Cols.Count = Lines(0).Split(","c).Length

		Headers = Lines(0).Split(","c)

		EndHeaderIdx = Headers.Count - 1

		HeaderIdx = 0

		While HeaderIdx <= EndHeaderIdx
			DataGrid(0, HeaderIdx) = Headers(HeaderIdx)

			HeaderIdx += 1
		End While

		' Columns 4 and 11 hold dates and column 5 holds the hours. Column 6, the empty
		' description, and column 12, the trailing empty field, get no type.
		DataGrid.Cols(0).DataType = GetType(System.String)
		DataGrid.Cols(1).DataType = GetType(System.String)
		DataGrid.Cols(2).DataType = GetType(System.String)
		DataGrid.Cols(3).DataType = GetType(System.String)
		DataGrid.Cols(4).Format = "dd/MM/yyyy"
		DataGrid.Cols(4).DataType = GetType(System.DateTime)
		DataGrid.Cols(5).Format = "0.00"
		DataGrid.Cols(5).DataType = GetType(System.Single)
		DataGrid.Cols(7).DataType = GetType(System.String)
		DataGrid.Cols(8).DataType = GetType(System.String)
		DataGrid.Cols(9).DataType = GetType(System.String)
		DataGrid.Cols(10).DataType = GetType(System.String)

		DataGrid.Cols(11).Format = "dd/MM/yyyy"
		DataGrid.Cols(11).DataType = GetType(System.DateTime)

		EndLineIdx = Lines.Length - 1

		LineIdx = 1

		' Starts at 1 because row 0 already holds the headers.
		While LineIdx <= EndLineIdx
			Line = Lines(LineIdx).Split(","c)

			EndColIdx = Line.Count - 1

			ColIdx = 0

			While ColIdx <= EndColIdx
				' Date fields are parsed back so they are stored as dates rather than text. A
				' value that does not match dd/MM/yyyy throws FormatException.
				If ColIdx = 4 OrElse ColIdx = 11 Then
					DataGrid(LineIdx, ColIdx) = Date.ParseExact(Line(ColIdx), "dd/MM/yyyy", CultureInfo.InvariantCulture)
				Else
					DataGrid(LineIdx, ColIdx) = Line(ColIdx)
				End If

				ColIdx += 1
			End While

			LineIdx += 1
		End While

		DataGrid.AutoSizeCols()

		DataGrid.AutoSizeRows()

		' The file name is the company file, then " Timesheets ", then the period end as
		' yyyy-MM-dd, then .xls.
		DataGrid.SaveExcel(Path & modZalnoRa._DB_DIRECTORY_DELIMITER & OS.CompanyFile & " Timesheets " & OS.PeriodEndDate.ToString("yyyy-MM-dd") & ".xls")
	End Sub

	''' <summary>
	''' Stores the owner form and the period end, then picks the output folder. A non-empty previous
	''' path that still exists is used without asking. Otherwise a folder dialog opens, preset to
	''' the previous path. Cancelling returns False. OK stores the chosen folder in Path and hands
	''' it back through inoutPreviousPath.
	''' </summary>
	Public Function Initialise(ByRef Form As Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
		parentForm = Form

		OS.PeriodEndDate = PeriodEndDate

		' An empty path skips the existence check and falls through to the dialog, as does a path
		' that no longer exists.
		If inoutPreviousPath = "" Then
		ElseIf My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) = True Then
			Path = inoutPreviousPath

			Return True
		End If

		Using fb As New FolderBrowserDialog()

			fb.Description = "Select the location of the export files."

			' Any exception from presetting the path is ignored, so the dialog still opens.
			Try
				fb.SelectedPath = inoutPreviousPath

			Catch ex As Exception

			End Try

			If fb.ShowDialog = DialogResult.OK Then
			Else
				Return False
			End If

			inoutPreviousPath = fb.SelectedPath

			Path = fb.SelectedPath
		End Using

		Return True
	End Function

	''' <summary>
	''' This and the other Read_ members report success and leave their out values untouched.
	''' </summary>
	Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
		Return True
	End Function

	Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
		Return True
	End Function

	Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
		Return True
	End Function

	Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
		Return True
	End Function

	Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
		Return True
	End Function

	Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

	End Sub

	''' <summary>
	''' Reports success without any per-store setup. The company file is resolved in
	''' Finish_Current_Store.
	''' </summary>
	Public Function Start_Next_Store(SiteName As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
		Return True
	End Function

	''' <summary>
	''' This exporter writes no staff records; it just reports success.
	''' </summary>
	Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
		Return True
	End Function

	''' <summary>
	''' Checks the staff member's external payroll code, then adds the hours to the batch entry for
	''' that staff code and payroll code. A blank or non-integer code fails only this call, with a
	''' message naming the staff member, and adds nothing. Job2, Department, Allowance and the rate
	''' arguments are not used.
	''' </summary>
	Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As StaffListItem, payDetUse As PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, timesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
		Dim Idx As Integer

		If StaffEnt.ExternalPayrollCode.Trim = "" Then
			outError = "Unable to write data for " & FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " since the External Payroll Code in the corresponding staff record is blank. Please enter the numeric EMPLOYEE ID as it appears in MYOB Advanced."
			Return False
		End If

		' Integer.TryParse fails on text that is not a whole number or is outside the Int32
		' range, which is what rejects the code here. The converted value is discarded.
		If Not Integer.TryParse(StaffEnt.ExternalPayrollCode, Nothing) Then
			outError = "Unable to write data for " & FullName("", StaffEnt, True, False, False, True, False, False, False, False) & " since the employee record has not been setup properly. Please edit the External Payroll Code in the corresponding staff record so that it is the numeric EMPLOYEE ID as it appears in MYOB Advanced."
			Return False
		End If

		Idx = OS.FindOrAddStaffEntry(StaffEnt.Code, StaffEnt.ExternalPayrollCode, FullName("", StaffEnt, False, False, False, True, False, False, False, False))
		' PayrollCategory fills the pJob slot and Job1 fills the pCategory slot.
		OS.StaffEntries(Idx).AddHours(PayrollCategory, timesheetDate, Job1, Hours)

		Return True
	End Function

	''' <summary>
	''' Allows departments to be mapped to codes, shown under the title Labour Category.
	''' </summary>
	Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
		outAllowMappingDepartmentsToCodes = True

		Return "Labour Category"
	End Function

	Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
		Return False
	End Function

	''' <summary>
	''' Allows both column mapping per staff member and free text. Pluralised is left as passed, and
	''' the title is empty.
	''' </summary>
	Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
		AllowTimesheetColumnMapByStaffMember = True
		FreeText = True

		Return ""
	End Function

	Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
		Dim Result As String

		If ForPartPeriod = True Then
			Result = "Export batch in a combined Timesheet File..."
		Else
			Result = "Produce a combined Timesheet..."
		End If

		Return Result
	End Function

	''' <summary>
	''' Matches the .xls workbook that Write_Timesheets saves.
	''' </summary>
	Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
		Return "Excel Files"
	End Function

	Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
		Return True
	End Function

	Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
		Return True
	End Function

	Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
		Return ""
	End Function

	''' <summary>
	''' The accrual list refresh is not offered. RefreshAccrualsList reports success without filling
	''' outAccruals.
	''' </summary>
	Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
		Return False
	End Function

	Public Function RefreshAccrualsList(Form As System.Windows.Forms.Form, PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
		Return True
	End Function

	''' <summary>
	''' Returns False without touching ChangeProgress.
	''' </summary>
	Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
		Return False
	End Function

	''' <summary>
	''' Output folder chosen in Initialise. Write_Timesheets joins it with the file name, so it must
	''' be set before any store is finished.
	''' </summary>
	Public Path As String

    ' The error for a site with no company file, in the words the other MYOB exports use.
    Private Const StrCheckMapSite1 As String = "The company file for the "
    Private Const StrCheckMapSite2 As String = " has not been set up in MYOB Mapping - unable to upload timesheets. Click on MYOB Mapping for this site on the Utilities menu to set the mapping."
End Class
End Namespace
