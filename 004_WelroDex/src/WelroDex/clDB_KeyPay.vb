' Collects roster hours per staff member over one pay period and posts them as approved timesheets
' to the payroll service through the modKeyPay routines, as one implementation of
' PayrollExporter.IAppInfo. Initialise keeps the form and the period end date.
' UpdateProgressInternally keeps the progress callback. Start_Next_Store resets the per-store
' lists and loads pay categories, leave categories and business locations; these must run first
' because Write_Timesheet and Finish_Current_Store read that state. Each Write_Timesheet call
' resolves a category and a location and merges the hours into one employee's clEmpLines map.
' Finish_Current_Store can delete existing period timesheets and update rates, then turns the map
' entries into timesheet rows and posts them per employee or in one batch.
Imports WelroDex.KeyPay
Imports ObsaTo.Core

Namespace WelroDex
Public Class clDB_KeyPay
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' Set by Start_Next_Store and RefreshTimesheetColumnCodeList. RefreshAccrualsList reuses it,
    ''' so it stays Nothing there until one of those has run.
    ''' </summary>
    Private UserID As String
    Private FileName As String
    ''' <summary>
    ''' Set in Initialise. The first-day calculation in Write_Timesheet and the date range in
    ''' Finish_Current_Store both count back from it.
    ''' </summary>
    Private PeriodEndDate As Date
    ''' <summary>
    ''' Defaults to False until Start_Next_Store sets it. False means a fortnight, so the period
    ''' starts 13 days before the end date rather than 6.
    ''' </summary>
    Private IsWeekly As Boolean
    ''' <summary>
    ''' Holds one clEmpLines per distinct pair of staff code and external payroll code.
    ''' Write_Timesheet addresses it by the index FindOrCreate returns, and Start_Next_Store
    ''' replaces the list for each store.
    ''' </summary>
    Private EmpLines As New List(Of clEmpLines)
    ''' <summary>
    ''' The form passed to Initialise. It is the owner for dialogs and service calls, and
    ''' ClearWaitCursor re-enables it.
    ''' </summary>
    Private frmUse As Form
    ''' <summary>
    ''' Assigned only in UpdateProgressInternally and invoked without a check in
    ''' Finish_Current_Store, so UpdateProgressInternally must be called before posting.
    ''' </summary>
    Private ChangeProgress As PayrollExporter.delChangeProgress
    Private PayUse As clGroups.clPayGroup

    ''' <summary>
    ''' Loaded by Start_Next_Store. AddMap matches mapped names or IDs against it, and ErrText maps
    ''' a failing row's ID back to a name.
    ''' </summary>
    Private PayCats As New List(Of Xero.modXero.clsPayCat)
    ''' <summary>
    ''' Loaded by Start_Next_Store. AddMap searches it for leave entries by name or ID, with or
    ''' without an " Hours" suffix.
    ''' </summary>
    Private LeaveCats As New List(Of Xero.modXero.clsPayCat)
    Private PayLocs As New List(Of Xero.modXero.clsPayCat) 'Business Locations in KeyPay

    ''' <summary>
    ''' Holds one employee's roster totals for the current store, kept in Map by category, date and
    ''' location.
    ''' </summary>
    Public Class clEmpLines
        Public StaffCode, FullName, ExternalPayrollCode As String
        Public BaseHourlyRate As Single
        Public Map As New List(Of clEntries)

        ''' <summary>
        ''' One timesheet row to post. Either the pay category ID or the leave category ID is set,
        ''' as chosen by AddMap, and Units accumulates every hour merged into the row.
        ''' </summary>
        Public Class clEntries
            Public tsDate As Date
            Public Units As Single
            Public LocationID, LeaveCategoryID, PayCategoryID As String
            Public IsLeave As Boolean

        End Class

        ''' <summary>
        ''' Resolves the pay and leave category names or IDs to service IDs. It then either adds
        ''' Units to a matching row or appends a new row. It returns False with OutError only when
        ''' neither category resolves.
        ''' </summary>
        Public Function AddMap(Form As Form, ByVal CombineHours As Boolean, ByVal tsDate As Date, ByVal PayCategoryID As String, ByVal LeaveCategoryID As String, ByVal isLeave As Boolean, ByVal Units As Single, ByVal LocationID As String, ByVal PayCats As List(Of Xero.modXero.clsPayCat), ByVal LeaveCats As List(Of Xero.modXero.clsPayCat), ByRef OutError As String) As Boolean
            Dim r As New clEntries
            Dim useCat As String = ""
            Dim useLvCat As String = ""


            ' The first match in list order wins. PayCategoryID may be a name or already an ID.
            If PayCategoryID <> "" Then
                For Each inLine In PayCats
                    If inLine.Name = PayCategoryID OrElse inLine.ID = PayCategoryID Then
                        useCat = inLine.ID
                        Exit For
                    End If
                Next
            End If

            ' A leave entry is looked up both as given and with " Hours" appended, so a mapping of
            ' "Annual Leave" also matches a category named "Annual Leave Hours".
            If isLeave Then
                For Each inLine In LeaveCats
                    If inLine.Name = LeaveCategoryID & " Hours" OrElse inLine.ID = LeaveCategoryID & " Hours" OrElse inLine.Name = LeaveCategoryID OrElse inLine.ID = LeaveCategoryID Then
                        useLvCat = inLine.ID
                        Exit For
                    End If
                Next
            End If

            ' For leave, Write_Timesheet blanks PayCategoryID, so this fails whenever the leave
            ' name has no match, and the message then shows the leave name.
            If useCat = "" AndAlso useLvCat = "" Then
                OutError = "Could not find Xero Category/Leave Category for Payroll Category [" & If(LeaveCategoryID <> "", LeaveCategoryID, PayCategoryID) & "]"

                Return False
            End If

            ' Merges into the first row that shares the resolved category, the location and,
            ' unless CombineHours is set, the date. Example: two 3.5-hour shifts on one day at one
            ' location in one category become a single 7-hour row. On different days they stay
            ' separate unless CombineHours is True.
            For I As Integer = 0 To Me.Map.Count - 1
                If (useCat <> "" AndAlso Map(I).PayCategoryID = useCat) OrElse (useLvCat <> "" AndAlso Map(I).LeaveCategoryID = useLvCat) Then
                    If CombineHours OrElse Map(I).tsDate = tsDate Then
                        If Map(I).LocationID = LocationID Then
                            Map(I).Units += Units
                            Return True
                        End If
                    End If
                End If
            Next

            ' No row matched, so a new one is appended with whichever of the two category IDs
            ' resolved.
            r.tsDate = tsDate
            r.PayCategoryID = useCat
            r.LeaveCategoryID = useLvCat
            r.Units = Units
            r.LocationID = LocationID
            r.IsLeave = isLeave
            Me.Map.Add(r)

            Return True

        End Function

        ''' <summary>
        ''' Turns Map(MapIndex) into one timesheet row and appends it to
        ''' outKeyPayTimesheet.timesheets, which the caller must have created. It returns True on
        ''' every path, including when a row is skipped.
        ''' </summary>
        Public Function GetPost(ByVal MapIndex As Integer, ByVal Mappings As clGlobalSettings.MyobSettings,
                                ByVal ExternalStaffCode As String, ByVal IsLeave As Boolean,
                                ByRef outKeyPayTimesheet As clsKeyPayTimesheets, ByRef outError As String) As Boolean


            Dim tmp As clsKeyPayTimesheets.clTimesheets

            ' Rows with zero or negative units are skipped unless AllocTSToDay is set; in that
            ' case every row is posted.
            If Mappings.AllocTSToDay = False AndAlso Not (Map(MapIndex).Units > 0) Then
                Return True
            End If

            tmp = New clsKeyPayTimesheets.clTimesheets
            tmp.employeeId = ExternalPayrollCode

            ' Format "s" gives the sortable yyyy-MM-ddTHH:mm:ss pattern, and a fixed offset is
            ' appended. Start and end are the same instant, so the row carries units rather than a
            ' time span. tsDate has no time part, so both read midnight.
            tmp.startTime = Map(MapIndex).tsDate.ToString("s") & "-07:00"
            tmp.endTime = Map(MapIndex).tsDate.ToString("s") & "-07:00"
            ' Rounds to four decimals, so 7.33333 becomes 7.3333.
            tmp.units = Math.Round(Map(MapIndex).Units, 4)

            tmp.workTypeId = ""
            tmp.locationId = If(Map(MapIndex).LocationID = "", "", Map(MapIndex).LocationID)

            ' Format "R" is the RFC1123 pattern, applied here to today's date at midnight.
            tmp.comments = "Created by BridaTo Roster on " & Now.Date.ToString("R")

            tmp.breaks = New List(Of KeyPay.Breaks)

            ' Every row is sent with rate 0. Pay rates are pushed separately by UpdatePayRates in
            ' Finish_Current_Store when UpdateRatesInXero is set.
            tmp.status = "Approved"
            tmp.rate = 0

            ' Exactly one of these two IDs is non-empty. AddMap only resolves a leave ID for leave
            ' rows, Write_Timesheet clears the pay name for leave, and a row exists only if one of
            ' them resolved.
            tmp.leaveCategoryId = If(Map(MapIndex).LeaveCategoryID = "", "", Map(MapIndex).LeaveCategoryID)
            tmp.payCategoryId = If(Map(MapIndex).PayCategoryID = "", "", Map(MapIndex).PayCategoryID)

            tmp.classificationId = ""

            outKeyPayTimesheet.timesheets.Add(tmp)


            Return True

        End Function

    End Class

    ''' <summary>
    ''' Runs a linear search for an employee with both the same staff code and the same external
    ''' payroll code. A staff code seen with a different external code gets its own entry. Returns
    ''' the index of the existing or newly appended entry.
    ''' </summary>
    Public Function FindOrCreate(ByVal StaffCode As String, ByVal ExternalPayrollCode As String, ByVal FullName As String) As Integer
        Dim r As clEmpLines

        For I As Integer = 0 To EmpLines.Count - 1
            If EmpLines(I).StaffCode = StaffCode Then
                If EmpLines(I).ExternalPayrollCode = ExternalPayrollCode Then
                    Return I
                End If
            End If
        Next

        r = New clEmpLines
        r.StaffCode = StaffCode
        r.FullName = FullName
        r.ExternalPayrollCode = ExternalPayrollCode
        EmpLines.Add(r)

        Return EmpLines.Count - 1

    End Function

    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return ("BridaTo Cloud Roster Import Module for KeyPay/LanroTo")
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect

        Return False

    End Function

    ''' <summary>
    ''' Keeps the form and the period end date for later calls. It must run before Start_Next_Store,
    ''' which passes frmUse to every service call.
    ''' </summary>
    Public Function Initialise(ByRef Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        frmUse = Form
        Me.PeriodEndDate = PeriodEndDate

        Return True

    End Function


    ''' <summary>
    ''' Nothing is opened here; rows are only gathered until Finish_Current_Store posts them.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction

        Return True

    End Function


    ''' <summary>
    ''' Adds one roster cell (a staff member, date, category and hours) to that employee's map;
    ''' nothing is sent yet. It fails with outError when the staff member has no external code, the
    ''' job has no location, or the category is unmapped.
    ''' </summary>
    Public Function Write_Timesheet(ByVal RegisteredLicensee As String, ByVal RegisteredStore As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal StaffEnt As ObsaTo.Core.StaffListItem, ByVal payDetUse As ObsaTo.Core.PayDetails, ByVal Rate As Single, ByVal Multiplier As Single, ByVal FixedRate As Single, ByVal EmpRecID As String, ByVal PayrollCategory As String, ByVal TimesheetDate As Date, ByVal Hours As Single, ByVal ColumnNameOrAlias As String, ByVal ColumnName As String, ByVal PayrollCodeFromBackEnd As String, ByVal Department As String, ByVal Allowance As String, ByVal Job1 As String, ByVal Job2 As String, ByVal ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim IsLeave As Boolean
        Dim bl As Integer
        Dim tsDate As Date
        Dim PeriodStart As Date
        Dim PayCategoryID, LeaveCategoryID As String

        ' Gets the index into EmpLines of this staff member's accumulator, found or created by
        ' code pair.
        bl = Me.FindOrCreate(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, False, False, True, False, False, False, False))

        If StaffEnt.ExternalPayrollCode.Trim = "" Then
            outError = ("Staff Member [" & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & "] has not been linked to a KeyPay Employee Code in the payroll tab of the staff settings")
            ClearWaitCursor()
            Return False
        End If

        ' Works out the period start. For example, a weekly period ending on day 14 starts on day
        ' 8, and a fortnightly one starts on day 1.
        PeriodStart = Me.PeriodEndDate.AddDays(If(Me.IsWeekly, -6, -13))
        ' Round-tripping through ToShortDateString drops the time of day, so the difference below
        ' counts whole calendar days. Example: a start of day 8 at 00:00 and a timesheet on day 10
        ' at 14:30 give xDifDays 2 and a row date of day 10 at midnight.
        tsDate = CDate(PeriodStart.ToShortDateString)
        Dim ThisDayDiff As TimeSpan = CDate(TimesheetDate.ToShortDateString) - tsDate
        Dim xDifDays As Integer = ThisDayDiff.Days

        Dim useJobCode As String = ""

        ' Job1 is matched by exact name against the business locations. With no job, the row is
        ' posted with an empty location.
        If Job1 <> "" Then
            For I5 As Integer = 0 To PayLocs.Count - 1
                If PayLocs(I5).Name = Job1 Then
                    useJobCode = PayLocs(I5).ID
                    Exit For
                End If
            Next

            If useJobCode = "" Then
                outError = ("Could not find location for job " & Job1 & " for staff member " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, True, False, True, False, False, False, False))
                Return False
            End If
        End If

        ' PayrollCategory carries the mapped category name or ID, and a " (Leave)" suffix marks
        ' leave.
        PayCategoryID = PayrollCategory

        If PayCategoryID = "" Then
            outError = ("Staff " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, False, True, False, True, False, False, False, False) & ": " & ColumnNameOrAlias & " has no Pay Category mapped for Pay Group " & StaffEnt.PayGroup)
            Return False
        End If

        LeaveCategoryID = ""
        IsLeave = False

        ' " (Leave)" is 8 characters long, so "Annual Leave (Leave)" becomes "Annual Leave" as the
        ' leave name, and the pay category is cleared.
        If PayrollCategory.Contains(" (Leave)") Then
            IsLeave = True
            PayCategoryID = ""
            LeaveCategoryID = PayrollCategory.Substring(0, PayrollCategory.Length - 8)
        End If

        ' UseManualXeroAuth is passed as CombineHours. When it is set, hours in the same category
        ' and location merge across all days of the period.
        Return EmpLines(bl).AddMap(frmUse, Mappings.UseManualXeroAuth, tsDate.AddDays(xDifDays), PayCategoryID, LeaveCategoryID, IsLeave, Hours, useJobCode, PayCats, LeaveCats, outError)

    End Function

    ''' <summary>
    ''' Stores the callback that Finish_Current_Store calls once per employee.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, ByVal FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally

        Me.ChangeProgress = ChangeProgress

        Return True
    End Function


    ''' <summary>
    ''' Acts only when Success is True; otherwise it returns True without sending anything. The
    ''' order is: optional deletion of existing period timesheets, optional rate updates, then
    ''' building and posting rows. Any failure jumps to ErrorExit with outError set.
    ''' </summary>
    Public Function Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String, ByVal RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal useSubmit As clSubmitted, ByVal Success As Boolean, ComparisonOnly As Boolean, ByVal Departments As clDepartments, ByVal Allowances As APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store

        Dim PrevPeriodDate As Date
        Dim ts As List(Of WelroDex.KeyPay.EmployeeTimesheet)

        If Success Then 'Need to delete previous lines
            ' Uses the same period start as Write_Timesheet; it also becomes the fromDate of the
            ' posted batch.
            PrevPeriodDate = Me.PeriodEndDate.AddDays(If(Me.IsWeekly, -6, -13))

            ts = New List(Of WelroDex.KeyPay.EmployeeTimesheet)
            ' Fetches the timesheets already in the period and asks the user about them if any
            ' exist. Answering No keeps them, while the batch below still goes out with
            ' replaceExisting set.
            If WelroDex.KeyPay.modKeyPay.GetTimesheets(Me.frmUse, Me.PeriodEndDate, Me.IsWeekly, ts, outError) = False Then
                GoTo ErrorExit
            Else

                If ts.Count > 0 Then
                    Dim tsres As DialogResult
                    tsres = MessageBox.modMessageBox.Show(frmUse, "There are previous timesheet records within this pay period.*Would you like to delete them first and then re-enter the payroll", My.Application.Info.AssemblyName, MessageBoxButtons.YesNo)
                    If tsres = DialogResult.Yes Then
                        If DeleteTimesheets(frmUse, ts, Me.PeriodEndDate, Me.IsWeekly, useSubmit.Staff, outError) = False Then GoTo ErrorExit
                    End If
                End If
            End If

            If Mappings.UpdateRatesInXero Then
                For I As Integer = 0 To useSubmit.Staff.Count - 1
                    ' Rates are pushed only for staff who have a positive base rate and an
                    ' external code, were not terminated before the period start, and are not
                    ' flagged as non-payroll or hidden from timesheets.
                    If Not useSubmit.Staff(I).WasTerminatedBefore(PrevPeriodDate) AndAlso useSubmit.Staff(I).IsNonPayrollEntry = False AndAlso useSubmit.Staff(I).BaseHourlyRate > 0 AndAlso useSubmit.Staff(I).DoNotShowOnTimesheet = False AndAlso useSubmit.Staff(I).ExternalPayrollCode <> "" Then
                        WelroDex.KeyPay.modKeyPay.UpdatePayRates(frmUse, useSubmit.Staff(I).ExternalPayrollCode, useSubmit.Staff(I).BaseHourlyRate, outError)

                        ' The rate update's error text is discarded, so it neither stops the
                        ' export nor carries into a later outError.
                        outError = ""

                    End If
                Next
            End If

            Dim kpTs As New clsKeyPayTimesheets
            ' CStr(True) yields the string "True", as does replaceExisting below.
            kpTs.approved = CStr(True)
            kpTs.employeeIdType = "EmployeeCode"
            kpTs.fromDate = PrevPeriodDate.ToString("s") & "-07:00"
            kpTs.locationIdType = "EmployeeCode"
            kpTs.replaceExisting = CStr(True)
            kpTs.toDate = PeriodEndDate.ToString("s") & "-07:00"
            kpTs.workTypeIdType = "EmployeeCode"
            kpTs.timesheets = New List(Of clsKeyPayTimesheets.clTimesheets)

            Dim xtsInPayRun As New List(Of clsKeyPayTimesheets.clTimesheets)

            For i3 As Integer = 0 To EmpLines.Count - 1

                ' Reports the percent done before posting this employee. With 3 employees, the
                ' calls report 33, 67 and 100.
                ChangeProgress(FullSiteName, CInt((i3 + 1) / EmpLines.Count * 100))
                For I2 As Integer = 0 To EmpLines(i3).Map.Count - 1
                    ' Appends each of this employee's map rows to kpTs.timesheets.
                    If EmpLines(i3).GetPost(I2, Mappings, EmpLines(i3).ExternalPayrollCode, EmpLines(i3).Map(I2).IsLeave, kpTs, outError) = False Then
                        ClearWaitCursor()
                        GoTo ErrorExit
                    End If
                Next

                ' In individual mode, each employee's rows are posted and then cleared, so kpTs
                ' holds one employee at a time and ErrText can index the failing row within it.
                ' Earlier employees stay posted if a later one fails.
                If kpTs.timesheets.Count > 0 AndAlso Mappings.CreateXeroEntriesIndividually Then
                    If WelroDex.KeyPay.modKeyPay.CreateTimesheets(frmUse, kpTs, modEnums.enmPayrollFormat.KEYPAY, outError) = False Then
                        outError = ErrText(kpTs, i3, outError)
                        GoTo ErrorExit
                    Else
                        kpTs.timesheets.Clear()
                    End If
                End If

            Next

            ' Otherwise all employees' rows accumulate and go in one call, even when the list is
            ' empty.
            If Mappings.CreateXeroEntriesIndividually = False Then
                If WelroDex.KeyPay.modKeyPay.CreateTimesheets(frmUse, kpTs, modEnums.enmPayrollFormat.KEYPAY, outError) = False Then
                    GoTo ErrorExit
                End If
            End If


        End If

        Return True

ErrorExit:

        Return False

    End Function

    ''' <summary>
    ''' Builds a message naming the employee and, when it can be found, the pay category of the
    ''' failing row. The row index is read from the second bracketed part: "x [a] y [2] z" splits on
    ''' "[" into "x ", "a] y " and "2] z", giving 2.
    ''' </summary>
    Private Function ErrText(ByVal kpTimesheets As KeyPay.clsKeyPayTimesheets, ByVal EmpIndex As Integer, ByVal ErrorText As String) As String
        Dim cat As String = ""
        Dim eUnits As Integer

        If ErrorText.Contains("[") Then

            Dim split() As String = ErrorText.Split("["c)
            eUnits = -1
            ' If the third part has no "]" or the number does not parse, eUnits stays at or
            ' returns to -1, and the plain message is used.
            If split.Length > 2 AndAlso split(2).Contains("]") AndAlso Not Integer.TryParse(split(2).Substring(0, split(2).IndexOf("]")), eUnits) Then eUnits = -1

            ' The index must fall inside the batch just sent before the row's pay category ID is
            ' looked up by name.
            If eUnits >= 0 AndAlso eUnits < kpTimesheets.timesheets.Count Then
                For i As Integer = 0 To PayCats.Count - 1
                    If PayCats(i).ID = kpTimesheets.timesheets(eUnits).payCategoryId Then
                        cat = PayCats(i).Name
                        Exit For
                    End If
                Next
            End If
        End If

        If cat = "" Then
            Return ("Transaction for " & EmpLines(EmpIndex).FullName & ": " & ErrorText)
        Else
            Return ("Transaction for " & EmpLines(EmpIndex).FullName & " for " & cat & " could not be posted due to error " & ErrorText)
        End If

    End Function

    ''' <summary>
    ''' Copies each field of a fetched EmployeeTimesheet into the posting type, converting rate with
    ''' CDbl.
    ''' </summary>
    Public Function ConvertEmployeeTimesheetToKeyPayTimesheet(ByVal EmployeeTimesheet As EmployeeTimesheet) As clsKeyPayTimesheets.clTimesheets
        Dim outTimesheet As New clsKeyPayTimesheets.clTimesheets

        With outTimesheet
            .classificationId = EmployeeTimesheet.classificationId
            .classification = EmployeeTimesheet.classification
            .id = EmployeeTimesheet.id
            .employeeId = EmployeeTimesheet.employeeId
            .startTime = EmployeeTimesheet.startTime
            .endTime = EmployeeTimesheet.endTime
            .units = EmployeeTimesheet.units
            .workTypeId = EmployeeTimesheet.workTypeId
            .locationId = EmployeeTimesheet.locationId
            .comments = EmployeeTimesheet.comments
            .breaks = EmployeeTimesheet.breaks
            .status = EmployeeTimesheet.status
            .rate = CDbl(EmployeeTimesheet.rate)
            .leaveCategoryId = EmployeeTimesheet.leaveCategoryId
            .payCategoryId = EmployeeTimesheet.payCategoryId
            .externalId = EmployeeTimesheet.externalId
            .source = EmployeeTimesheet.source
            .shiftConditionIds = EmployeeTimesheet.shiftConditionIds
            .workType = EmployeeTimesheet.workType
            .fullyQualifiedLocationName = EmployeeTimesheet.fullyQualifiedLocationName
            .shiftConditions = EmployeeTimesheet.shiftConditions
            .hiddenComments = EmployeeTimesheet.hiddenComments
            .attachment = EmployeeTimesheet.attachment
            .submittedByUser = EmployeeTimesheet.submittedByUser

        End With

        Return outTimesheet
    End Function

    ''' <summary>
    ''' Restores the form that callers disable during long calls. Does nothing when no form has been
    ''' stored.
    ''' </summary>
    Private Sub ClearWaitCursor()
        If Me.frmUse IsNot Nothing Then
            Me.frmUse.UseWaitCursor = False
            Me.frmUse.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' There is no staged work to commit, since posting happens in Finish_Current_Store.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction

        Return True

    End Function


    ''' <summary>
    ''' Starts a store. It replaces every per-store list so nothing from the previous store carries
    ''' over, connects to the company file, and loads the three lookup lists that Write_Timesheet
    ''' needs. It stops at the first failure with outError set.
    ''' </summary>
    Public Function Start_Next_Store(ByVal SiteName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal payUse As clGroups.clPayGroup, ByVal FileName As String, ByVal UserID As String, ByVal Password As String, ByVal IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store

        Me.IsWeekly = IsWeekly
        Me.FileName = FileName
        Me.UserID = UserID

        Me.EmpLines = New List(Of clEmpLines)

        Me.PayCats = New List(Of Xero.modXero.clsPayCat)
        Me.LeaveCats = New List(Of Xero.modXero.clsPayCat)
        PayLocs = New List(Of Xero.modXero.clsPayCat)

        Me.PayUse = payUse

        ' SetCompanyInfo reports failure as non-empty returned text rather than as a Boolean.
        outError = SetCompanyInfo(Me.frmUse, Me.UserID, Me.FileName, Mappings.UseManualXeroAuth)

        If outError <> "" Then
            GoTo ErrorExit
        End If

        If GetPayCats(Me.frmUse, Me.PayCats, outError) = False Then
            ClearWaitCursor()
            GoTo ErrorExit
        End If

        If GetLeaveCats(Me.frmUse, Me.LeaveCats, outError) = False Then
            ClearWaitCursor()
            GoTo ErrorExit
        End If

        If GetBusinessLocations(Me.frmUse, PayLocs, outError) = False Then
            ClearWaitCursor()
            GoTo ErrorExit
        End If

        Return True

ErrorExit:

        Return False

    End Function

    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name

        Return True

    End Function


    Public Function Read_Current_Timesheets(ByVal CurrentStaff As clDBEmpInfo, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets

        Return True

    End Function

    ''' <summary>
    ''' Lists each department's job code, or its parallel job code when RunningParallel is set,
    ''' followed by an empty string as the last item.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As System.Collections.Generic.List(Of String), ByVal RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs

        outResult = New List(Of String)

        For I As Integer = 0 To GarviDex.Departments.Count - 1
            If Not RunningParallel Then
                outResult.Add(GarviDex.Departments(I).MYOBJob)
            Else
                outResult.Add(GarviDex.Departments(I).ParallelMYOBJob)
            End If
        Next

        outResult.Add("")

        Return True

    End Function

    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As System.Collections.Generic.List(Of String), ByVal PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items

        Return True

    End Function

    Public Function Read_Staff_Details(ByVal BaseHourlyName As String, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details


        Return True

    End Function

    ''' <summary>
    ''' Has no body; Start_Next_Store rebuilds all per-store state for the next store.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(ByVal SiteName As String, ByVal FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store


    End Sub

    Public Function Write_Staff_Record(ByVal EmpInf As clDBEmpInfo.Entry, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal HoursInPayPeriod As Single, ByVal Rate As Single, ByVal SalaryItems As System.Collections.Generic.List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record


        Return True

    End Function

    ''' <summary>
    ''' Re-enables the form as the final step.
    ''' </summary>
    Public Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise

        ClearWaitCursor()

    End Sub


    ''' <summary>
    ''' Sets the out flag to True and titles departments as jobs.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle

        outAllowMappingDepartmentsToCodes = True

        Return "Jobs"

    End Function
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList

        Return True

    End Function


    ''' <summary>
    ''' Fetches pay and leave categories for the site's company file and appends both, pay first, to
    ''' outPayCats; outTrackCats is left as passed. The form is disabled for the duration and
    ''' re-enabled on every exit.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal UserID As String, ByVal Password As String, ByVal SiteName As String, ByRef outPayCats As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat), ByRef outTrackCats As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList

        Dim outError As String
        Dim CoFile As String
        Dim pCats As List(Of Xero.modXero.clsPayCat)
        Dim lvcats As List(Of Xero.modXero.clsPayCat)

        Form.Enabled = False
        Form.UseWaitCursor = True

        Me.UserID = UserID

        outError = ""
        CoFile = ""

        ' GetCompanyFileForMapping shows its own message, so its failure goes straight to
        ' ErrorExit. The SetCompanyInfo text below also skips the message box.
        If Me.GetCompanyFileForMapping(Form, Mappings, SiteName, CoFile) = False Then GoTo ErrorExit

        outError = SetCompanyInfo(Form, UserID, CoFile, Mappings.UseManualXeroAuth)

        If outError <> "" Then
            GoTo ErrorExit
        End If

        pCats = New List(Of Xero.modXero.clsPayCat)

        If WelroDex.KeyPay.modKeyPay.GetPayCats(Form, pCats, outError) = False Then GoTo ShowErrorExit

        lvcats = New List(Of Xero.modXero.clsPayCat)

        If WelroDex.KeyPay.modKeyPay.GetLeaveCats(Form, lvcats, outError) = False Then GoTo ShowErrorExit

        ' The caller must create outPayCats. Items are appended to it, not replaced.
        outPayCats.AddRange(pCats)
        outPayCats.AddRange(lvcats)

        Form.UseWaitCursor = False
        Form.Enabled = True

        Return True

' Shows the service error, then falls through into ErrorExit to re-enable the form.
ShowErrorExit:
        MessageBox.modMessageBox.Show(Form, outError, "KeyPay")

ErrorExit:
        Form.UseWaitCursor = False
        Form.Enabled = True
        Return False

    End Function


    ''' <summary>
    ''' Chooses the company file in one of three ways: by site when MYOBBySite is set, by the site's
    ''' pay group batch when batches are in use, and otherwise the first configured file. Each
    ''' failure shows a message and returns False.
    ''' </summary>
    Public Function GetCompanyFileForMapping(ByVal Form As Form, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outCoFile As String) As Boolean


        Dim ListUse As clGlobalSettings.MyobSettings


        Dim IndexOf1, IndexOf2, SiteIndex As Integer
        Dim lOut As Boolean
        Dim cBatch As String

        ListUse = Mappings
        If GarviDex.MYOBBySite Then
            IndexOf1 = ListUse.IndexOfCompanyFile(SiteName)

            If IndexOf1 = -1 Then
                MessageBox.modMessageBox.Show(Form, "No Company File Specified")
                Return False
            End If

            outCoFile = ListUse.CompanyFiles(IndexOf1).CompanyFile

            If outCoFile = "" Then
                MessageBox.modMessageBox.Show(Form, "No KeyPay Company File has been specified for site [" & GarviDex.GetFullSiteName(ListUse.CompanyFiles(IndexOf1).SiteName) & "] in the payroll settings")
                Return False
            End If

            ListUse = Nothing
            Return True

        ElseIf GarviDex.UsePayGroupBatches AndAlso GarviDex.MYOBByBatch Then
            IndexOf2 = GarviDex.Sites.IndexOf(SiteName)

            If IndexOf2 = -1 Then
                MessageBox.modMessageBox.Show(Form, "Could not find site [" & SiteName & "]")
                Return False
            End If

            lOut = False
            cBatch = GarviDex.Sites(IndexOf2).PayGroupBatch

            For I As Integer = 0 To ListUse.CompanyFiles.Count - 1
                SiteIndex = GarviDex.Sites.IndexOf(ListUse.CompanyFiles(I).SiteName)

                If SiteIndex = -1 Then
                    MessageBox.modMessageBox.Show(Form, "Could not find the site for company file [" & ListUse.CompanyFiles(I).SiteName & "]")
                    Return False
                End If

                If GarviDex.Sites(SiteIndex).PayGroupBatch = cBatch Then
                    outCoFile = ListUse.CompanyFiles(I).CompanyFile

                    If outCoFile = "" Then
                        MessageBox.modMessageBox.Show(Form, "No Company File has been specified for [" & GarviDex.GetFullSiteName(ListUse.CompanyFiles(I).SiteName) & "] in the payroll settings")
                        Return False
                    End If

                    lOut = True
                    Exit For
                End If
            Next

            If Not lOut Then
                MessageBox.modMessageBox.Show(Form, "No Company File found for Pay Group Batch [" & cBatch & "]")
                Return False
            End If

            ListUse = Nothing
            Return True
        End If

        ' In the default mode, only the first company file is considered.
        If ListUse.CompanyFiles.Count = 0 Then
            MessageBox.modMessageBox.Show(Form, "No Company Files have been set up")
            Return False
        End If

        If ListUse.CompanyFiles(0).CompanyFile = "" Then
            MessageBox.modMessageBox.Show(Form, "No Company File has been specified for [" & GarviDex.GetFullSiteName(ListUse.CompanyFiles(0).SiteName) & "] in the payroll settings")
            Return False
        End If

        outCoFile = ListUse.CompanyFiles(0).CompanyFile
        ListUse = Nothing
        Return True

    End Function

    ''' <summary>
    ''' Column mappings can be set per staff member and are chosen from a list rather than typed.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Job Titles"

        Return "Job Title"

    End Function

    Public Function CentralisedPayrollButtonText(ByVal ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText

        Dim out As String

        If ForPartPeriod = False Then
            out = "Load Pay Run"
        Else
            out = "Import Pay Run for Part Period"

        End If

        Return out

    End Function

    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType

        Return "API"

    End Function

    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton

        Return True

    End Function

    ''' <summary>
    ''' Returns an empty title and leaves FreeText as passed in.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle

        Return ""

    End Function


    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList

        Return True

    End Function

    ''' <summary>
    ''' Loads leave categories as the accrual choices into outAccruals. It uses the UserID stored by
    ''' an earlier call rather than a parameter.
    ''' </summary>
    Public Function RefreshAccrualsList(ByVal Form As System.Windows.Forms.Form, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal SiteName As String, ByRef outAccruals As System.Collections.Generic.List(Of WelroDex.Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList

        Dim outError As String
        Dim CoFile As String

        Form.Enabled = False
        Form.UseWaitCursor = True

        outError = ""
        CoFile = ""

        If Me.GetCompanyFileForMapping(Form, Mappings, SiteName, CoFile) = False Then GoTo ErrorExit

        outError = SetCompanyInfo(Form, Me.UserID, CoFile, Mappings.UseManualXeroAuth)

        If outError <> "" Then
            GoTo ErrorExit
        End If

        ' Failures here are shown in a message box; the earlier exits either showed their own
        ' message or none.
        If WelroDex.KeyPay.modKeyPay.GetLeaveCats(Form, outAccruals, outError) = False Then
            MessageBox.modMessageBox.Show(Form, outError, "KeyPay")
            GoTo ErrorExit
        End If

        Form.UseWaitCursor = False
        Form.Enabled = True

        Return True

ErrorExit:

        Form.UseWaitCursor = False
        Form.Enabled = True
        Return False

    End Function


End Class
End Namespace
