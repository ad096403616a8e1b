' Collects timesheet lines for each staff member and writes them as one tab-separated ASCII import
' file per store, through the PayrollExporter.IAppInfo interface. Initialise records the period
' end date and Start_Next_Store empties the row list. Write_Timesheet is then called once per
' timesheet entry and adds a line to the row for that staff member and payroll code.
' Finish_Current_Store gathers leave column and role names, resolves the mapped company file and
' job number, and writes the text built by ExportState.BuildExportText. Most of the other
' interface members do nothing, or return fixed values or success.
Namespace WelroDex
''' <summary>
''' Keeps one ExportState for the object's lifetime; only its Rows list is replaced for each store,
''' so its other fields and roleCats carry over from one store to the next.
''' </summary>
Public Class clDB_Rockfast
    Implements PayrollExporter.IAppInfo

    Private d As ExportState
    ''' <summary>
    ''' Leave column and leave role names gathered in Finish_Current_Store; a line whose ColumnName
    ''' is in this list goes to the detail section of a row rather than to a summary column.
    ''' </summary>
    Public roleCats As List(Of String)

    Public Sub New()
        d = New ExportState
        roleCats = New List(Of String)
    End Sub

    ''' <summary>
    ''' Holds the period end date, the output folder root and the staff rows for the current store,
    ''' and turns them into the export text.
    ''' </summary>
    Private Class ExportState
        ''' <summary>
        ''' Set in Finish_Current_Store to the trimmed company file path of the mapping, and used as
        ''' the root of the output file path.
        ''' </summary>
        Public PeriodEndRockFast As String
        Public PeriodEndDate As Date
        Public Rows As List(Of ExportRow)
        ''' <summary>
        ''' Distinct pay category names that become the header columns and the per-row summary
        ''' columns; this list is only created in the constructor, so names from earlier stores stay
        ''' in it.
        ''' </summary>
        Public empMultis As List(Of String)

        Public Partial Class ExportRow
            Public StaffCode As String
            Public StaffName As String
            Public ExternalPayrollCode As String
            Public Lines As List(Of ExportLine)

            Public Class ExportLine
                Public PayCategory As String
                Public Hours As Single
                Public ReallocatedFrom As String
                Public ColumnName As String
                Public [Date] As Date
                Public Sub New()

                End Sub
            End Class

            ''' <summary>
            ''' Orders lines by pay category and, within the same category, by date, so that each
            ''' row's detail output is grouped and chronological.
            ''' </summary>
            Public Class ExportLineComparer
                Implements IComparer(Of ExportLine)

                Public Function Compare(ByVal a As ExportLine, ByVal b As ExportLine) As Integer Implements IComparer(Of ExportLine).Compare
                    Dim after As Integer
                    after = a.PayCategory.CompareTo(b.PayCategory)
                    If after <> 0 Then
                        Compare = after
                    Else
                        Compare = a.Date.CompareTo(b.Date)
                    End If
                End Function
            End Class

            ''' <summary>
            ''' Stores one timesheet entry unchanged; the caller passes the column name or alias as
            ''' ColumnName.
            ''' </summary>
            Public Sub AddLine(ByVal PayCategory As String, ByVal Hours As Single, ByVal ReallocatedFrom As String, ByVal ColumnName As String, ByVal LineDate As Date)
                Dim W As New ExportLine
                W.PayCategory = PayCategory
                W.Hours = Hours
                W.ReallocatedFrom = ReallocatedFrom
                W.ColumnName = ColumnName
                W.Date = LineDate
                Lines.Add(W)
            End Sub

            ''' <summary>
            ''' Adds up the hours of every line whose PayCategory equals Name; for example, lines of
            ''' 3.5 and 4 hours in the same category give 7.5, which is returned as text.
            ''' </summary>
            Private Function HoursForString(ByVal Name As String) As String
                Dim total As Single
                Dim px As Integer
                total = 0
                For px = 0 To Lines.Count - 1
                    If Lines(px).PayCategory = Name Then
                        total += Lines(px).Hours
                    End If
                Next
                Return total
            End Function

            Public Function BuildHoursSummary(ByVal MultiNames As List(Of String), ByVal MultiClasses As List(Of String)) As String
                Dim result As String = ""
                Dim px As Integer
                For px = 0 To MultiNames.Count - 1
                    ' Names listed in MultiClasses are left out, so the summary holds only the
                    ' non-leave columns.
                    If Not MultiClasses.Contains(MultiNames(px)) Then

                        ' A zero total gives an empty cell, but the tab is still added so the
                        ' cells stay in line with the header names; for example, names Ordinary
                        ' and Overtime with totals 7.5 and 0 give "7.5", tab, tab.
                        result &= If(HoursForString(MultiNames(px)) = 0, "", HoursForString(MultiNames(px))) & vbTab

                    End If
                Next
                Return result
            End Function

            ''' <summary>
            ''' For every line and every leave class, writes the line's category, hours and date
            ''' (twice) when ColumnName matches that class, and otherwise two empty cells.
            ''' </summary>
            Public Function BuildLineDetails(ByVal MultiClasses As List(Of String), ByVal MultiNames As List(Of String)) As String
                Dim result As String = ""
                Dim px, pi As Integer
                For px = 0 To Lines.Count - 1
                    For pi = 0 To MultiClasses.Count - 1
                        If Lines(px).ColumnName = MultiClasses(pi) Then
                            ' When text already exists, a match is preceded by two tabs plus one
                            ' tab per summary name; for example, with one summary name and classes
                            ' A and S, a line in S that follows a line in A is preceded by two pad
                            ' tabs from the earlier mismatch and then three more.
                            If result <> "" Then
                                result &= ""
                                result &= vbTab & vbTab
                                For Each MultiName As String In MultiNames
                                    result &= vbTab
                                Next
                            End If
                            ' Hours and dates are turned into text by Visual Basic's implicit
                            ' conversion, which follows the current culture.
                            result &= Lines(px).PayCategory & vbTab & Lines(px).Hours & vbTab & _
                            Lines(px).Date & vbTab & Lines(px).Date

                        Else
                            result &= vbTab & vbTab
                        End If
                    Next
                Next
                Return result
            End Function

            ''' <summary>
            ''' Sorts the lines and builds the row as payroll code, staff name, hours summary and
            ''' leave details, all tab-separated.
            ''' </summary>
            Public Function BuildRowText(ByVal DeptCode As String, ByVal companyfiles As clGlobalSettings.MyobSettings, ByVal multiclasses As List(Of String), ByVal multinames As List(Of String)) As String
                Dim result As String = ""
                Dim px As Integer

                Lines.Sort(New ExportLineComparer)

                result = ""
                ' When a row has no lines the loop does not run and an empty string is returned,
                ' which BuildExportText treats as a signal to skip the row.
                For px = 0 To Lines.Count - 1
                    If Lines(px).ReallocatedFrom <> "" Then
                        Dim tempFile As Integer = companyfiles.IndexOfCompanyFile(Lines(px).ReallocatedFrom)
                        Dim CoSiteName As String = ""
                        If tempFile <> -1 Then
                            CoSiteName = companyfiles.CompanyFiles(tempFile).SiteName
                        End If
                    End If

                    result = ExternalPayrollCode & vbTab & StaffName & vbTab & _
                    BuildHoursSummary(multinames, multiclasses) & BuildLineDetails(multiclasses, multinames)

                Next
                Return result
            End Function
        End Class

        Public Sub New()
            Rows = New List(Of ExportRow)
            empMultis = New List(Of String)
        End Sub

        ''' <summary>
        ''' Searches the rows in order for one matching both staff code and payroll code, appends a
        ''' new row if none matches, and returns its index; for example, rows holding (E1, P1) and a
        ''' call with (E1, P2) add a row at index 1.
        ''' </summary>
        Public Function FindOrAddRow(ByVal StaffName As String, ByVal StaffCode As String, ByVal PayrollCode As String) As Integer

            Dim lx, ux, px As Integer
            lx = 0 : ux = Rows.Count - 1 : px = lx
            Do While px <= ux
                If Rows(px).StaffCode = StaffCode Then
                    If Rows(px).ExternalPayrollCode = PayrollCode Then
                        Exit Do
                    End If
                End If
                px += 1
            Loop
            ' The loop only runs past the last index when no row matched, so this is the case for
            ' a new row.
            If px > ux Then
                Dim W As New ExportRow
                W.StaffCode = StaffCode
                W.StaffName = StaffName
                W.ExternalPayrollCode = PayrollCode
                Rows.Add(W)
                px = Rows.Count - 1
            End If

            Return px

        End Function

        ''' <summary>
        ''' Appends each pay category not already in MultiNames, taken from lines whose ColumnName
        ''' is not a leave class, in order of first appearance across all rows.
        ''' </summary>
        Public Sub CollectUniqueNames(ByVal MultiPayCats As List(Of String), ByRef MultiNames As List(Of String))
            Dim px, pi As Integer
            For px = 0 To Rows.Count - 1
                For pi = 0 To Rows(px).Lines.Count - 1
                    If Not MultiNames.Contains(Rows(px).Lines(pi).PayCategory) Then
                        If Not MultiPayCats.Contains(Rows(px).Lines(pi).ColumnName) Then
                            MultiNames.Add(Rows(px).Lines(pi).PayCategory)
                        End If
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Builds a header line followed by one line per non-empty row, and ends the text with
        ''' CRLF.
        ''' </summary>
        Public Function BuildExportText(ByVal JobNumber As String _
                       , ByVal companyfiles As clGlobalSettings.MyobSettings _
                       , ByVal SiteName As String, ByVal multiclasses As List(Of String)) As String
            Dim result As String = ""
            Dim px As Integer
            Dim rowText As String

            ' Because the text starts out non-empty, every row added below gets a CRLF before it.
            result = "ME-TimeSheets"
            ' This has to run before the rows are built, because BuildHoursSummary lays out its
            ' cells in the order of empMultis.
            CollectUniqueNames(multiclasses, empMultis)
            For Each MultiName As String In empMultis
                result &= MultiName & vbTab
            Next
            If multiclasses.Count > 0 Then
                result &= ""
            End If
            result &= "" & JobNumber
            ' The date is written in the current culture's short date format.
            result &= "" & PeriodEndDate.ToShortDateString
            For px = 0 To Rows.Count - 1
                ' SiteName arrives as the row's DeptCode parameter.
                rowText = Rows(px).BuildRowText(SiteName, companyfiles, multiclasses, empMultis)
                If rowText <> "" Then
                    result &= If(result = "", "", vbCrLf) & rowText
                End If
            Next

            result &= vbCrLf
            Return result


        End Function

    End Class

    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        AccrualTitle = ""
    End Function

    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        AllowRefreshAccrualsList = False
    End Function

    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        AllowRefreshTimesheetColumnCodeList = False
    End Function

    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "Rockfast"
        End Get
    End Property

    ''' <summary>
    ''' Transactions do nothing and report success; the file is written only in
    ''' Finish_Current_Store.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Begin_Transaction = True
    End Function

    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        CentralisedPayrollButtonText = "Job Allocation Summary"
    End Function

    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Commit_Transaction = True
    End Function

    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = False
        Return ""
    End Function

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        DirectConnect = False
    End Function

    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

    End Sub

    ''' <summary>
    ''' Writes the export file for one store from the rows gathered by Write_Timesheet, and returns
    ''' False with outError set when there is no mapping or the write fails.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ByVal ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Dim DeptCode As String
        Dim JobNumber As String
        Dim SiteDeptCode As Integer
        Dim CompanyFile As String
        Dim JobSelected As String
        Dim i As Integer

        ' Leave column names are added at most once each, by checking Contains before adding.
        For i = 0 To useSubmit.Columns.Count - 1
            If useSubmit.Columns(i).isLeave Then
                If Not roleCats.Contains(useSubmit.Columns(i).NameOrAlias) Then
                    roleCats.Add(useSubmit.Columns(i).NameOrAlias)
                End If
            End If
        Next

        For i = 0 To useSubmit.PayGroups.Roles.Count - 1
            If useSubmit.PayGroups.Roles(i).IsLeave Then
                If Not roleCats.Contains(useSubmit.PayGroups.Roles(i).Name) Then
                    roleCats.Add(useSubmit.PayGroups.Roles(i).Name)
                End If
            End If
        Next

        ' Without a centralised bureau, the first site's full name is used in messages and mapping
        ' index 0 is used below.
        If Not _comodFiles.GarviDex.CentralisedPayrollBureau Then
            'In this situation, SiteName will be the Part Period Number.
            FullSiteName = _comodFiles.GarviDex.Sites(0).FullSiteName
        End If

        DeptCode = ""
        JobNumber = ""
        CompanyFile = ""

        ' In bureau mode the mapping is found by SiteName, which gives -1 when there is no match;
        ' otherwise index 0 is used.
        SiteDeptCode = If(_comodFiles.GarviDex.CentralisedPayrollBureau _
                          , Mappings.IndexOfCompanyFile(SiteName), 0)

        ' OrElse stops the CompanyFiles lookup from running with an index of -1.
        If SiteDeptCode = -1 OrElse Mappings.CompanyFiles(SiteDeptCode).CompanyFile.Trim = "" Then
            outError = "The full site " & FullSiteName & " has not been mapped to any department."
            Return False
        Else
            CompanyFile = Mappings.CompanyFiles(SiteDeptCode).CompanyFile.Trim
            JobNumber = Mappings.CompanyFiles(SiteDeptCode).JobNumber.Trim
            DeptCode = Mappings.CompanyFiles(SiteDeptCode).SiteName

        End If

        d.PeriodEndRockFast = CompanyFile

        If CompanyFile = "" Then
            outError = "No job number set."
            Return False
        End If

        ' The path is the company file, then a folder named 3, then the job number with invalid
        ' file name characters removed, then a file named from the period end year and month with
        ' an .IMP extension.
        JobSelected = d.PeriodEndRockFast & "\3\" & _comodMain.RemoveInvalidFileNameChars(JobNumber) & "\" & Format(d.PeriodEndDate, "yyyyMM") & ".IMP"

        Try
            ' The file is overwritten rather than appended to, and ASCII encoding replaces any
            ' non-ASCII character, such as one in a staff name, with a question mark.
            My.Computer.FileSystem.WriteAllText(JobSelected, d.BuildExportText(JobNumber, Mappings, DeptCode, roleCats), False, System.Text.Encoding.ASCII)
        Catch ex As Exception
            outError = "Unable to Export to RockFast. " & ex.Message
            Return False
        End Try

        Finish_Current_Store = True

    End Function

    ''' <summary>
    ''' Stores the period end date used for the header and the file name, so it must be called
    ''' before Finish_Current_Store.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        d.PeriodEndDate = PeriodEndDate
        Return True
    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        OutputType = "Rockfast Import"
    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Return True
    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Return False
    End Function

    Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' Does nothing; rows stay in d until the next Start_Next_Store replaces them.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store

    End Sub

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        ShowDBSettingsButton = True
    End Function

    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        ' A new list makes each store's file hold only the rows written since this call.
        d.Rows = New List(Of ExportState.ExportRow)
        Return True
    End Function

    ''' <summary>
    ''' Allows free-text pay categories and lets columns be mapped per staff member.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = True
        Return "Pay Category"
    End Function

    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Adds one timesheet entry to the staff member's row; entries for non-payroll staff are
    ''' skipped and still count as success.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegLine1 As String, ByVal RegLine2 As String, ByVal PayrollFormat As modEnums.enmPayrollFormat _
    , ByVal Mappings As clGlobalSettings.MyobSettings _
    , ByVal StaffEnt As ObsaTo.Core.StaffListItem _
    , ByVal payDetUse As ObsaTo.Core.PayDetails _
    , ByVal Rate As Single _
    , ByVal Multiplier As Single _
    , ByVal FixedRate As Single _
    , ByVal EmpRecID As String _
    , ByVal PayrollCategory As String _
    , ByVal TimesheetDate As Date _
    , ByVal Hours As Single _
    , ByVal ColumnNameOrAlias As String _
    , ByVal ColumnName As String _
    , ByVal PayrollCodeFromBackEnd As String _
    , ByVal Department As String _
    , ByVal Allowance As String _
    , ByVal Job1 As String _
    , ByVal Job2 As String _
    , ByVal ReallocatedFrom As String _
    , ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet

        Dim idx As Integer
        Dim StaffName As String = ""

        ' Checked first, because the FullName call below needs the staff entry.
        If StaffEnt Is Nothing Then
            outError = "No staff member was supplied for this timesheet, so it cannot be exported to RockFast."
            Return False
        End If

        StaffName = WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, False, False, True, False, False, False, False)

        ' The jump to Ignore returns True without adding a line.
        If StaffEnt.IsNonPayroll = True Then GoTo Ignore

        ' Rows are keyed by staff code and trimmed payroll code, so one person with two payroll
        ' codes gets two rows.
        idx = d.FindOrAddRow(StaffName, StaffEnt.Code, StaffEnt.ExternalPayrollCode.Trim)

        ' A blank payroll code stops this entry with an error that names the staff member.
        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = "No Payroll Code set for " & WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & "."
            Return False
        End If

        ' The column name or alias is stored as ColumnName, and the export compares it with
        ' roleCats to decide whether the line is leave.
        d.Rows(idx).AddLine(PayrollCategory, Hours, ReallocatedFrom, ColumnNameOrAlias, TimesheetDate)

Ignore:
        Return True
    End Function

    ''' <summary>
    ''' Returns False.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Return False
    End Function
End Class
End Namespace
