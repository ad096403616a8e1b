' Exports timesheet hours to one comma-separated text file per store, as an implementation of the
' payroll exporter interface. Initialise fixes the period end and output folder, either reusing
' the caller's previous folder or asking through a folder dialog. Start_Next_Store then names the
' file and clears the staff list, each Write_Timesheet call adds a line under the matching staff
' record, and Finish_Current_Store renders every line and writes the file. All of this state lives
' in the single _batch object, so the calls must come in that order, and one store's records are
' dropped when the next store starts. The remaining interface members return fixed or
' input-selected values without touching the batch.
Option Strict Off
Option Explicit On

Namespace WelroDex
Public Class clDB_PaysOnline
	Implements PayrollExporter.IAppInfo

#Region "Private Records and Enumerations"
	''' <summary>
	''' Holds everything for the store being exported: where and under what name to write the file,
	''' which period it covers, and the staff rows collected so far.
	''' </summary>
	Private Class StoreBatch
		Public OutputFolder As String 'Save path
		''' <summary>
		''' Holds one entry per distinct pair of staff code and external payroll code, in first-seen
		''' order, which is also the row order in the file.
		''' </summary>
		Public StaffRecords As Collections.Generic.List(Of StaffRecord2)

		Public PeriodEnd As DateTime 'Period end date
		Public FileName As String 'File name

		Public Sub New()
			StaffRecords = New Collections.Generic.List(Of StaffRecord2)
		End Sub

		''' <summary>
		''' Does a linear search that needs both codes to match, and returns the index of the record
		''' it finds. A staff code seen with a different external payroll code gets its own record.
		''' When a record already exists, the names passed in are ignored and the names from the
		''' first call are kept.
		''' </summary>
		Public Function FindOrAddStaffRecord(ByVal staffCode As String, ByVal externalPayrollCode As String, ByVal firstName As String, ByVal surname As String) As Integer
			Dim i As Integer

			For i = 0 To StaffRecords.Count - 1
				If StaffRecords(i).StaffCode = staffCode Then
					If StaffRecords(i).ExternalPayrollCode = externalPayrollCode Then
						Return i
					End If
				End If
			Next

			Dim newRecord As New StaffRecord2
			newRecord.StaffCode = staffCode
			newRecord.FirstName = firstName
			newRecord.Surname = surname
			newRecord.ExternalPayrollCode = externalPayrollCode
			StaffRecords.Add(newRecord)

			' The new record was appended last, so its index is the final position in the list.
			Return StaffRecords.Count - 1
		End Function

		''' <summary>
		''' Concatenates each staff record's lines and adds a newline after each record, so the file
		''' ends with a newline. With no staff records the result is an empty string and the written
		''' file is empty.
		''' </summary>
		Public Function BuildFileContent() As String
			Dim i As Integer

			BuildFileContent = ""

			'header row
			BuildFileContent = ""
			BuildFileContent = BuildFileContent.Replace("|", ",")

			For i = 0 To StaffRecords.Count - 1

				BuildFileContent = BuildFileContent & StaffRecords(i).BuildTimesheetLines(FileName) & vbNewLine

			Next
		End Function

		Public Class StaffRecord2
			Public StaffCode As String
			Public ExternalPayrollCode As String
			Public FirstName As String
			Public Surname As String

			Public Timesheets As List(Of TimesheetLine)

			Public Sub New()
				Timesheets = New List(Of TimesheetLine)
			End Sub

			''' <summary>
			''' Emits one line per timesheet with 12 fields: surname, first name, category, two
			''' empty fields, date, hours, external payroll code and four empty fields. Lines are
			''' joined with newlines and there is none after the last line. For example, category
			''' ORD with 7.5 hours gives "Surname,First,ORD,,,&lt;dd/MM/yyyy&gt;,7.5,CODE,,,,".
			''' Values are written exactly as stored, with no quoting.
			''' </summary>
			Public Function BuildTimesheetLines(ByVal fileName As String) As String
				Dim i As Integer
				Dim k As TimesheetLine

				BuildTimesheetLines = ""

				For i = 0 To Timesheets.Count - 1
					k = Timesheets(i)

					BuildTimesheetLines = BuildTimesheetLines & Surname & ","c & FirstName & ","c & k.Category & ","c & ","c & ","c & "" & Format(k.Date, "dd/MM/yyyy") & ","c & k.Hours & ","c & ExternalPayrollCode & ","c & ","c & ","c & ","c
					' The caller adds the newline that follows a record's last line, so this step
					' skips it to avoid a blank line.
					If i <> Timesheets.Count - 1 Then BuildTimesheetLines = BuildTimesheetLines & vbNewLine
				Next
			End Function

			Partial Public Class TimesheetLine
				''' <summary>
				''' One hour entry for a staff member on a given date under a payroll category.
				''' </summary>
				Public [Date] As DateTime
				Public Category As String
				Public Hours As Single

				Public Sub New(ByVal LineDate As DateTime, ByVal Category As String, ByVal Hours As Single)
					Me.Date = LineDate
					Me.Category = Category
					Me.Hours = Hours
				End Sub
			End Class
		End Class
	End Class

#End Region

	''' <summary>
	''' Created once per instance, so StaffRecords exists even before the first call to
	''' Start_Next_Store.
	''' </summary>
	Private _batch As New StoreBatch


#Region "Connection Management"
	Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
		Get
			App_Title = "PDO"
		End Get
	End Property

	Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
		Return False
	End Function

	''' <summary>
	''' When the previous path is non-empty and still exists, it is used without showing a dialog.
	''' Otherwise the user picks a folder, the choice is written back through inoutPreviousPath for
	''' the next run, and cancelling returns False with no folder set.
	''' </summary>
	Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
		Dim FBD As System.Windows.Forms.FolderBrowserDialog

		'set period end date
		_batch.PeriodEnd = PeriodEndDate

		'use the previous path if it still exists
		If inoutPreviousPath <> "" Then
			If My.Computer.FileSystem.DirectoryExists(inoutPreviousPath) = True Then
				_batch.OutputFolder = inoutPreviousPath
				Return True
			End If
		End If

		'Determine path
		FBD = New System.Windows.Forms.FolderBrowserDialog
		FBD.Description = "Provide the file download location"

		' Failures from preselecting the old path are ignored, so the dialog still opens with its
		' default selection.
		Try
			FBD.SelectedPath = inoutPreviousPath
		Catch

		End Try

		' The dialog is shown without an owner window.
		If FBD.ShowDialog = DialogResult.OK Then
			inoutPreviousPath = FBD.SelectedPath
			'set it to user entry
			_batch.OutputFolder = FBD.SelectedPath
			Return True
		Else
			Return False
		End If
	End Function

	Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
		Return True
	End Function
	'go to new pay by pay code
	Public Function Write_Timesheet(ByVal RegisteredLicensee As String,
									ByVal RegisteredStore As String,
									ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat,
									ByVal Mappings As clGlobalSettings.MyobSettings,
									ByVal StaffEnt As ObsaTo.Core.StaffListItem,
									ByVal payDetUse As ObsaTo.Core.PayDetails,
									ByVal Rate As Single,
									ByVal Multiplier As Single,
									ByVal FixedRate As Single,
									ByVal EmpRecID As String,
									ByVal PayrollCategory As String,
									ByVal timesheetDate As Date,
									ByVal Hours As Single,
									ByVal ColumnNameOrAlias As String,
									ByVal ColumnName As String,
									ByVal PayrollCodeFromBackEnd As String,
									ByVal Department As String,
									ByVal Allowance As String,
									ByVal Job1 As String,
									ByVal Job2 As String,
									ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

		' Each call adds a separate line, so repeated calls for the same date and category are not
		' merged. A staff record is created on first sight, which means every record made here has
		' at least one line.
		Dim iStaffIndex As Integer

		'map each timesheet date to an export template format row (column can be stored separately if anyone wants to do a sort on them)
		iStaffIndex = _batch.FindOrAddStaffRecord(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffEnt.FirstName, StaffEnt.Surname)
		_batch.StaffRecords(iStaffIndex).Timesheets.Add(
					New StoreBatch.StaffRecord2.TimesheetLine(CStr(timesheetDate), PayrollCategory, Hours))


		Return True
	End Function

	Public Function Finish_Current_Store(ByVal SiteName As String,
										 ByVal FullSiteName As String,
										 ByVal RunningParallel As Boolean,
										 ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat,
										 ByVal Mappings As clGlobalSettings.MyobSettings,
										 ByVal useSubmit As clSubmitted,
										 ByVal Success As Boolean,
										 ByVal ComparisonOnly As Boolean,
										 ByVal Departments As clDepartments,
										 ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance),
										 ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
		Try
			' Builds the path as folder, then the cleaned file name, then an underscore and the
			' period end as yyyyMMdd, with a .txt extension, and overwrites any existing file.
			' ASCII encoding replaces characters outside that range with '?'. Because the file
			' name is built inside the Try, a failure in building it is also reported through
			' outError.
			My.Computer.FileSystem.WriteAllText(_batch.OutputFolder & "\" & RemoveInvalidFileNameChars(_batch.FileName) & "_" & Format(_batch.PeriodEnd, "yyyyMMdd") & ".txt", _batch.BuildFileContent, False, System.Text.ASCIIEncoding.ASCII)
		Catch ex As Exception
			outError = ex.Message
			Return False
		End Try

		Return True
	End Function
	'remove invalid characters
	Private Function RemoveInvalidFileNameChars(ByVal fileName As String) As String
		Dim invalidChars() As Char
		Dim i As Integer

		invalidChars = IO.Path.GetInvalidFileNameChars

		For i = 0 To invalidChars.Length - 1
			fileName = fileName.Replace(CStr(invalidChars(i)), "")
		Next

		Return fileName
	End Function

	Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
		Return True
	End Function

#End Region

#Region "Starting New Pay"
	''' <summary>
	''' Replacing the list discards rows left over from the previous store, so each store's file
	''' holds only its own staff. The file name must be set here before Finish_Current_Store runs.
	''' </summary>
	Public Function Start_Next_Store(ByVal SiteName As String, _
									 ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, _
									 ByVal Mappings As clGlobalSettings.MyobSettings,
									 ByVal payUse As clGroups.clPayGroup,
									 ByVal FileName As String,
									 ByVal UserID As String,
									 ByVal Password As String,
									 ByVal IsWeekly As Boolean,
									 ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
		'set filename
		_batch.FileName = FileName

		'ready employee data
		_batch.StaffRecords = New Collections.Generic.List(Of StoreBatch.StaffRecord2)

		Return True
	End Function
#End Region

#Region "Extracting Details from System"
	''' <summary>
	''' Nothing is read for this format; the out parameters are left unchanged and success is
	''' reported.
	''' </summary>
	Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
		Return True
	End Function


	Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo,
											ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat,
											ByVal StartDate As Date,
											ByRef outResult As clDBTSInfo,
											ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

		Return True
	End Function

	Public Function Read_Jobs(ByRef outResult As List(Of String),
							  ByVal RunningParallel As Boolean,
							  ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
		Return True
	End Function

	Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String),
										   ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat,
										   ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
		Return True
	End Function

	Public Function Read_Staff_Details(ByVal BaseHourlyName As String,
									   ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat,
									   ByVal Mappings As clGlobalSettings.MyobSettings,
									   ByRef outResult As clDBEmpInfo,
									   ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
		Return True
	End Function
#End Region

#Region "Rolling back databases if setup fails"
	''' <summary>
	''' Nothing was written to a database, so a rollback has nothing to undo; the batch is left as
	''' it is.
	''' </summary>
	Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

	End Sub
#End Region

	''' <summary>
	''' Staff details are not exported separately; names and codes reach the file only through
	''' Write_Timesheet.
	''' </summary>
	Public Function Write_Staff_Record(ByVal EmpInf As WelroDex.clDBEmpInfo.Entry, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
		Return True
	End Function

	Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
		'nothing to do

	End Sub

	''' <summary>
	''' Department mapping is turned off, and the empty title goes with that setting.
	''' </summary>
	Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
		outAllowMappingDepartmentsToCodes = False
		Return ""
	End Function

	Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
		Return False
	End Function

	''' <summary>
	''' Lets timesheet columns be mapped per staff member as free-text codes. Pluralised is left
	''' unchanged.
	''' </summary>
	Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
		AllowTimesheetColumnMapByStaffMember = True
		FreeText = True

		Return "Code"
	End Function

	''' <summary>
	''' Returns "Mid Period Processing" for a part period and "Not Implemented" otherwise.
	''' </summary>
	Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
		Dim s As String

		s = "Not Implemented"

		If ForPartPeriod = True Then
			s = "Mid Period Processing"
		End If

		Return s
	End Function

	Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
		Return ".csv file"
	End Function

	Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
		Return True
	End Function

	Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
		Return True
	End Function

	''' <summary>
	''' FreeText is left unchanged here, unlike in TimesheetColumnTitle.
	''' </summary>
	Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
		Return ""
	End Function

	Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
		Return False
	End Function

	Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As WelroDex.modEnums.enmPayrollFormat, ByVal Mappings As WelroDex.clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements WelroDex.PayrollExporter.IAppInfo.RefreshAccrualsList
		Return True
	End Function

	''' <summary>
	''' Returning False leaves progress reporting to the caller; the delegate is not used here.
	''' </summary>
	Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
		Return False
	End Function

End Class
End Namespace
