' Collects one pay period's timesheet hours per employee and sends them to Xero Payroll as
' timesheets, leave applications and, optionally, pay-template earnings rates. Start_Next_Store
' resets the per-store state and loads the pay and tracking categories. Write_Timesheet is then
' called once per hour entry; it finds or creates an employee entry and folds the hours into a
' per-day grid keyed by resolved earnings rate and tracking ID. Finish_Current_Store reads
' existing Xero timesheets, leave and base rates so that posts update rather than duplicate. It
' then has each employee entry render XML through GetPost and posts the results, either per
' employee or in one batch. When the Xero version is NZ, the JSON module does the loading and
' posting instead.
Imports System.Xml

Namespace WelroDex
''' <summary>
''' All per-store state lives in the fields below. Initialise must run before Write_Timesheet,
''' because the day index and rate date are both derived from mvarWeekEndDate. Start_Next_Store must
''' run before Write_Timesheet, because it sets mvarIsWeekly, clears mvarLines and fills the
''' category lists that AddMap resolves against.
''' </summary>
Public Class clDB_Xero_Api
    Implements PayrollExporter.IAppInfo

    ''' <summary>
    ''' One accumulator per staff code and external payroll code pair, created by FindOrCreate.
    ''' Finish_Current_Store fills in the existing-record fields from Xero. GetPost then turns the
    ''' Map entries into XML.
    ''' </summary>
    Public Class clEmpLines
        Public StaffCode As String
        Public ExternalPayrollCode As String
        ''' <summary>
        ''' Set only when FindOrCreate creates the entry. Later hour entries for the same person do
        ''' not change it. GetPost writes it as the rate of the base earnings line.
        ''' </summary>
        Public BaseHourlyRate As Single
        ''' <summary>
        ''' Filled in Finish_Current_Store from the Employees response, and only when
        ''' UpdateRatesInXero is on. An empty value makes GetPost skip the base earnings line, or
        ''' fail when rates are being updated.
        ''' </summary>
        Public BaseHourlyEarningsRateID As String
        Public FullName As String
        ''' <summary>
        ''' TimesheetID of the Xero timesheet that already ends on the period end date. When it is
        ''' non-empty, GetPost includes it so that the post updates that timesheet.
        ''' </summary>
        Public ExistingTS As String
        ''' <summary>
        ''' Maps a leave type ID to an existing weekly LeaveApplicationID for the period. Only the
        ''' first application seen for each type is kept. GetPost uses the match to turn a new leave
        ''' application into an update.
        ''' </summary>
        Public ExistingLeave As SortedList(Of String, String)
        Public ExistingLeaveIDs As List(Of String)
        'this maps payroll category to tracking category and hours
        Public Map As List(Of clMap)

        ''' <summary>
        ''' One accumulated timesheet line: a resolved earnings rate plus a tracking ID, with hours
        ''' spread over the days of the period.
        ''' </summary>
        Public Class clMap
            ''' <summary>
            ''' After AddMap it holds the type, a tab, then the resolved category ID. GetPost splits
            ''' on the tab: part 0 tells leave from time worked, and part 1 is the ID sent to Xero.
            ''' </summary>
            Public EarnRate As String
            Public TrackingID As String
            ''' <summary>
            ''' Taken from the AddMap call that created this entry. Later entries that merge into it
            ''' keep this rate even when they pass a different one.
            ''' </summary>
            Public Rate As Single
            ''' <summary>
            ''' Fourteen slots, indexed by day offset 0 to 13 from the period start. Weekly periods
            ''' use only slots 0 to 6.
            ''' </summary>
            Public Hours(13) As Single
            Public ExistingTimesheetLineID As String

            ''' <summary>
            ''' Sums all fourteen slots whether the period is weekly or fortnightly. A weekly entry
            ''' still totals correctly, because AddMap only writes the slots its day index reaches.
            ''' </summary>
            Public Function TotalHours() As Single
                Dim Result As Single = 0
                For Count As Integer = 0 To 13
                    Result += Me.Hours(Count)
                Next
                Return Result
            End Function
        End Class

        ''' <summary>
        ''' Reports whether Value equals the ID of some category. With NoCheck False, a matching
        ''' category counts only if its Type is "LEAVE" when Pay is True, or "TRACKING" when Pay is
        ''' False. A wrong-typed category is skipped rather than failing the search, so a later
        ''' category with the same ID can still match.
        ''' </summary>
        Private Function GetValueCat(Value As String, Cats As List(Of Xero.modXero.clsPayCat), Pay As Boolean, NoCheck As Boolean) As Boolean
            For Count As Integer = 0 To Cats.Count - 1
                If Cats(Count).ID = Value Then
                    If NoCheck = False Then
                        If Cats(Count).Type <> If(Pay = True, "LEAVE", "TRACKING") Then
                            Continue For
                        End If
                    End If
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Resolves Value to a category ID, first as an ID and then as a Name, using the same type
        ''' filter as GetValueCat. On a miss it returns Value unchanged and sets CustomPayItem to
        ''' True. Only CustomPayItem is reset here. CustomTrackItem and ItemPayItemUnits are only
        ''' ever set, so the caller must clear them beforehand.
        ''' </summary>
        Private Function GetCat(Value As String, Cats As List(Of Xero.modXero.clsPayCat), Pay As Boolean, NoCheck As Boolean, ByRef CustomPayItem As Boolean, ByRef CustomTrackItem As Boolean, ByRef ItemPayItemUnits As String) As String
            CustomPayItem = False
            ' A match by ID returns at once. The RateType checks below therefore apply only to
            ' categories found by Name.
            If GetValueCat(Value, Cats, Pay, NoCheck) = True Then
                Return Value
            End If
            For Count As Integer = 0 To Cats.Count - 1
                If Cats(Count).Name = Value Then
                    If NoCheck = False Then
                        If Cats(Count).Type <> If(Pay = True, "LEAVE", "TRACKING") Then
                            Continue For
                        End If
                    End If
                    ' A BLANK rate type flags the category through CustomTrackItem. The ID is
                    ' still returned, and AddMap decides what to do with it.
                    If Cats(Count).RateType.ToUpper() = "BLANK" Then
                        CustomTrackItem = True
                    ElseIf Cats(Count).RateType.ToUpper() = "USER ENTERS" Then
                        ItemPayItemUnits = Cats(Count).TypeOfUnits
                    End If
                    Return Cats(Count).ID
                End If
            Next
            ' Neither an ID nor a Name matched. The raw value comes back, and the flag tells the
            ' caller it is not a known category.
            CustomPayItem = True
            Return Value
        End Function

        ''' <summary>
        ''' Validates one hour entry against the categories and merges it into Map. It returns False
        ''' with a message in outError when the earnings rate or tracking category cannot be
        ''' resolved. It returns True after adding the hours to an existing line or creating a new
        ''' one. DayIndex must fall within 0 to 13, the bounds of clMap.Hours.
        ''' </summary>
        Public Function AddMap(DayIndex As Integer, TimesheetDate As Date, Job As String, EarnRate As String, TrackingID As String, Hours As Single, Rate As Single, PayCats As List(Of Xero.modXero.clsPayCat), TrackCats As List(Of Xero.modXero.clsPayCat), ByRef outError As String) As Boolean
            Dim Bits() As String
            Dim IsLeave As Boolean
            Dim CustomPayItem As Boolean
            Dim CustomTrackItem As Boolean
            Dim ItemPayItemUnits As String
            Dim OrigTrackingID As String
            Dim EarnRateID As String

            ' EarnRate must have the form type, tab, code. A first part of "LEAVE" marks leave,
            ' which changes the type filter used when resolving the code.
            Bits = EarnRate.Split(vbTab)
            IsLeave = (Bits(0) = "LEAVE")

            ' These flags are ByRef outputs of GetCat, which does not clear the last two itself.
            ' They are reset here so that a previous entry's values cannot leak into this one.
            CustomPayItem = False
            CustomTrackItem = False
            ItemPayItemUnits = ""
            OrigTrackingID = TrackingID
            ' Without a tab there is no code to resolve, and Bits(1) below would not exist.
            If Bits.Count <= 1 Then
                outError = "8207 - Invalid Earn Rate: " & Me.FullName
                Return False
            End If
            ' The pay category is resolved by ID or Name with type checking on. The three failure
            ' cases below follow from which flag GetCat set: unknown category, BLANK rate type, or
            ' a user-entered unit other than hours.
            EarnRateID = GetCat(Bits(1), PayCats, IsLeave, False, CustomPayItem, CustomTrackItem, ItemPayItemUnits)
            If CustomPayItem = True Then
                outError = "Xero Payroll Category: " & Bits(1) & " doesn't exist against " & Me.FullName
                Return False
            ElseIf CustomTrackItem = True Then
                outError = "Xero Payroll Category: " & Bits(1) & " isn't editable so a tracking category pay item cannot be matched against " & Me.FullName & ". Please use a user entered pay item."
                Return False
            ElseIf ItemPayItemUnits <> "" Then
                ' The comparison ignores case and surrounding spaces, so "hours" and " Hours " are
                ' both accepted.
                If ItemPayItemUnits.ToUpper().Trim() <> "HOURS" Then
                    outError = "Xero Payroll Category: " & Bits(1) & " requires entry of " & ItemPayItemUnits & " which is not currently supported. Only Units of Hours are available"
                    Return False
                End If
            End If
            'keep the type and use the id of the payroll category
            EarnRate = Bits(0) & vbTab & EarnRateID
            ' The tracking value is resolved with NoCheck True, so a category of any type can
            ' match by ID or Name. Only the not-found flag is checked afterwards.
            TrackingID = GetCat(TrackingID, TrackCats, IsLeave, True, CustomPayItem, CustomTrackItem, ItemPayItemUnits)
            If CustomPayItem = True Then
                ' The message differs by whether a tracking value was supplied. With none, it
                ' names the date, category and job so the user can find the timesheet column that
                ' produced the entry.
                If OrigTrackingID = "" Then
                    outError = "Invalid Timesheet Column Value For " & TimesheetDate.ToString("dd/MM/yyyy") & " - " & Bits(1) & " - " & Job & " against " & Me.FullName
                Else
                    outError = "Mapped Xero Tracking Category with an existing id: " & OrigTrackingID & " doesn't exist against " & Me.FullName
                End If
                Return False
            End If
            Dim NewMap As clMap

            ' Entries with the same resolved rate and tracking ID merge into one line. For
            ' example, 4 hours and then 3.5 hours on day 2 for the same pair leave Hours(2) at
            ' 7.5.
            For Count As Integer = 0 To Me.Map.Count - 1
                If Me.Map(Count).EarnRate = EarnRate Then
                    If Me.Map(Count).TrackingID = TrackingID Then
                        Me.Map(Count).Hours(DayIndex) += Hours
                        Return True
                    End If
                End If
            Next

            'not yet mapped (and accumulated) - so add it
            NewMap = New clMap
            ' The first entry for a new pair sets the line's rate. Only this entry's day slot is
            ' filled; the others stay zero.
            NewMap.EarnRate = EarnRate
            NewMap.TrackingID = TrackingID
            NewMap.Rate = Rate
            NewMap.Hours(DayIndex) = Hours
            Me.Map.Add(NewMap)
            Return True
        End Function

        ''' <summary>
        ''' Renders this employee's Map as Xero XML fragments. It produces one Timesheet element for
        ''' all non-leave lines, one LeaveApplication string per leave line, and an Employee pay
        ''' template listing earnings rates. It returns False only when rates are being updated and
        ''' no base hourly earnings rate ID is known. Otherwise it returns True, with empty outputs
        ''' where there was nothing to send.
        ''' </summary>
        Public Function GetPost(StartDate As Date, EndDate As Date, Mappings As clGlobalSettings.MyobSettings, IsWeekly As Boolean, ByRef outTimesheets As String, ByRef outLeave() As String, ByRef outPayTemplates As String, ByRef outError As String) As Boolean
            Dim strPost As String
            Dim strPayTemplate As String
            Dim BaseRateOnLine As Boolean
            Dim Count As Integer
            Dim TS As Integer
            Dim FirstDay As Integer
            Dim LastDay As Integer
            Dim LastIndex As Integer
            Dim EarnRate As String

            strPost = ""
            strPayTemplate = ""

            ' An employee without a base rate ID is only an error when rates are being updated.
            ' Otherwise the pay template simply gets no base line.
            If Me.BaseHourlyEarningsRateID = "" Then
                If Mappings.UpdateRatesInXero = True Then
                    outError = Me.FullName & " has no base hourly earnings rate in Xero"
                    Return False
                End If
            Else
                BaseRateOnLine = False
                ' With the override setting on, a timesheet line already using the base rate ID
                ' supplies that rate from its own Rate. The separate base line is then left out,
                ' so the template does not list the base rate twice.
                If _comodFiles.GarviDex.Custom.OverrideBaseHourlyInXero = True Then
                    'the base hourly rate will come from a timesheet line instead
                    For Count = 0 To Me.Map.Count - 1
                        If Me.Map(Count).EarnRate.Split(vbTab)(0) <> "LEAVE" Then
                            If Me.Map(Count).EarnRate.Split(vbTab)(1) = Me.BaseHourlyEarningsRateID Then
                                BaseRateOnLine = True
                                Exit For
                            End If
                        End If
                    Next
                End If
                If BaseRateOnLine = False Then
                    strPayTemplate = "<EarningsLine><EarningsRateID>" & Me.BaseHourlyEarningsRateID & "</EarningsRateID><RatePerUnit>" & CStr(Me.BaseHourlyRate) & "</RatePerUnit></EarningsLine>"
                End If
            End If

            ' Reset so the array is created on the first leave line and grown on each one after.
            outLeave = Nothing
            For Count = 0 To Me.Map.Count - 1
                If Me.Map(Count).EarnRate.Split(vbTab)(0) = "LEAVE" Then
                    'a leave entry - from the first to the last day with hours
                    FirstDay = If(IsWeekly = True, 6, 13)
                    LastDay = 0
                    LastIndex = If(IsWeekly = True, 6, 13)
                    For TS = 0 To LastIndex
                        If Me.Map(Count).Hours(TS) = 0.0 Then
                            Continue For
                        End If
                        If TS > LastDay Then
                            LastDay = TS
                        End If
                        If TS < FirstDay Then
                            FirstDay = TS
                        End If
                    Next
                    ' The array grows by one slot per leave line. ReDim Preserve keeps the earlier
                    ' applications.
                    If outLeave Is Nothing Then
                        ReDim outLeave(0)
                    Else
                        ReDim Preserve outLeave(outLeave.Count)
                    End If

                    ' The units are the line's total hours rounded to 4 places. The title is the
                    ' current time, and the single leave period ends on the pay period end date.
                    ' LeaveApplicationID is included only when ExistingLeave holds this leave
                    ' type, which makes the post an update of that application.
                    outLeave(outLeave.Count - 1) = "<LeaveApplication>" &
                        If(Me.ExistingLeave.Count > 0 AndAlso Me.ExistingLeave.ContainsKey(Me.Map(Count).EarnRate.Split(vbTab)(1)), "<LeaveApplicationID>" & Me.ExistingLeave(Me.Map(Count).EarnRate.Split(vbTab)(1)) & "</LeaveApplicationID>", "") &
                        "<EmployeeID>" & Me.ExternalPayrollCode &
                        "</EmployeeID><LeaveTypeID>" & Me.Map(Count).EarnRate.Split(vbTab)(1) &
                        "</LeaveTypeID><LeavePeriods><LeavePeriod><PayPeriodEndDate>" & Format(EndDate, "yyyy-MM-dd") &
                        "</PayPeriodEndDate><NumberOfUnits>" & CStr(Math.Round(Me.Map(Count).TotalHours, 4)) &
                        "</NumberOfUnits></LeavePeriod></LeavePeriods><Title>" & Format(Now, "yyyy-MM-dd HH:mm") &
                        "</Title><StartDate>" & Format(StartDate.AddDays(FirstDay), "yyyy-MM-dd") &
                        "</StartDate><EndDate>" & Format(StartDate.AddDays(LastDay), "yyyy-MM-dd") &
                        "</EndDate></LeaveApplication>"
                Else
                    'a single line of timesheets for the person against the earnrate
                    strPost &= "<TimesheetLine><EarningsRateID>" & Me.Map(Count).EarnRate.Split(vbTab)(1) & "</EarningsRateID>" &
                        If(Me.Map(Count).TrackingID = "", "", "<TrackingItemID>" & Me.Map(Count).TrackingID & "</TrackingItemID>") &
                        "<NumberOfUnits>"
                    ' Xero expects one NumberOfUnit per day of the period: 7 entries for weekly
                    ' and 14 for fortnightly. Days without hours are written as zero.
                    LastIndex = If(IsWeekly = True, 6, 13)
                    For TS = 0 To LastIndex
                        strPost &= "<NumberOfUnit>" & CStr(Math.Round(Me.Map(Count).Hours(TS), 4)) & "</NumberOfUnit>"
                    Next
                    strPost &= "</NumberOfUnits></TimesheetLine>"

                    ' A pay-template line is added for every non-base earnings rate. The base rate
                    ' gets a line here only when the override setting is on, because otherwise the
                    ' dedicated base line above already covers it.
                    EarnRate = Me.Map(Count).EarnRate.Split(vbTab)(1)
                    If EarnRate <> Me.BaseHourlyEarningsRateID OrElse _comodFiles.GarviDex.Custom.OverrideBaseHourlyInXero = True Then
                        strPayTemplate &= "<EarningsLine><EarningsRateID>" & EarnRate & "</EarningsRateID><RatePerUnit>" & CStr(Math.Round(Me.Map(Count).Rate, 4)) & "</RatePerUnit></EarningsLine>"
                    End If
                End If
            Next

            ' Employees with only leave, or nothing at all, get no timesheet. The pay template is
            ' returned only when leave exists, so an employee with no lines produces all-empty
            ' outputs.
            If strPost = "" Then
                outTimesheets = ""
                outPayTemplates = ""
                If outLeave IsNot Nothing Then
                    outPayTemplates = "<Employee><EmployeeID>" & Me.ExternalPayrollCode & "</EmployeeID><PayTemplate><EarningsLines>" & strPayTemplate & "</EarningsLines></PayTemplate></Employee>"
                End If
                Return True
            End If

            ' The timesheet start date is derived from EndDate minus 6 or 13 days, not from the
            ' StartDate argument. The status defaults to DRAFT when the mappings leave it blank.
            outTimesheets = "<Timesheet>" &
                If(Me.ExistingTS = "", "", "<TimesheetID>" & Me.ExistingTS & "</TimesheetID>") &
                "<EmployeeID>" & Me.ExternalPayrollCode &
                "</EmployeeID><StartDate>" & Format(EndDate.AddDays(If(IsWeekly = True, -6, -13)), "yyyy-MM-dd") &
                "</StartDate><EndDate>" & Format(EndDate, "yyyy-MM-dd") &
                "</EndDate><Status>" & If(Mappings.TimesheetStatus = "", "DRAFT", Mappings.TimesheetStatus) &
                "</Status><TimesheetLines>" & strPost &
                "</TimesheetLines></Timesheet>"

            outPayTemplates = "<Employee><EmployeeID>" & Me.ExternalPayrollCode & "</EmployeeID><PayTemplate><EarningsLines>" & strPayTemplate & "</EarningsLines></PayTemplate></Employee>"
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Name and external code pair, used only by the duplicate-code check in Finish_Current_Store.
    ''' </summary>
    Public Class EmployeeDetail
        Public Name As String
        Public ExternalPayrollCode As String

        Public Sub New(Name As String, ExternalPayrollCode As String)
            Me.Name = Name
            Me.ExternalPayrollCode = ExternalPayrollCode
        End Sub
    End Class


    ''' <summary>
    ''' The login, password and login file path come from Start_Next_Store. They are handed to
    ''' SetLoginDetails before any Xero call.
    ''' </summary>
    Private mvarXeroLogin As String
    Private mvarXeroPassword As String
    Private mvarXeroLoginFilePath As String
    ''' <summary>
    ''' Pay period end date from Initialise. Every period start is derived from it as 6 days earlier
    ''' for weekly periods and 13 for fortnightly.
    ''' </summary>
    Private mvarWeekEndDate As Date
    ''' <summary>
    ''' Set per store by Start_Next_Store. It decides 7 or 14 day periods throughout.
    ''' </summary>
    Private mvarIsWeekly As Boolean
    ''' <summary>
    ''' Employee accumulators for the current store. Start_Next_Store replaces the list, so hours
    ''' never carry over between stores.
    ''' </summary>
    Private mvarLines As List(Of clEmpLines) = New List(Of clEmpLines)
    Private mvarForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Progress callback from UpdateProgressInternally. Finish_Current_Store invokes it once per
    ''' employee, so it must be set before that call.
    ''' </summary>
    Private mvarChangeProgress As PayrollExporter.delChangeProgress
    ''' <summary>
    ''' Set by Start_Next_Store and Finish_Current_Store. Write_Timesheet uses it to find the
    ''' company file's default job number.
    ''' </summary>
    Private mvarSiteName As String = ""

    ''' <summary>
    ''' Undoes the wait state put on the host form: re-enables it and clears the wait cursor. It is
    ''' called before each failure return in the export path, and does nothing when no form was
    ''' given.
    ''' </summary>
    Private Sub UnfreezeScreen()
        If Me.mvarForm IsNot Nothing Then
            Me.mvarForm.UseWaitCursor = False
            Me.mvarForm.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Looks up an employee by staff code and external payroll code together and returns the index
    ''' in mvarLines. A new entry is appended when no pair matches. The name and base rate are
    ''' stored only on creation.
    ''' </summary>
    Public Function FindOrCreate(StaffCode As String, ExternalPayrollCode As String, FullName As String, BaseHourlyRate As Single) As Integer
        Dim EmpLine As clEmpLines

        For Count As Integer = 0 To Me.mvarLines.Count - 1
            If Me.mvarLines(Count).StaffCode = StaffCode Then
                If Me.mvarLines(Count).ExternalPayrollCode = ExternalPayrollCode Then
                    Return Count
                End If
            End If
        Next

        EmpLine = New clEmpLines
        EmpLine.StaffCode = StaffCode
        EmpLine.ExternalPayrollCode = ExternalPayrollCode
        EmpLine.FullName = FullName
        EmpLine.BaseHourlyRate = BaseHourlyRate
        Me.mvarLines.Add(EmpLine)
        Return Me.mvarLines.Count - 1
    End Function

    ''' <summary>
    ''' Fixed title string returned to the host through the interface.
    ''' </summary>
    Public ReadOnly Property App_Title As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return "START User Manual"
        End Get
    End Property

    ''' <summary>
    ''' Reports that this exporter does not use a direct connection.
    ''' </summary>
    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return False
    End Function

    ''' <summary>
    ''' Stores the host form and the pay period end date. Both are read later by Write_Timesheet,
    ''' Finish_Current_Store and UnfreezeScreen.
    ''' </summary>
    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        'set global setting for Pay period end date
        Me.mvarForm = Form
        Me.mvarWeekEndDate = PeriodEndDate

        Return True
    End Function


    ''' <summary>
    ''' The transaction hooks do nothing. All posting happens in Finish_Current_Store.
    ''' </summary>
    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Accepts one hour entry for one staff member and day. It derives the rate date, day index and
    ''' job code, then delegates the category resolution and accumulation to AddMap. Only the
    ''' category, date, hours, rate and job arguments are used; the rest of the parameter list comes
    ''' from the interface.
    ''' </summary>
    Public Function Write_Timesheet(RegisteredLicensee As String, RegisteredStore As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffEnt As ObsaTo.Core.StaffListItem, payDetUse As ObsaTo.Core.PayDetails, Rate As Single, Multiplier As Single, FixedRate As Single, EmpRecID As String, PayrollCategory As String, TimesheetDate As Date, Hours As Single, ColumnNameOrAlias As String, ColumnName As String, PayrollCodeFromBackEnd As String, Department As String, Allowance As String, Job1 As String, Job2 As String, ReallocatedFrom As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Timesheet
        Dim RateDate As Date
        Dim StartDate As Date
        Dim FromI As Integer
        Dim DayIndex As Integer
        Dim dateDiff As TimeSpan
        Dim JobNumber As String
        Dim Success As Boolean
        Dim CompanyFileIndex As Integer
        Dim actualRateChange As modEnums.enmActualRateChange
        Dim RateError As String

        ' By default the base rate is read as at the period start.
        RateDate = mvarWeekEndDate.AddDays(If(mvarIsWeekly = True, -6, -13))

        'the rate is taken at the end of the period if it changes from the start of this pay period
        If _comodFiles.PayLevels.Count > 0 Then
            ' Only the first pay level's setting is consulted. With START_OF_THIS_PAY_PERIOD, the
            ' rate is read at the period end date instead.
            actualRateChange = _comodFiles.PayLevels(0).ActualRateChange
            If actualRateChange = modEnums.enmActualRateChange.START_OF_THIS_PAY_PERIOD Then
                RateDate = mvarWeekEndDate
            End If
        End If

        RateError = ""
        ' The employee entry is found or created before the external code check below.
        FromI = Me.FindOrCreate(StaffEnt.Code, StaffEnt.ExternalPayrollCode, StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, True, True, False, False, False, False), StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(StaffEnt, RateDate, payDetUse, _comodFiles.GarviDex, True, RateError))
        ' Blank or whitespace-only external codes are rejected, because Xero records are matched
        ' on this code as EmployeeID.
        If String.IsNullOrEmpty(StaffEnt.ExternalPayrollCode) = True OrElse StaffEnt.ExternalPayrollCode.Trim() = "" Then
            outError = "No external payroll code has been set for " & StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName("", StaffEnt, True, False, False, True, False, False, False, False) & "."
            UnfreezeScreen()
            Return False
        End If

        ' The day index is whole days from the period start. With a fortnightly period ending on
        ' the 14th, the start is the 1st, so a timesheet dated the 3rd gives DayIndex 2.
        StartDate = mvarWeekEndDate.AddDays(If(mvarIsWeekly = True, -6, -13))
        ' Round-tripping through ToShortDateString drops the time of day, so an entry at 23:00
        ' still counts on its own date.
        dateDiff = CDate(TimesheetDate.ToShortDateString) - CDate(StartDate.ToShortDateString)
        DayIndex = dateDiff.Days

        ' The job code becomes the tracking value. Job1 is used when set, then the job number of
        ' the company file for the current site, then the default job code from the mappings.
        JobNumber = Job1
        If JobNumber = "" Then
            CompanyFileIndex = Mappings.IndexOfCompanyFile(mvarSiteName)
            If CompanyFileIndex <> -1 AndAlso Mappings.CompanyFiles(CompanyFileIndex).JobNumber <> "" Then
                JobNumber = Mappings.CompanyFiles(CompanyFileIndex).JobNumber
            Else
                JobNumber = Mappings.DefaultJobCode
            End If
        End If

        ' The tracking argument receives the resolved JobNumber, while Job1 is passed only for the
        ' error message. AddMap's result and outError are returned as they stand.
        Success = mvarLines(FromI).AddMap(DayIndex, TimesheetDate, Job1, PayrollCategory, JobNumber, Hours, Rate, mvarPayCats, mvarTrackingCategories, outError)
        Return Success

    End Function

    ''' <summary>
    ''' Encodes a string for a query string. ASCII digits and letters pass through, a space becomes
    ''' "+", and every other character becomes "%" followed by its hex code, padded to at least two
    ''' digits. For example, "a=b (" becomes "a%3Db+%28".
    ''' </summary>
    Public Function UrlEncode(ToEncode As String) As String
        Dim Result As String = ""
        Dim ThisChar As String
        Dim ThisCharInt As Integer
        Dim Temp As String = ToEncode
        Dim Count As Integer = 0

        While Count < Temp.Length
            ThisChar = Temp(Count)
            ThisCharInt = Asc(ThisChar)
            If (ThisCharInt >= 48 AndAlso ThisCharInt <= 57) OrElse (ThisCharInt >= 65 AndAlso ThisCharInt <= 90) OrElse (ThisCharInt >= 97 AndAlso ThisCharInt <= 122) Then
                'fine
                Result &= ThisChar
            ElseIf ThisCharInt = 32 Then
                Result &= "+"
            Else
                'special char - encode
                Result &= "%" & Hex(ThisCharInt).PadLeft(2, "0"c)
            End If
            ' The loop steps one character at a time. Each character is handled independently, so
            ' a multi-character sequence is never encoded as a unit.
            Count += 1
        End While
        Return Result
    End Function

    ''' <summary>
    ''' Only stores the callback for later use by Finish_Current_Store.
    ''' </summary>
    Public Function UpdateProgressInternally(ByRef ChangeProgress As PayrollExporter.delChangeProgress, FullSiteName As String) As Boolean Implements PayrollExporter.IAppInfo.UpdateProgressInternally
        Me.mvarChangeProgress = ChangeProgress
        Return True
    End Function

    ''' <summary>
    ''' Sends everything accumulated for the store to Xero. It returns True without posting when
    ''' Success is False. On any API or lookup failure, it unfreezes the form and returns False with
    ''' outError set.
    ''' </summary>
    Public Function Finish_Current_Store(SiteName As String, FullSiteName As String, RunningParallel As Boolean, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, useSubmit As clSubmitted, Success As Boolean, ComparisonOnly As Boolean, Departments As clDepartments, Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        Dim StartDate As Date
        Dim ResponseContent As String

        If Success = True Then
            ' Stored here as well as in Start_Next_Store.
            mvarSiteName = SiteName

            'mvarWeekEndDate is the pay end date
            StartDate = mvarWeekEndDate.AddDays(If(mvarIsWeekly = True, -6, -13))

            ' Login details are set again and the version is checked only once per session,
            ' because the NZ and non-NZ paths below use different modules.
            XeroJSON.modXero.SetLoginDetails(mvarForm, PayrollFormat, SiteName, mvarXeroLogin, mvarXeroPassword, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, mvarXeroLoginFilePath)
            If XeroJSON.modXero.CheckedVersion = False Then
                ResponseContent = ""
                XeroJSON.modXero.CheckXeroVersion(mvarForm, PayrollFormat, ResponseContent)
            End If

            ' For NZ, the JSON module takes the accumulated lines and does all the posting. The
            ' jump to Skipout bypasses the rest of the method.
            If XeroJSON.modXero.Version = XeroJSON.modXero.enumXeroVersion.NZ Then
                'so NZ is done now - timesheets only
                If XeroJSON.modXero.ProcessTimesheets(mvarForm, PayrollFormat, Mappings, mvarLines, "WEEK", FullSiteName, mvarWeekEndDate, mvarIsWeekly, mvarChangeProgress, outError) = False Then
                    UnfreezeScreen()
                    Return False
                End If
                GoTo Skipout
            Else
                Dim ExistingTimesheetsTemp As XmlNodeList = Nothing

                ' Fetches timesheets ending on the period end date. The filter is URL-encoded
                ' because it contains "=", "(" and ",".
                If Xero.modXero.GetAPIResponse(mvarForm, PayrollFormat, "GET", ExistingTimesheetsTemp, "Timesheets", "?where=" & UrlEncode("EndDate==DateTime(" & Format(mvarWeekEndDate, "yyyy,MM,dd") & ")"), False, outError, False) = False Then
                    UnfreezeScreen()
                    Return False
                End If

                ' Each existing timesheet's ID is stored on every line with the matching external
                ' code, so that GetPost posts updates.
                For Count As Integer = 0 To ExistingTimesheetsTemp.Count - 1
                    Dim EmployeeID As String = ""
                    Dim TimesheetID As String = ""
                    If Xero.modXero.DrillXMLValue(outError, EmployeeID, ExistingTimesheetsTemp(Count).ChildNodes, "EmployeeID") = False Then
                        UnfreezeScreen()
                        Return False
                    End If
                    If Xero.modXero.DrillXMLValue(outError, TimesheetID, ExistingTimesheetsTemp(Count).ChildNodes, "TimesheetID") = False Then
                        UnfreezeScreen()
                        Return False
                    End If
                    For Count2 As Integer = 0 To Me.mvarLines.Count - 1
                        If Me.mvarLines(Count2).ExternalPayrollCode = EmployeeID Then
                            Me.mvarLines(Count2).ExistingTS = TimesheetID
                        End If
                    Next
                Next

                'we have timesheets now
                'lets get some leave
                Dim ExistingLeaveTemp As XmlNodeList = Nothing

                ' Fetches leave applications whose start and end match this period exactly. Only
                ' those can be reused by ID.
                If Xero.modXero.GetAPIResponse(mvarForm, PayrollFormat, "GET", ExistingLeaveTemp, "LeaveApplications", "?where=" & UrlEncode("StartDate==DateTime(" & Format(StartDate, "yyyy,MM,dd") & ")&&EndDate==DateTime(" & Format(mvarWeekEndDate, "yyyy,MM,dd") & ")"), False, outError, False) = False Then
                    UnfreezeScreen()
                    Return False
                End If

                For Count As Integer = 0 To ExistingLeaveTemp.Count - 1
                    Dim LeaveApplicationID As String = ""
                    Dim LeaveTypeID As String = ""
                    Dim EmployeeID As String = ""
                    Dim PayPeriodType As String = ""
                    If Xero.modXero.DrillXMLValue(outError, LeaveApplicationID, ExistingLeaveTemp(Count).ChildNodes, "LeaveApplicationID") = False Then
                        UnfreezeScreen()
                        Return False
                    End If
                    If Xero.modXero.DrillXMLValue(outError, LeaveTypeID, ExistingLeaveTemp(Count).ChildNodes, "LeaveTypeID") = False Then
                        UnfreezeScreen()
                        Return False
                    End If
                    If Xero.modXero.DrillXMLValue(outError, EmployeeID, ExistingLeaveTemp(Count).ChildNodes, "EmployeeID") = False Then
                        UnfreezeScreen()
                        Return False
                    End If

                    ResponseContent = ""
                    ' PayPeriodType is optional. Its lookup error goes into a scratch string and a
                    ' missing value leaves it empty, which fails the "WEEK" test below.
                    Xero.modXero.DrillXMLValue(ResponseContent, PayPeriodType, ExistingLeaveTemp(Count).ChildNodes, "PayPeriodType")

                    'if it's a week thing
                    If PayPeriodType.StartsWith("WEEK") = True Then
                        For Count2 As Integer = 0 To Me.mvarLines.Count - 1
                            If Me.mvarLines(Count2).ExternalPayrollCode = EmployeeID Then
                                ' The first application per leave type wins, which keeps Add from
                                ' throwing on a duplicate key.
                                If Me.mvarLines(Count2).ExistingLeave.ContainsKey(LeaveTypeID) = False Then
                                    Me.mvarLines(Count2).ExistingLeave.Add(LeaveTypeID, LeaveApplicationID)
                                End If
                            End If
                        Next
                    End If
                Next


                'spit it out in lines
                Dim strTimesheet As String = ""
                Dim strLeave() As String = Nothing
                Dim strPayTemplate As String = ""
                ' Two accumulators with the same external code would post competing records for
                ' one Xero employee, so the whole store stops with both names in the message.
                Dim Employees As New List(Of EmployeeDetail)
                For Count As Integer = 0 To Me.mvarLines.Count - 1
                    For Count2 As Integer = 0 To Employees.Count - 1
                        If Employees(Count2).ExternalPayrollCode = Me.mvarLines(Count).ExternalPayrollCode Then
                            outError = "Duplicate code for " & Me.mvarLines(Count).FullName & ": " & Employees(Count2).Name
                            UnfreezeScreen()
                            Return False
                        End If
                    Next
                    Employees.Add(New EmployeeDetail(Me.mvarLines(Count).FullName, Me.mvarLines(Count).ExternalPayrollCode))
                Next

                ' Base hourly earnings rate IDs are read from Xero only when pay rates are going
                ' to be updated. GetPost needs them to build the base line.
                If Mappings.UpdateRatesInXero = True Then
                    Dim EmpRateIDs As XmlNodeList = Nothing
                    If Xero.modXero.GetAPIResponse(mvarForm, PayrollFormat, "GET", EmpRateIDs, "Employees", "", False, outError, False) = False Then
                        UnfreezeScreen()
                        Return False
                    End If

                    For Count As Integer = 0 To EmpRateIDs.Count - 1
                        Dim EmployeeID As String = ""
                        Dim BaseHourlyEarningsRateID As String = ""
                        If Xero.modXero.DrillXMLValue(outError, EmployeeID, EmpRateIDs(Count).ChildNodes, "EmployeeID") = False Then
                            UnfreezeScreen()
                            Return False
                        End If
                        ' A missing base rate field is not an error here. The empty ID makes
                        ' GetPost reject that employee when rates are being updated.
                        If Xero.modXero.DrillXMLValue(outError, BaseHourlyEarningsRateID, EmpRateIDs(Count).ChildNodes, "BaseHourlyEarningsRateID") = False Then
                            BaseHourlyEarningsRateID = ""
                        End If
                        For Count2 As Integer = 0 To Me.mvarLines.Count - 1
                            If Me.mvarLines(Count2).ExternalPayrollCode = EmployeeID Then
                                Me.mvarLines(Count2).BaseHourlyEarningsRateID = BaseHourlyEarningsRateID
                                ' Only the first line with this external code is updated. The
                                ' duplicate check above ensures there is at most one.
                                Exit For
                            End If
                        Next
                    Next
                End If

                'we have timesheets and leave for those employees
                'loop through each employee and send that line of data for them
                For Count As Integer = 0 To Me.mvarLines.Count - 1
                    ' The percentage counts completed employees. The third of four reports 75, and
                    ' the last always reports 100.
                    mvarChangeProgress.Invoke(FullSiteName, CInt(((Count + 1) / Me.mvarLines.Count) * 100))

                    ' Per-employee fragments from GetPost are either posted at once or merged into
                    ' the store-wide strings, depending on CreateXeroEntriesIndividually.
                    Dim strTimesheet_separate As String = ""
                    Dim strLeave_separate() As String = Nothing
                    Dim strPayTemplate_separate As String = ""

                    'we post timesheets for that person for that pay period
                    If Me.mvarLines(Count).GetPost(StartDate, mvarWeekEndDate, Mappings, mvarIsWeekly, strTimesheet_separate, strLeave_separate, strPayTemplate_separate, outError) = False Then
                        UnfreezeScreen()
                        Return False
                    End If
                    ' Individual mode sends separate requests for each employee, so a failure
                    ' names that employee and stops before later employees are sent.
                    If Mappings.CreateXeroEntriesIndividually = True Then
                        If strTimesheet_separate <> "" Then
                            ResponseContent = ""
                            If Xero.modXero.PostAPIMessage(mvarForm, PayrollFormat, "Timesheets", "<Timesheets>" & strTimesheet_separate & "</Timesheets>", False, ResponseContent, outError, False, False) = False Then
                                outError = "Error Processing Timesheet for " & Me.mvarLines(Count).ExternalPayrollCode & Me.mvarLines(Count).FullName & ": " & outError
                                UnfreezeScreen()
                                Return False
                            End If
                        End If
                        If strLeave_separate IsNot Nothing Then
                            For Count2 As Integer = 0 To strLeave_separate.Count - 1
                                Dim strLeavePost_separate As String = "<LeaveApplications>" & strLeave_separate(Count2) & "</LeaveApplications>"
                                Dim strLeavePostResp_separate As String = ""
                                ResponseContent = ""
                                ' Each leave application goes in its own request. A rejection
                                ' saying approved leave already exists for the dates is ignored,
                                ' and every other rejection stops the export.
                                If Xero.modXero.PostAPIMessage(mvarForm, PayrollFormat, "LeaveApplications", strLeavePost_separate, False, ResponseContent, strLeavePostResp_separate, False, False) = False Then
                                    'if we didn't manage to post the message
                                    If strLeavePostResp_separate.Contains("The employee already has an approved leave for these dates") = False Then
                                        outError = "Error Processing Timesheet for " & Me.mvarLines(Count).ExternalPayrollCode & Me.mvarLines(Count).FullName & ": " & strLeavePostResp_separate
                                        UnfreezeScreen()
                                        Return False
                                    End If
                                End If
                            Next
                        End If
                        ' Pay templates are posted per employee only when rates are being updated.
                        If Mappings.UpdateRatesInXero = True Then
                            Dim strPayTemplate_separate_full As String = "<Employees>" & strPayTemplate_separate & "</Employees>"
                            Dim strPayTemplatesPostResp_separate As String = ""
                            ResponseContent = ""
                            If Xero.modXero.PostAPIMessage(mvarForm, PayrollFormat, "Employees", strPayTemplate_separate_full, False, ResponseContent, strPayTemplatesPostResp_separate, False, False) = False Then
                                'if we didn't manage to post the message
                                outError = "Error Updating Pay Rates for" & Me.mvarLines(Count).ExternalPayrollCode & Me.mvarLines(Count).FullName & ": " & strPayTemplatesPostResp_separate
                                UnfreezeScreen()
                                Return False
                            End If
                        End If
                    Else
                        'add both these strings onto the main post
                        strTimesheet &= strTimesheet_separate

                        'add strArray onto strLeave() string array
                        If strLeave_separate IsNot Nothing Then
                            ' Appends this employee's leave applications to the store-wide array.
                            ' The array is created on first use, and otherwise grown by ReDim
                            ' Preserve with the new items copied after the existing ones.
                            Dim StartIndex As Integer = 0
                            If strLeave Is Nothing Then
                                ReDim strLeave(strLeave_separate.Count - 1)
                            Else
                                StartIndex = strLeave.Count
                                ReDim Preserve strLeave(StartIndex + strLeave_separate.Count - 1)
                            End If
                            For intCount As Integer = 0 To strLeave_separate.Count - 1
                                strLeave(StartIndex + intCount) = strLeave_separate(intCount)
                            Next
                        End If
                        strPayTemplate &= strPayTemplate_separate
                    End If
                Next

                'for entire site store
                If Mappings.CreateXeroEntriesIndividually = False Then
                    ' In batch mode all timesheets go in one request, and it is skipped when no
                    ' employee produced any.
                    If strTimesheet <> "" Then
                        strTimesheet = "<Timesheets>" & strTimesheet & "</Timesheets>"
                        ResponseContent = ""
                        If Xero.modXero.PostAPIMessage(mvarForm, PayrollFormat, "Timesheets", strTimesheet, False, ResponseContent, outError, False, False) = False Then
                            UnfreezeScreen()
                            Return False
                        End If
                    End If
                    If strLeave IsNot Nothing Then
                        ' Leave applications are still posted one per request in batch mode, so
                        ' the error text can be matched to a single application.
                        For intCount As Integer = 0 To strLeave.Count - 1
                            Dim strLeavePost As String = "<LeaveApplications>" & strLeave(intCount) & "</LeaveApplications>"
                            Dim strLeavePostResp As String = ""
                            ResponseContent = ""
                            If Xero.modXero.PostAPIMessage(mvarForm, PayrollFormat, "LeaveApplications", strLeavePost, False, ResponseContent, strLeavePostResp, False, False) = False Then
                                ' A future-leave rejection is turned into a per-employee summary.
                                ' It lists each employee whose external code appears in the
                                ' response text, with the names of the leave types among that
                                ' employee's lines.
                                If strLeavePostResp.Contains("Leave type is invalid for future leave") = True Then
                                    'we can't apply for leave that is in the future right now
                                    outError = "Leave cannot be posted for the following employees until after they have been paid their over-due leave balances:" & vbCrLf
                                    'instead of one line for each leave line this gives one line for each person
                                    'and what type of leave is preventing it
                                    Dim FoundLeaves As New SortedList(Of String, String)
                                    ' Builds a lookup from leave category ID to name, keeping the
                                    ' first name for each ID.
                                    For Count As Integer = 0 To mvarPayCats.Count - 1
                                        If mvarPayCats(Count).Type = "LEAVE" Then
                                            If FoundLeaves.ContainsKey(mvarPayCats(Count).ID) = False Then
                                                FoundLeaves.Add(mvarPayCats(Count).ID, mvarPayCats(Count).Name)
                                            End If
                                        End If
                                    Next

                                    ' For each employee, the IDs from all Map lines are looked up
                                    ' in the leave table. Only leave types therefore end up in the
                                    ' list, each name once.
                                    For Count As Integer = 0 To Me.mvarLines.Count - 1
                                        Dim FoundLeaves2 As New List(Of String)
                                        For Count2 As Integer = 0 To Me.mvarLines(Count).Map.Count - 1
                                            Dim LeaveTypeID As String = Me.mvarLines(Count).Map(Count2).EarnRate.Split(vbTab)(1)
                                            If FoundLeaves.ContainsKey(LeaveTypeID) = True Then
                                                If FoundLeaves2.Contains(FoundLeaves(LeaveTypeID)) = False Then
                                                    FoundLeaves2.Add(FoundLeaves(LeaveTypeID))
                                                End If
                                            End If
                                        Next

                                        If strLeavePostResp.Contains(Me.mvarLines(Count).ExternalPayrollCode) = True Then
                                            If outError <> "" Then
                                                outError &= vbCrLf
                                            End If
                                            outError &= "- " & Me.mvarLines(Count).FullName & " over-due leave balance for: " & String.Join(", ", FoundLeaves2.ToArray) & "."
                                        End If
                                    Next
                                    UnfreezeScreen()
                                    Return False
                                Else
                                    ' As in individual mode, existing approved leave for the same
                                    ' dates is not treated as a failure.
                                    If strLeavePostResp.Contains("The employee already has an approved leave for these dates") = False Then
                                        'if we didn't manage to post the message
                                        outError = strLeavePostResp
                                        UnfreezeScreen()
                                        Return False
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' The pay templates are sent in one request, only when there is template text
                    ' and rate updating is on.
                    If strPayTemplate <> "" AndAlso Mappings.UpdateRatesInXero = True Then
                        Dim strPayTemplatesFull As String = "<Employees>" & strPayTemplate & "</Employees>"
                        ResponseContent = ""
                        If Xero.modXero.PostAPIMessage(mvarForm, PayrollFormat, "Employees", strPayTemplatesFull, False, ResponseContent, outError, False, False) = False Then
                            UnfreezeScreen()
                            Return False
                        End If
                    End If
                End If
            End If
        End If

' Jump target for the NZ path, which skips all non-NZ posting.
Skipout:

        Return True
    End Function

    ''' <summary>
    ''' Nothing to commit, because posting already happened in Finish_Current_Store.
    ''' </summary>
    Public Function Commit_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Commit_Transaction
        Return True
    End Function

    ''' <summary>
    ''' Prepares a new store. It records the site, period type and login details, discards the
    ''' previous store's employee lines, and loads the pay and tracking categories that
    ''' Write_Timesheet resolves against. It returns False when the category load fails.
    ''' </summary>
    Public Function Start_Next_Store(SiteName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, payUse As clGroups.clPayGroup, FileName As String, UserID As String, Password As String, IsWeekly As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Start_Next_Store
        Dim VersionError As String

        mvarSiteName = SiteName
        mvarIsWeekly = IsWeekly
        Me.mvarXeroLoginFilePath = FileName
        Me.mvarXeroLogin = UserID
        Me.mvarXeroPassword = Password

        ' A fresh list means hours from the previous store cannot be posted again.
        Me.mvarLines = New List(Of clEmpLines)
        XeroJSON.modXero.SetLoginDetails(mvarForm, PayrollFormat, SiteName, mvarXeroLogin, mvarXeroPassword, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, mvarXeroLoginFilePath)

        VersionError = ""
        ' Unlike the other entry points, the version is checked here on every call, whether or not
        ' it was already checked.
        XeroJSON.modXero.CheckXeroVersion(mvarForm, PayrollFormat, VersionError)

        ' The NZ categories come from the JSON module. Each category is copied into the Xero
        ' module's type by Name, Type and ID, so that AddMap and GetCat work with one category
        ' type.
        If XeroJSON.modXero.Version = XeroJSON.modXero.enumXeroVersion.NZ Then
            Dim nzTrackCats As List(Of XeroJSON.modXero.clsPayCat) = New List(Of XeroJSON.modXero.clsPayCat)
            Dim nzPayCats As List(Of XeroJSON.modXero.clsPayCat) = New List(Of XeroJSON.modXero.clsPayCat)
            If XeroJSON.modXero.GetTrackingCategoryAndPayItemDetails(mvarForm, PayrollFormat, SiteName, mvarXeroLogin, mvarXeroPassword, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, mvarXeroLoginFilePath, False, nzTrackCats, nzPayCats, outError) = False Then
                If outError <> "" Then
                    ' On the NZ path, a non-empty error is also shown in a message box before
                    ' returning.
                    MessageBox.modMessageBox.Show(mvarForm, outError)
                End If
                Return False
            End If
            mvarTrackingCategories = New List(Of Xero.modXero.clsPayCat)
            mvarPayCats = New List(Of Xero.modXero.clsPayCat)
            For Count As Integer = 0 To nzTrackCats.Count - 1
                mvarTrackingCategories.Add(New Xero.modXero.clsPayCat(nzTrackCats(Count).Name, nzTrackCats(Count).Type, nzTrackCats(Count).ID))
            Next
            For Count As Integer = 0 To nzPayCats.Count - 1
                mvarPayCats.Add(New Xero.modXero.clsPayCat(nzPayCats(Count).Name, nzPayCats(Count).Type, nzPayCats(Count).ID))
            Next
            Return True
        End If

        ' The non-NZ path fills the shared category fields directly.
        If Xero.modXero.GetTrackingCategoryAndPayItemDetails(mvarForm, PayrollFormat, SiteName, mvarXeroLogin, mvarXeroPassword, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, mvarXeroLoginFilePath, False, mvarTrackingCategories, mvarPayCats, outError) = False Then
            UnfreezeScreen()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Interface stub that returns True without reading anything.
    ''' </summary>
    Public Function Read_Base_Hourly_Name(ByRef outResult As String, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Base_Hourly_Name
        Return True
    End Function

    ''' <summary>
    ''' Interface stub that returns True without reading existing timesheets.
    ''' </summary>
    Public Function Read_Current_Timesheets(CurrentStaff As clDBEmpInfo, PayrollFormat As modEnums.enmPayrollFormat, StartDate As Date, ByRef outResult As clDBTSInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Current_Timesheets
        Return True
    End Function

    ''' <summary>
    ''' Lists the job codes of all departments, choosing the parallel job code when RunningParallel
    ''' is set. A trailing empty entry is appended after them.
    ''' </summary>
    Public Function Read_Jobs(ByRef outResult As List(Of String), RunningParallel As Boolean, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Jobs
        Dim Count As Integer

        outResult = New List(Of String)

        For Count = 0 To _comodFiles.GarviDex.Departments.Count - 1
            outResult.Add(If(RunningParallel = False, _comodFiles.GarviDex.Departments(Count).MYOBJob, _comodFiles.GarviDex.Departments(Count).ParallelMYOBJob))
        Next
        outResult.Add("")

        Return True
    End Function

    ''' <summary>
    ''' Interface stub that returns True without reading salary items.
    ''' </summary>
    Public Function Read_Salary_Wage_Items(ByRef outSalaryItems As List(Of String), PayrollFormat As modEnums.enmPayrollFormat, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Salary_Wage_Items
        Return True
    End Function

    ''' <summary>
    ''' Interface stub that returns True without reading staff details.
    ''' </summary>
    Public Function Read_Staff_Details(BaseHourlyName As String, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, ByRef outResult As clDBEmpInfo, ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Read_Staff_Details
        Return True
    End Function

    ''' <summary>
    ''' Nothing is rolled back, because no transaction is opened.
    ''' </summary>
    Public Sub Rollback_Transaction_And_Finish_Current_Store(SiteName As String, FullSiteName As String) Implements PayrollExporter.IAppInfo.Rollback_Transaction_And_Finish_Current_Store
    End Sub

    ''' <summary>
    ''' Staff records are not written. The stub returns True.
    ''' </summary>
    Public Function Write_Staff_Record(EmpInf As clDBEmpInfo.Entry, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, HoursInPayPeriod As Single, Rate As Single, SalaryItems As List(Of String), ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Write_Staff_Record
        Return True
    End Function

    ''' <summary>
    ''' Final step of an export run: releases the wait state on the host form.
    ''' </summary>
    Public Sub Finalise(Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        UnfreezeScreen()
    End Sub

    ''' <summary>
    ''' Allows departments to be mapped to codes, and names the code column after Xero tracking
    ''' categories.
    ''' </summary>
    Public Function DepartmentCodeTitle(ByRef outAllowMappingDepartmentsToCodes As Boolean) As String Implements PayrollExporter.IAppInfo.DepartmentCodeTitle
        outAllowMappingDepartmentsToCodes = True
        Return "Xero Tracking Category"
    End Function

    ''' <summary>
    ''' Tells the host that the timesheet column code list can be refreshed through
    ''' RefreshTimesheetColumnCodeList.
    ''' </summary>
    Public Function AllowRefreshTimesheetColumnCodeList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshTimesheetColumnCodeList
        Return True
    End Function

    ''' <summary>
    ''' Pay and tracking categories shared by Write_Timesheet, through AddMap, and by the
    ''' future-leave message in Finish_Current_Store. Start_Next_Store replaces them per store.
    ''' </summary>
    Private mvarPayCats As List(Of Xero.modXero.clsPayCat) = New List(Of Xero.modXero.clsPayCat)
    Private mvarTrackingCategories As List(Of Xero.modXero.clsPayCat) = New List(Of Xero.modXero.clsPayCat)

    ''' <summary>
    ''' Fetches the current pay and tracking categories for the mapping screen. The form is disabled
    ''' for the duration, and every exit path re-enables it. It returns False when company
    ''' resolution or the category lookup fails.
    ''' </summary>
    Public Function RefreshTimesheetColumnCodeList(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, UserID As String, Password As String, SiteName As String, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outTrackCats As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshTimesheetColumnCodeList
        Dim errMess As String
        Dim ResolveError As String
        Dim TrackCats As List(Of XeroJSON.modXero.clsPayCat)
        Dim PayCats As List(Of XeroJSON.modXero.clsPayCat)
        Dim LoginFilePath As String
        Dim AdvancedSettings As clGlobalSettings.MyobSettings.clMYOBAdvanced

        Form.Enabled = False
        Form.UseWaitCursor = True
        errMess = ""
        LoginFilePath = ""

        ResolveError = ""
        AdvancedSettings = Nothing
        ' The company must resolve first, because that supplies the login file path used by
        ' SetLoginDetails.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, LoginFilePath, ResolveError, False, False, AdvancedSettings) = False Then
            GoTo Fault
        End If

        XeroJSON.modXero.SetLoginDetails(Form, PayrollFormat, SiteName, UserID, Password, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, LoginFilePath)

        ' The version check runs only if no earlier call has done it.
        If XeroJSON.modXero.CheckedVersion = False Then
            ResolveError = ""
            XeroJSON.modXero.CheckXeroVersion(Form, PayrollFormat, ResolveError)
        End If

        ' NZ categories are copied by Name, Type and ID into the Xero module's type, matching what
        ' the out parameters expect.
        If XeroJSON.modXero.Version = XeroJSON.modXero.enumXeroVersion.NZ Then
            TrackCats = New List(Of XeroJSON.modXero.clsPayCat)
            PayCats = New List(Of XeroJSON.modXero.clsPayCat)
            If XeroJSON.modXero.GetTrackingCategoryAndPayItemDetails(Form, PayrollFormat, SiteName, UserID, Password, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, LoginFilePath, False, TrackCats, PayCats, errMess) = False Then
                GoTo Fault
            End If
            outPayCats = New List(Of Xero.modXero.clsPayCat)
            outTrackCats = New List(Of Xero.modXero.clsPayCat)
            For Count As Integer = 0 To TrackCats.Count - 1
                outTrackCats.Add(New Xero.modXero.clsPayCat(TrackCats(Count).Name, TrackCats(Count).Type, TrackCats(Count).ID))
            Next
            For Count As Integer = 0 To PayCats.Count - 1
                outPayCats.Add(New Xero.modXero.clsPayCat(PayCats(Count).Name, PayCats(Count).Type, PayCats(Count).ID))
            Next
            GoTo skipout
        End If

        ' The non-NZ lookup writes straight into the caller's lists.
        If Xero.modXero.GetTrackingCategoryAndPayItemDetails(Form, PayrollFormat, SiteName, UserID, Password, Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, LoginFilePath, False, outTrackCats, outPayCats, errMess) = False Then
            GoTo Fault
        End If

' Success exit: restores the form and skips the Fault block.
skipout:
        Form.UseWaitCursor = False
        Form.Enabled = True
        Return True

' Failure exit: restores the form, and shows a message only when a category lookup filled errMess.
Fault:
        Form.UseWaitCursor = False
        Form.Enabled = True
        If errMess <> "" Then
            MessageBox.modMessageBox.Show(Form, errMess)
        End If
        Return False
    End Function


    ''' <summary>
    ''' Timesheet columns are mapped per staff member from a fixed list, with no free text.
    ''' </summary>
    Public Function TimesheetColumnTitle(ByRef AllowTimesheetColumnMapByStaffMember As Boolean, ByRef FreeText As Boolean, ByRef Pluralised As String) As String Implements PayrollExporter.IAppInfo.TimesheetColumnTitle
        AllowTimesheetColumnMapByStaffMember = True
        FreeText = False
        Pluralised = "Xero Tracking Category"
        Return "Xero Tracking Category"
    End Function

    ''' <summary>
    ''' Button caption varies by whether part of a period is being sent.
    ''' </summary>
    Public Function CentralisedPayrollButtonText(ForPartPeriod As Boolean) As String Implements PayrollExporter.IAppInfo.CentralisedPayrollButtonText
        If ForPartPeriod = True Then
            Return "Send Part Period to Xero"
        Else
            Return "Send to Xero"
        End If
    End Function

    ''' <summary>
    ''' Output type description returned to the host.
    ''' </summary>
    Public Function OutputType() As String Implements PayrollExporter.IAppInfo.OutputType
        Return "Xero Payroll Web Service"
    End Function

    ''' <summary>
    ''' The database settings button is shown.
    ''' </summary>
    Public Function ShowDBSettingsButton() As Boolean Implements PayrollExporter.IAppInfo.ShowDBSettingsButton
        Return True
    End Function

    ''' <summary>
    ''' The accrual title is empty, and the ByRef flag is left unchanged.
    ''' </summary>
    Public Function AccrualTitle(ByRef FreeText As Boolean) As String Implements PayrollExporter.IAppInfo.AccrualTitle
        Return ""
    End Function

    ''' <summary>
    ''' Accruals can be refreshed through RefreshAccrualsList.
    ''' </summary>
    Public Function AllowRefreshAccrualsList() As Boolean Implements PayrollExporter.IAppInfo.AllowRefreshAccrualsList
        Return True
    End Function

    ''' <summary>
    ''' Appends the leave types that count as accruals to outAccruals, which the caller must create
    ''' beforehand since it is only added to. The NZ path takes them from the JSON module. Otherwise
    ''' they are the paid leave types under PayItems.
    ''' </summary>
    Public Function RefreshAccrualsList(Form As System.Windows.Forms.Form, PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, SiteName As String, ByRef outAccruals As List(Of Xero.modXero.clsPayCat)) As Boolean Implements PayrollExporter.IAppInfo.RefreshAccrualsList
        Dim LoginFilePath As String
        Dim ErrMess As String
        Dim REsp As XmlNodeList
        Dim ResponseName As XmlNodeList
        Dim AccrualItems As List(Of XeroJSON.modXero.clsPayCat)
        Dim Count As Integer
        Dim indivLeave As String
        Dim ID As String
        Dim PaidLeave As String
        Dim AdvancedSettings As clGlobalSettings.MyobSettings.clMYOBAdvanced

        LoginFilePath = ""

        ErrMess = ""
        AdvancedSettings = Nothing
        ' Company resolution supplies the login file path. Failure returns False with no message.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Form, Mappings, SiteName, LoginFilePath, ErrMess, False, False, AdvancedSettings) = False Then
            Return False
        End If

        XeroJSON.modXero.SetLoginDetails(Form, PayrollFormat, SiteName, _comodMain.GetUserIdForPayrollSystem(Mappings), _comodMain.GetPasswordForPayrollSystem(Mappings), Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, LoginFilePath)

        If XeroJSON.modXero.CheckedVersion = False Then
            ErrMess = ""
            XeroJSON.modXero.CheckXeroVersion(Form, PayrollFormat, ErrMess)
        End If

        ' NZ accrual items are copied into the Xero module's type, keeping Name, Type and ID.
        If XeroJSON.modXero.Version = XeroJSON.modXero.enumXeroVersion.NZ Then
            XeroJSON.modXero.SetLoginDetails(Form, PayrollFormat, SiteName, _comodMain.GetUserIdForPayrollSystem(Mappings), _comodMain.GetPasswordForPayrollSystem(Mappings), Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, LoginFilePath)
            AccrualItems = New List(Of XeroJSON.modXero.clsPayCat)
            ErrMess = ""
            If XeroJSON.modXero.GetAccrualItems(Form, PayrollFormat, AccrualItems, ErrMess) = False Then
                Return False
            End If
            For Count = 0 To AccrualItems.Count - 1
                outAccruals.Add(New Xero.modXero.clsPayCat(AccrualItems(Count).Name, AccrualItems(Count).Type, AccrualItems(Count).ID))
            Next
            Return True
        End If

        ' The non-NZ module gets its own login details before the PayItems request.
        Xero.modXero.SetLoginDetails(Form, PayrollFormat, SiteName, _comodMain.GetUserIdForPayrollSystem(Mappings), _comodMain.GetPasswordForPayrollSystem(Mappings), Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, LoginFilePath)
        REsp = Nothing
        ResponseName = Nothing
        ErrMess = ""
        If Xero.modXero.GetAPIResponse(Form, PayrollFormat, "GET", REsp, "PayItems", "", False, ErrMess, False) = False Then
            Return False
        End If

        'the leave types are the accruals
        ErrMess = ""
        ' Only the LeaveTypes nodes of the PayItems response are scanned.
        If Xero.modXero.DrillXMLNode(ErrMess, REsp, ResponseName, New String() {"LeaveTypes"}) = False Then
            Return False
        End If

        For Count = 0 To ResponseName.Count - 1
            indivLeave = ""
            ID = ""
            PaidLeave = "true"
            ErrMess = ""
            If Xero.modXero.DrillXMLValue(ErrMess, ID, ResponseName(Count).ChildNodes, "LeaveTypeID") = False Then
                Return False
            End If
            ErrMess = ""
            If Xero.modXero.DrillXMLValue(ErrMess, indivLeave, ResponseName(Count).ChildNodes, "Name") = False Then
                Return False
            End If
            ErrMess = ""
            ' A missing IsPaidLeave field counts as paid.
            If Xero.modXero.DrillXMLValue(ErrMess, PaidLeave, ResponseName(Count).ChildNodes, "IsPaidLeave") = False Then
                PaidLeave = "true"
            End If

            ' The comparison is exact, so only the lowercase text "true" is added. Each such entry
            ' is added as a LEAVE category under its LeaveTypeID.
            If PaidLeave = "true" Then
                outAccruals.Add(New Xero.modXero.clsPayCat(indivLeave, "LEAVE", ID))
            End If
        Next

        Return True
    End Function
End Class
End Namespace
