' Checks a roster's wages against its budgets, works out leave accruals, and checks staff shift
' limits before the roster goes ahead. It also fills the two column-choice combos for the roster
' report. CalculateBudgetVariances calls CalculateTotalWages once for the whole site, or once per
' budgeted department. CalculateTotalWages turns roster splits into a clSubmitted timesheet, runs
' the award allocation and sums the daily wages. RunRosterAllocation and ValidateRosterStaff each
' return False only when the user turns down a confirmation dialog; otherwise they return True.
' Most values come from shared state in App.RosterHelpers and _comodFiles, such as the roster
' date, the roster type, the current staff and the fortnightly flags.
Option Explicit On

Imports WelroDex
Imports WelroDex.modEnums

Namespace RosterCalculations
Partial Module RosterHelpers

    Partial Public Class DepartmentBudgetVariance

        '==== PUBLIC PROPERTIES ====
        Public DepartmentName As String
        Public Variance As Double

        ''' <summary>
        ''' Converts through text first, so any value whose string form is not numeric, including
        ''' Nothing (which becomes ""), makes CDbl throw InvalidCastException.
        ''' </summary>
        Friend Shared Function ParseAmount(ByVal Amount As Object) As Double

            Return CDbl(CStr(Amount))

        End Function

    End Class

    ''' <summary>
    ''' These label fields live at module level, so their values persist between calls to
    ''' PopulateColumnCombos. For a roster type other than TEMPLATE or ROTATING_ROSTER, they keep
    ''' whatever an earlier call left in them.
    ''' </summary>
    Public FirstLabel As String
    Public SecondLabel As String
    Public ThirdLabel As String
    Public FallbackLabel As String

    ''' <summary>
    ''' Clears and refills both combos on every call. The Available list is fixed apart from the
    ''' department items, while the Selected list depends on the roster type, site settings and
    ''' which days of Submitted are confirmed.
    ''' </summary>
    Public Sub PopulateColumnCombos(ByRef cboColumns_Available As NewCombo, ByRef cboColumns_Selected As NewCombo, ByVal Submitted As clSubmitted)
        ''' <summary>
        ''' Populates the Available & the Selected combos used to choose the different columns on the report.
        ''' </summary>
        ''' <remarks></remarks>

        Dim ShowWeek2Option As Boolean
        Dim ShowFortnightOption2 As Boolean
        Dim DayCounter As Integer
        Dim ShowFortnightOption As Boolean

        '========== LABELS FOR THE ROSTER TYPE ==========
        If App.RosterHelpers.RosterType = modEnums.enumRosterType.TEMPLATE Then
            ' Template rosters set only the first three labels; FallbackLabel is left as it was.
            FirstLabel = StringTable.StringTable.GetMessageText(991462)
            SecondLabel = StringTable.StringTable.GetMessageText(991522)
            ThirdLabel = StringTable.StringTable.GetMessageText(991542)
        ElseIf App.RosterHelpers.RosterType = modEnums.enumRosterType.ROTATING_ROSTER Then
            ' Rotating rosters are the only case that sets FallbackLabel, which is added further
            ' down only when the site setting RotatingRosters.Use is True.
            FirstLabel = StringTable.StringTable.GetMessageText(991586)
            SecondLabel = StringTable.StringTable.GetMessageText(991522)
            ThirdLabel = StringTable.StringTable.GetMessageText(991542)
            FallbackLabel = StringTable.StringTable.GetMessageText(991646)
        End If

        '========== AVAILABLE ==========
        cboColumns_Available.Items.Clear()
        ' The three fixed columns are added first, so their positions at the top of the Available
        ' list do not change.
        cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(25656))
        cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(991690))
        cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(991714))

        ' The two department-related columns are offered only when at least one department exists.
        If _comodFiles.GarviDex.Departments.Count > 0 Then
            cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(991742))
            cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(991782))
        End If

        cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(137930))
        cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(991824))
        cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(991844))
        cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(702474))
        cboColumns_Available.Items.Add(StringTable.StringTable.GetMessageText(991884))

        '========== SELECTED ==========
        cboColumns_Selected.Items.Clear()
        ' The labels are added even if they were never set, so the Selected list can contain
        ' Nothing entries.
        cboColumns_Selected.Items.Add(FirstLabel)
        cboColumns_Selected.Items.Add(SecondLabel)
        cboColumns_Selected.Items.Add(ThirdLabel)

        ' This depends on the site setting, not the roster type, so FallbackLabel can be added
        ' while still holding a value from an earlier call.
        If _comodFiles.SiteSettings.RotatingRosters.Use = True Then
            cboColumns_Selected.Items.Add(FallbackLabel)
        End If

        '========== FORTNIGHTLY OPTIONS, ONLY IF NO DAY CONFIRMED ==========
        ShowWeek2Option = _comodFiles.GarviDex.FortnightlyRoster
        ShowFortnightOption = _comodFiles.GarviDex.FortnightlyRoster
        ShowFortnightOption2 = _comodFiles.GarviDex.FortnightlyRoster

        ' Any confirmed day hides both fortnight options, but only a confirmed day from 7 to 13
        ' hides the week 2 option. The loop always reads days 0 to 13, so DayIsConfirmed must
        ' accept those indexes. On a weekly roster all three flags start False, so the loop
        ' changes nothing there.
        For DayCounter = 0 To 13
            ' Example on a fortnightly roster: if only day 3 is confirmed, the two fortnight
            ' options are dropped but the week 2 option stays. If only day 9 is confirmed, all
            ' three are dropped.
            If Submitted.DayIsConfirmed(DayCounter) = True Then
                If DayCounter >= 7 Then
                    ShowWeek2Option = False
                End If
                ShowFortnightOption = False
                ShowFortnightOption2 = False
            End If
        Next

        ' The order of these adds sets the order of the items in the Selected combo.
        If ShowWeek2Option = True Then
            cboColumns_Selected.Items.Add(StringTable.StringTable.GetMessageText(991940))
        End If

        If ShowFortnightOption = True Then
            cboColumns_Selected.Items.Add(StringTable.StringTable.GetMessageText(991976))
        End If

        If ShowFortnightOption2 = True Then
            cboColumns_Selected.Items.Add(StringTable.StringTable.GetMessageText(992012))
        End If

        ' The extra column is added last, and only while salon usage is active.
        If RosterStates.SalonUsage.IsSalonInUse() = True Then
            cboColumns_Selected.Items.Add(StringTable.StringTable.GetMessageText(992060))
        End If

    End Sub

    ''' <summary>
    ''' Returns one DepartmentBudgetVariance per budget that applies. With site-level checking that
    ''' is at most one entry with an empty name. With department-level checking it is one entry per
    ''' department in the filter list that has a budget greater than zero. Each variance is wages
    ''' (loading included) minus budget, converted to text with CStr.
    ''' </summary>
    Public Function CalculateBudgetVariances(ByVal frmMain As Form, ByVal Roster0 As clRoster, ByVal DepartmentsToAddToReport As List(Of String), ByVal DepartmentUserCanView As List(Of String)) As List(Of DepartmentBudgetVariance)
        ''' <summary>
        ''' Returns certain info from the roster, such as the Budget Exceeded.
        ''' </summary>
        ''' <param name="frmMain">The Current form.</param>
        ''' <param name="Roster0">The Roster for this Period.</param>
        ''' <param name="DepartmentsToAddToReport">Departments to put on the Report.</param>
        ''' <remarks></remarks>

        '========== CREATE ==========
        Dim DepartmentsUsedAndBudgetsAndWages As New List(Of DepartmentBudgetVariance)

        '========== FILTERS ==========
        Dim DepartmentsToRunTheFormOn As New List(Of String)
        ' An empty report list means all departments the user can view. The list is used by
        ' reference, not copied.
        If DepartmentsToAddToReport.Count = 0 Then
            DepartmentsToRunTheFormOn = DepartmentUserCanView
        Else
            DepartmentsToRunTheFormOn = DepartmentsToAddToReport
        End If

        ' The global setting decides between one site-wide comparison and a comparison per
        ' department.
        If _comodFiles.GlobalSettings.Roster.EnableBudgetDollarCheckByDepartment = False Then
            '========== NO DEPARTMENT LEVEL CHECK ==========

            '========== BUDGET SET FOR WHOLE SITE? ==========
            If Roster0.MaximumBudget > 0 Then

                '========== TOTAL ==========
                Dim TotalWagesWithoutLoading0thCol As Double = CalculateTotalWages(frmMain, Roster0, DepartmentsToAddToReport)

                ' Example: wages of 12000 against a MaximumBudget of 10000 give the string "2000".
                ' A positive value means the budget was exceeded and a negative value means money
                ' is left over.
                DepartmentsUsedAndBudgetsAndWages.Add(New DepartmentBudgetVariance("", CStr(TotalWagesWithoutLoading0thCol - Roster0.MaximumBudget)))
            End If

        Else
            '========== DEPARTMENT LEVEL CHECK ==========

            '========== GO THROUGH EACH DEPT ==========
            For DeptCounter As Integer = 0 To DepartmentsToRunTheFormOn.Count - 1

                '========== BUDGET SET FOR THIS DEPT? ==========
                Dim Total_Budget0 As Double = Roster0.GetMaxBudgetByDepartment(DepartmentsToRunTheFormOn(DeptCounter))

                ' Departments with no budget, or a zero or negative one, are left out of the
                ' result completely.
                If Total_Budget0 > 0 Then
                    '========== YES, BUDGET SET ==========
                    Dim Department0 As New List(Of String)
                    ' A list with one department is passed so CalculateTotalWages counts only that
                    ' department's staff.
                    Department0.Add(DepartmentsToRunTheFormOn(DeptCounter))

                    '========== TOTAL ==========
                    Dim TotalWagesWithoutLoading0 As Double = CalculateTotalWages(frmMain, Roster0, Department0)

                    '========== CREATE ==========
                    DepartmentsUsedAndBudgetsAndWages.Add(New DepartmentBudgetVariance( _
                    Department0(0), _
                    CStr(TotalWagesWithoutLoading0 - Total_Budget0)))
                End If
            Next
        End If

        ' The list is empty when no budget was set, so callers must handle an empty result.
        Return DepartmentsUsedAndBudgetsAndWages
    End Function

    ''' <summary>
    ''' Builds a timesheet from Roster0 for the staff in Department0, allocates paid minutes with
    ''' the customised award, and adds up DayWage over the roster's 7 or 14 days. The total is then
    ''' raised by the global PercentageBudgetLoading.
    ''' </summary>
    Private Function CalculateTotalWages( _
ByVal frmMain As Form, _
ByVal Roster0 As clRoster, _
ByVal Department0 As List(Of String)) As Double

        ' DocOT gathers one row per staff code across all days. Its paid splits are later turned
        ' into wages.
        Dim DocOT As New clSubmitted
        ' The pay group in force on the roster date supplies the list of groups that use fixed
        ' hours.
        Dim PayGroup As clGroups.clPayGroup = _comodFiles.Groups.GetPayGroupAt(App.RosterHelpers.RosterDate)
        Dim GrpsWithoutFourWkOT As List(Of String)
        Dim CustAward As ObsaTo.Core.CustomisedAward
        Dim TotalWagesWithoutLoading As Double

        '========== GET THE WAGES FOR EACH DAY ==========
        For EachDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster = True, 13, 6)

            ' Rows with an empty staff code are skipped.
            For DocCounter As Integer = 0 To Roster0.Days(EachDay).Rows.Count - 1
                Dim StaffCode As String = Roster0.Days(EachDay).Rows(DocCounter).StaffCode

                ' If the field is filled
                If StaffCode <> "" Then
                    ' A new row is made for each roster row, so Doc only ever holds paid splits
                    ' for the current day.
                    Dim Doc As New clSubmitted.clRow

                    ' Staff Code
                    Doc.StaffCode = StaffCode

                    '========== STAFF ENTRY FROM CODE ==========
                    Dim StaffIndex As Integer = App.RosterHelpers.CurrentStaff.IndexOf(StaffCode, True)
                    Dim StaffEntry As New clStaff.Entry
                    ' If the code is not in the current staff list, a default clStaff.Entry is
                    ' used for the view check.
                    If StaffIndex <> -1 Then
                        StaffEntry = App.RosterHelpers.CurrentStaff(StaffIndex)
                    End If

                    If RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, StaffEntry, False, False) = False Then

                        ' IndexOf finds the first row with this staff code on the day, and that
                        ' row's splits are the ones read.
                        Dim RowIndex As Integer = Roster0.Days(EachDay).Rows.IndexOf(StaffCode)

                        If RowIndex <> -1 Then

                            '========== SPLITS FOR DAY, ROW & STAFF ==========
                            For EachSplit As Integer = 0 To Roster0.Days(EachDay).Rows(RowIndex).Splits.Count - 1

                                Dim Split As clRoster.clSplit = Roster0.Days(EachDay).Rows(RowIndex).Splits(EachSplit)

                                '========== IS THIS STAFF IN A DEPT TO INCLUDE? ==========
                                If _comodMain.InDepartment(StaffCode, Department0) = True Then

                                    ' Role types listed as site allowances go into the allowance
                                    ' slot of clPaidSplit with an empty role. All other role types
                                    ' go into the role slot.
                                    If _comodFiles.SiteSettings.Allowances.IndexOf(Split.RoleType) = -1 Then
                                        '========== NOT AN ALLOWANCE ==========

                                        Dim PaidSplit As New clSubmitted.clPaidSplit(Split.Span, Split.RoleType, Split.Department, "", False, False, Split.OptAllow)

                                        '========== ADD ==========
                                        Doc.Days(EachDay).PaidSplits.Add(PaidSplit)

                                    Else
                                        '========== AN ALLOWANCE ==========

                                        Dim PaidSplit As New clSubmitted.clPaidSplit(Split.Span, "", Split.Department, Split.RoleType, False, False, Split.OptAllow)

                                        '========== ADD ==========
                                        Doc.Days(EachDay).PaidSplits.Add(PaidSplit)
                                    End If

                                End If

                                Split = Nothing
                            Next
                        End If

                        '========== ADD IF ANY PAID SPLITS ==========
                        If Doc.Days(EachDay).PaidSplits.Count > 0 Then

                            ' Merges staff who appear on several days into one DocOT row. For an
                            ' existing row only this day's splits are copied; otherwise Doc itself
                            ' becomes the row.
                            Dim HasRow As Integer = DocOT.Rows.IndexOf(StaffCode)

                            If HasRow <> -1 Then
                                '========== ROW EXISTS ==========

                                '========== COPY OVER EACH PAID SPLIT ==========
                                For IndexPaidSplits As Integer = 0 To Doc.Days(EachDay).PaidSplits.Count - 1
                                    DocOT.Rows(HasRow).Days(EachDay).PaidSplits.Add(Doc.Days(EachDay).PaidSplits(IndexPaidSplits))
                                Next

                            Else
                                '========== ADD ROW ==========
                                DocOT.Rows.Add(Doc)
                            End If

                        End If
                    End If
                End If
            Next

        Next

        '========== GROUPS THAT USE FIXED HOURS ==========
        GrpsWithoutFourWkOT = PayGroup.GroupsThatUseFixedHours()

        ' Unless NoSalaryCost is on, staff in fixed-hours pay groups who have no roster row yet
        ' get an empty row, so their salary cost is still counted.
        If _comodFiles.GlobalSettings.Roster.NoSalaryCost = False Then

            For StaffCounter As Integer = 0 To App.RosterHelpers.CurrentStaff.Count - 1

                ' A staff member is added only if all four conditions hold. The IndexOf check
                ' stops a second row being made for someone already gathered from the roster.
                If GrpsWithoutFourWkOT.Contains(App.RosterHelpers.CurrentStaff(StaffCounter).PayGroup) _
                AndAlso DocOT.Rows.IndexOf(App.RosterHelpers.CurrentStaff(StaffCounter).Code) = -1 _
                AndAlso _comodMain.InDepartment(App.RosterHelpers.CurrentStaff(StaffCounter).Code, Department0) _
                AndAlso Not RosterRules2.StaffRosterHelpers.CanViewStaffEntry(Cloud.Session.modSession.Username, App.RosterHelpers.CurrentStaff(StaffCounter), False, False) Then

                    '==== ADD ROW ====
                    ' An entry for a staff who hasn't been rostered on at all
                    Dim DocRow As New clSubmitted.clRow
                    DocRow.StaffCode = App.RosterHelpers.CurrentStaff(StaffCounter).Code
                    DocOT.Rows.Add(DocRow)
                End If

            Next
        End If

        '========== CUSTOMISED AWARD ==========
        CustAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(DocOT, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' Allocation has to run before DayWage is read, because it turns the gathered paid splits
        ' into pay minutes under CustAward.
        DocOT.AllocateAllPaidShiftsToPayMinutes( _
        frmMain, _
        Cloud.Session.modSession.Username, _
        App.RosterHelpers.CurrentStaff, _
        App.RosterHelpers.RosterDate, _
        True, _
        Nothing, _
        Roster0, _
        Nothing, _
        True, _
        Not _comodFiles.GarviDex.FortnightlyTimesheet, _
        CustAward, _
        False)

        ' The total is reset here because the daily wages are added into it below.
        TotalWagesWithoutLoading = 0

        '========== FOR EACH DAY OF WEEK ==========
        For EachDay As Integer = 0 To If(_comodFiles.GarviDex.FortnightlyRoster = True, 13, 6)

            ' DayWage is limited to Department0, so each per-department call adds only that
            ' department's wages.
            TotalWagesWithoutLoading += DocOT.DayWage(App.RosterHelpers.CurrentStaff, Department0, EachDay, True, CustAward)

        Next

        ' Example: a base of 5000 with PercentageBudgetLoading of 8 gives 5000 + 5000 × 0.08 =
        ' 5400.
        TotalWagesWithoutLoading += TotalWagesWithoutLoading * (_comodFiles.GlobalSettings.Roster.PercentageBudgetLoading / 100.0F)

        Return TotalWagesWithoutLoading
    End Function

    ''' <summary>
    ''' Works out the leave accruals the roster would create and asks the user to confirm them. It
    ''' returns True when accruals do not apply or none were produced. Otherwise it returns True
    ''' only if the user clicks OK.
    ''' </summary>
    Public Function RunRosterAllocation( _
ByVal frmMain As Form, _
ByVal Roster0 As clRoster, _
ByVal Roster_V1 As SolriNia.Core.Roster, _
ByVal Roster_2_1 As ObsaTo.Core.Roster) As Boolean

        Dim RosterOld As clRoster
        Dim AddAccruals As String
        Dim SumOfAccruals As String
        Dim AccrualsAtStartOfRoster As clAccruals
        Dim Master0 As modSubmitted.EightFourTwoWeekBaseTS
        Dim DocSubmitted As clSubmitted
        Dim PayGroups As clGroups.clPayGroup
        Dim DocCustAward As ObsaTo.Core.CustomisedAward

        '========== PAY GROUPS ==========
        PayGroups = _comodFiles.Groups.GetPayGroupAt(App.RosterHelpers.RosterDate)

        '========== ACCRUALS USED? ==========
        If PayGroups.UsesAccruals() = False Then
            ' The three early exits skip all accrual work: when the pay group uses no accruals,
            ' when the site turns them off, or when the roster is not a normal roster.
            Return True
        End If

        If _comodFiles.GarviDex.SiteDoesNotUseAccruals = True Then
            Return True
        End If

        If App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then
            Return True
        End If

        '========== ROSTER TO ADD ACCRUAL TO ==========
        RosterOld = New clRoster
        ' The ObsaTo roster is converted into a clRoster, and that clRoster is the source for each
        ' day's timesheet data.
        RosterOld = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(App.RosterHelpers.RosterDate, Roster_2_1)

        AddAccruals = ""
        SumOfAccruals = ""

        '========== ACCRUALS AT START ==========
        AccrualsAtStartOfRoster = modAccruals.GetAccrualBalancesAtStartDateOfRoster(frmMain, Cloud.Session.modSession.Username, App.RosterHelpers.RosterDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, False)

        ' The multi-week base timesheet is fetched only for pay groups that use four-week
        ' overtime; other pay groups get an empty one.
        Master0 = If(PayGroups.UseFourWkOT, _
        _comodMain.GetEightWeekOrFourWeekOr2WeekBaseTS(frmMain, True, Cloud.Session.modSession.Username, _comodFiles.GarviDex.FortnightlyRoster, App.RosterHelpers.RosterDate, Nothing, False, False), _
        New modSubmitted.EightFourTwoWeekBaseTS)

        ' DocSubmitted acts as a timesheet built from the roster, so the accrual code can treat
        ' the planned shifts as if they had been worked.
        DocSubmitted = New clSubmitted

        '========== COLUMNS ==========
        DocSubmitted.InitialiseColumns(PayGroups)

        '========== ADD EACH DAY ==========
        For CurrentDay As Integer = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster = True, 13, 6))

            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then
                ' Public and local holiday parts are set for each date before UpdateDay fills that
                ' day.
                DocSubmitted.DayPHParts(CurrentDay) = _comodMain.GetDaysParts(App.RosterHelpers.RosterDate.AddDays(CurrentDay), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
            End If

            ' UpdateDay copies day CurrentDay of RosterOld for the current staff into the
            ' timesheet.
            DocSubmitted.UpdateDay(App.RosterHelpers.CurrentStaff, New List(Of String), App.RosterHelpers.RosterDate, CurrentDay, RosterOld, Nothing, Nothing, True, _comodFiles.LocOpts.ShowSurnameLast, True, Nothing)

            ' Every day is marked confirmed, so the later allocation and accrual steps treat all
            ' days as final.
            DocSubmitted.DayIsConfirmed(CurrentDay) = True
        Next

        ' The customised award comes from the timesheet or from the server, falling back to the
        ' batch stored under the "" key.
        DocCustAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(DocSubmitted, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        '========== ALLOCATE PAID TIME ==========
        DocSubmitted.AllocateAllPaidShiftsToPayMinutes( _
        frmMain, _
        Cloud.Session.modSession.Username, _
        App.RosterHelpers.CurrentStaff, _
        App.RosterHelpers.RosterDate, _
        True, _
        App.RosterHelpers.GetSubmittedForPrinting(frmMain, App.RosterHelpers.RosterDate, True), _
        RosterOld, _
        CType( _
        IIf( _
        App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER, _
        Master0, _
        Nothing), _
        modSubmitted.EightFourTwoWeekBaseTS), _
        True, _
        Not _comodFiles.GarviDex.FortnightlyTimesheet, _
        DocCustAward, _
        False)

        '========== ADD ACCRUALS ==========
        modAccruals.AddAccruedAmountsInTimesheet(AccrualsAtStartOfRoster, PayGroups, App.RosterHelpers.CurrentStaff, DocSubmitted, App.RosterHelpers.RosterDate, If(_comodFiles.GarviDex.FortnightlyRoster = True, 13, 6), AddAccruals, SumOfAccruals, Nothing)

        StartupHelpers.StartupTasks.RunStartupTask()

        '========== ASK THE USER IF ANY ACCRUALS ==========
        If SumOfAccruals <> "" Then
            ' SumOfAccruals is filled by AddAccruedAmountsInTimesheet. Cancel is the default
            ' button, and any answer other than OK returns False.
            Return MessageDialogs.MessageBoxCompat.ShowMessage(frmMain, StringTable.StringTable.GetMessageText(992108) & SumOfAccruals & StringTable.StringTable.GetMessageText(623936), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.OK
        End If

        Return True
    End Function

    ''' <summary>
    ''' Counts shifts per staff member in each roster week and compares them with that staff
    ''' member's weekly maximum. If anyone is over, the user is asked whether to continue. It
    ''' returns False only when the user does not answer Yes.
    ''' </summary>
    Public Function ValidateRosterStaff(ByVal frmMain As Form, ByVal Roster0 As clRoster, ByVal Roster As SolriNia.Core.Roster, ByVal Roster_2_1 As ObsaTo.Core.Roster) As Boolean

        Dim RosterOld As clRoster
        Dim Staff As clStaff
        Dim Footer As String
        Dim ShiftsWeek1 As SortedList(Of String, Integer)
        Dim ShiftsWeek2 As SortedList(Of String, Integer)
        Dim MaxShifts As SortedList(Of String, Integer)
        Dim MaxShiftsExceeded As Boolean
        Dim EachDay As Integer
        Dim EachRow As Integer
        Dim StaffCode As String
        Dim ShiftsThisWeek As SortedList(Of String, Integer)
        Dim WeekCounter As Integer
        Dim ShiftsForWeek As SortedList(Of String, Integer)
        Dim EachStaffCounter As Integer
        Dim EachStaffCode As String
        Dim StaffName As String
        Dim Message As String
        Dim MaxShiftsPerWeek As Integer

        If App.RosterHelpers.RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then
            Return True
        End If

        RosterOld = New clRoster
        Staff = App.RosterHelpers.CurrentStaff

        RosterOld = RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(App.RosterHelpers.RosterDate, Roster_2_1)
        Staff = StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(_comodFiles.StaffAPI)

        Footer = ""

        '========== SHIFTS PER STAFF, EACH WEEK ==========
        ShiftsWeek1 = New SortedList(Of String, Integer)
        ' Each week has its own count table, so the maximum applies to each week separately.
        ShiftsWeek2 = New SortedList(Of String, Integer)

        '========== MAX SHIFTS PER STAFF ==========
        MaxShifts = New SortedList(Of String, Integer)

        MaxShiftsExceeded = False

        '========== EACH DAY ==========
        For EachDay = 0 To CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster = True, 13, 6))

            If App.RosterHelpers.RosterType = modEnums.enumRosterType.NORMAL_ROSTER Then

                '========== EACH PERSON ==========
                For EachRow = 0 To RosterOld.Days(EachDay).Rows.Count - 1

                    StaffCode = RosterOld.Days(EachDay).Rows(EachRow).StaffCode

                    ' Days 0 to 6 count toward week 1 and days 7 to 13 toward week 2.
                    If EachDay <= 6 Then
                        ShiftsThisWeek = ShiftsWeek1
                    Else
                        ShiftsThisWeek = ShiftsWeek2
                    End If

                    If StaffCode <> "" Then

                        If RosterRules2.StaffRosterHelpers.HasMaxShiftsPerWeek(StaffCode) = True Then

                            MaxShiftsPerWeek = RosterRules2.StaffRosterHelpers.GetMaxShiftsPerWeek(StaffCode)

                            If MaxShiftsPerWeek > 0 Then

                                ' A staff member's count is created the first time they appear in
                                ' a week. Their maximum is stored only the first time they appear
                                ' at all.
                                If ShiftsThisWeek.ContainsKey(StaffCode) = False Then
                                    ShiftsThisWeek.Add(StaffCode, 0)

                                    If MaxShifts.ContainsKey(StaffCode) = False Then
                                        MaxShifts.Add(StaffCode, MaxShiftsPerWeek)
                                    End If
                                End If

                                '========== COUNT THE SHIFT ==========
                                If RosterOld.Days(EachDay).Rows(EachRow).Splits.Count > 0 Then
                                    ' A row counts as a shift only if it has at least one split.
                                    ' Example: a maximum of 5 with six days of splits in week 1
                                    ' gives 6 > 5, which sets the flag.
                                    ShiftsThisWeek(StaffCode) += 1
                                End If

                                If MaxShiftsExceeded = False Then
                                    ' The flag only decides whether the listing step below runs.
                                    ' The listing checks every staff member again.
                                    If ShiftsThisWeek(StaffCode) > MaxShifts(StaffCode) Then
                                        MaxShiftsExceeded = True
                                    End If
                                End If

                            End If
                        End If
                    End If

                Next
            End If
        Next

        '========== LIST THE STAFF OVER THEIR MAX ==========
        If MaxShiftsExceeded = True Then

            ' The week 2 table is read only on fortnightly rosters.
            For WeekCounter = 1 To If(_comodFiles.GarviDex.FortnightlyRoster = True, 2, 1)

                If WeekCounter = 1 Then
                    ShiftsForWeek = ShiftsWeek1
                Else
                    ShiftsForWeek = ShiftsWeek2
                End If

                For EachStaffCounter = 0 To ShiftsForWeek.Count - 1

                    EachStaffCode = ShiftsForWeek.Keys(EachStaffCounter)

                    If MaxShifts.ContainsKey(EachStaffCode) = True Then

                        ' Counts equal to the maximum are allowed; only counts above it are
                        ' listed.
                        If ShiftsForWeek(EachStaffCode) > MaxShifts(EachStaffCode) Then

                            StaffName = Staff.FullNameFromCode(EachStaffCode, True, False, True, False)

                            ' Each line gives the staff member's name and their maximum. The week
                            ' number is added only on fortnightly rosters, because weekly rosters
                            ' have only one week.
                            Footer = Footer & StaffName & StringTable.StringTable.GetMessageText(992250) & MaxShifts(EachStaffCode).ToString()

                            If _comodFiles.GarviDex.FortnightlyRoster = True Then
                                Footer = Footer & StringTable.StringTable.GetMessageText(992336) & WeekCounter.ToString()
                            End If

                            Footer &= StringTable.StringTable.GetMessageText(12150)
                        End If
                    End If

                Next
            Next
        End If

        StartupHelpers.StartupTasks.RunStartupTask()

        ' The dialog appears only when at least one staff member was listed.
        If Footer <> "" Then

            Message = StringTable.StringTable.GetMessageText(992360) & Footer & StringTable.StringTable.GetMessageText(4824)
            Message = Message & StringTable.StringTable.GetMessageText(992498)
            Message &= StringTable.StringTable.GetMessageText(992586)

            ' No is the default button, and any answer other than Yes stops the roster.
            If MessageDialogs.MessageBoxCompat.ShowMessage(frmMain, Message, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Nothing) <> DialogResult.Yes Then
                Return False
            End If

            Return True
        End If

        Return True
    End Function

End Module
End Namespace
