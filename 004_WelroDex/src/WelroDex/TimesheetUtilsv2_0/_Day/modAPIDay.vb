' Helpers that total wages and minutes over the shifts of one timesheet Day, and that sort the
' Day's Shifts in place. The wage and minute totals walk Day.Shifts in order and look up each
' shift's staff code in a StaffList through IndexOf, which yields -1 when the code is not found.
' They then filter by budget exclusion and, optionally, by cost centre, and add up the per-shift
' figures from the shift helpers. Each sort routine builds one comparer: ShiftSorter for Sort,
' CustomRowSorter for CustomSort with a StaffList, and CustomRowSorter2 for CustomSort with a
' SortedList keyed by staff code. Each comparer holds copies of its arguments, and the ROLE
' ordering shares EarliestBlankRole.
Imports ObsaTo.Core.Timesheet
Imports ObsaTo
Imports ObsaTo.Core
Imports WelroDex.TimesheetUtilsv2_0
Imports WelroDex.TimesheetUtilsv2_0._Shift
Imports WelroDex.StaffUtilsv2_0
Imports WelroDex.StaffUtilsv2_0._StaffListItem

Namespace WelroDex.TimesheetUtilsv2_0._Day
	Public Module modAPIDay

		''' <summary>
		''' Linear scan that returns the position of the first shift whose StaffCode equals the
		''' given code, or -1. Later shifts with the same code are never reached.
		''' </summary>
		Public Function IndexOfShift(Day As Day, StaffCode As String) As Integer
			Dim lLoop As Integer
			Dim lUBound As Integer

			'Not Found...
			IndexOfShift = -1

			' For an empty Shifts list this is -1, so the loop body never runs and the function
			' returns -1.
			lUBound = Day.Shifts.Count - 1
			For lLoop = 0 To lUBound
				If Day.Shifts(lLoop).StaffCode = StaffCode Then
					IndexOfShift = lLoop
					Exit For
				End If
			Next
		End Function

		''' <summary>
		''' Sums TotalWage for the named department across the Day. A shift counts only when its
		''' staff code is found in Staff and ExcludeFromBudget is false for that staff member, so
		''' shifts for unknown codes add nothing.
		''' </summary>
		Public Function Wage(ByVal Day As ObsaTo.Core.Timesheet.Day, SiteCode As String, ByVal Columns As List(Of ObsaTo.Core.PayGroup.Column), ByVal Staff As StaffList, ByVal ForDepartment As String, ByVal IncludeRoles As Boolean, siteCustomisedAward As CustomisedAward) As Single
			Dim lLoop As Integer
			Dim lUBound As Integer
			Dim lIndex As Integer

			Wage = 0.0F

			lUBound = Day.Shifts.Count - 1

			For lLoop = 0 To lUBound
				lIndex = IndexOf(Staff, Day.Shifts(lLoop).StaffCode, True)
				If lIndex <> -1 Then
					If Not ExcludeFromBudget(Staff.Items(lIndex), SiteCode, False, False) Then
						' Each shift's wage is formatted to two decimals and parsed back before it
						' is added, so the sum uses the per-shift rounded figures. For example,
						' two shifts of 10.004 add up to 20.00, not 20.008. Format and CDbl both
						' use the current culture, so the decimal separator round-trips. Because
						' the function returns Single, the running total drops back to single
						' precision after each addition.
						Wage = Wage + CDbl(Format(TotalWage(Day.Shifts(lLoop), ForDepartment, Columns, siteCustomisedAward, IncludeRoles), "#########0.00"))
					End If
				End If
			Next
		End Function

		''' <summary>
		''' Same as the single-department Wage, except that the list of departments is handed to
		''' TotalWage.
		''' </summary>
		Public Function Wage(ByVal Day As ObsaTo.Core.Timesheet.Day, SiteCode As String, ByVal Columns As List(Of ObsaTo.Core.PayGroup.Column), ByVal Staff As StaffList, ByVal ForDepartments As List(Of String), ByVal IncludeRoles As Boolean, siteCustomisedAward As CustomisedAward) As Single
			Dim lLoop As Integer
			Dim lUBound As Integer
			Dim lIndex As Integer

			Wage = 0.0F

			lUBound = Day.Shifts.Count - 1

			For lLoop = 0 To lUBound
				lIndex = IndexOf(Staff, Day.Shifts(lLoop).StaffCode, True)
				If lIndex <> -1 Then
					If Not ExcludeFromBudget(Staff.Items(lIndex), SiteCode, False, False) Then
						Wage = Wage + CDbl(Format(TotalWage(Day.Shifts(lLoop), ForDepartments, Columns, siteCustomisedAward, IncludeRoles), "#########0.00"))
					End If
				End If
			Next
		End Function

		''' <summary>
		''' Unlike Wage, this counts shifts whose staff code is not in stfUse. For an unknown code
		''' the first test in each condition is true, so neither budget exclusion nor cost centre is
		''' checked. An empty CostCentre disables the cost-centre filter.
		''' </summary>
		Public ReadOnly Property ActualWages(Day As Day, SiteCode As String, Columns As List(Of PayGroup.Column), stfUse As StaffList, Department As String, PercentageBudgetLoading As Single, DailySpreadToAdd As Single, siteCustomisedAward As CustomisedAward,
																Optional CostCentre As String = "") As Single
			Get
				Dim lLoop As Integer
				Dim lUBound As Integer
				Dim lIndex As Integer

				ActualWages = 0
				lUBound = Day.Shifts.Count - 1
				For lLoop = 0 To lUBound
					lIndex = IndexOf(stfUse, Day.Shifts(lLoop).StaffCode, True)
					' OrElse short-circuits, so stfUse.Items is never indexed with -1.
					If (lIndex = -1) OrElse Not ExcludeFromBudget(stfUse.Items(lIndex), SiteCode, False, False) Then
						If (lIndex = -1) OrElse (CostCentre = "") OrElse (stfUse.Items(lIndex).CostCentre = CostCentre) Then
							ActualWages = ActualWages + GetDepartmentWage(Day.Shifts(lLoop), Department, False, Columns, siteCustomisedAward)
						End If
					End If
				Next
				' The loading applies only to the summed base, and the spread is added once per
				' call afterwards. With a base of 1000, a loading of 10 and a spread of 50, the
				' result is 1000 + 100 + 50 = 1150.
				ActualWages = ActualWages + ((ActualWages * (PercentageBudgetLoading / 100)) + DailySpreadToAdd)
			End Get
		End Property

		''' <summary>
		''' Same as the single-department ActualWages, except that GetDepartmentWage receives the
		''' list of departments.
		''' </summary>
		Public ReadOnly Property ActualWages(Day As Day, SiteCode As String, Columns As List(Of PayGroup.Column), stfUse As StaffList, Departments As List(Of String), PercentageBudgetLoading As Single, DailySpreadToAdd As Single, siteCustomisedAward As CustomisedAward,
																Optional CostCentre As String = "") As Single
			Get
				Dim lLoop As Integer
				Dim lUBound As Integer
				Dim lIndex As Integer

				ActualWages = 0
				lUBound = Day.Shifts.Count - 1
				For lLoop = 0 To lUBound
					lIndex = IndexOf(stfUse, Day.Shifts(lLoop).StaffCode, True)
					If (lIndex = -1) OrElse Not ExcludeFromBudget(stfUse.Items(lIndex), SiteCode, False, False) Then
						If (lIndex = -1) OrElse (CostCentre = "") OrElse (stfUse.Items(lIndex).CostCentre = CostCentre) Then
							ActualWages = ActualWages + GetDepartmentWage(Day.Shifts(lLoop), Departments, False, Columns, siteCustomisedAward)
						End If
					End If
				Next
				ActualWages = ActualWages + ((ActualWages * (PercentageBudgetLoading / 100)) + DailySpreadToAdd)
			End Get
		End Property

		''' <summary>
		''' Adds TotalDepartmentMinutes for every shift that passes the cost-centre test. Budget
		''' exclusion is not checked here. outWorkedStaff is reset to 0 and then counts shifts with
		''' more than zero minutes, so a staff code that appears on two shifts is counted twice.
		''' </summary>
		Public Function ActualMinutes(Day As Day, stfUse As StaffList, Department As String, RolesToInclude As List(Of String), Optional CostCentre As String = "", Optional ByRef outWorkedStaff As Integer = 0) As Long
			Dim lLoop As Integer
			Dim lUBound As Integer
			Dim lIndex As Integer
			Dim minsWorked As Long

			'Returns the total minutes worked by staff for the specified department on the Day requested
			ActualMinutes = 0
			outWorkedStaff = 0
			lUBound = Day.Shifts.Count - 1
			For lLoop = 0 To lUBound
				lIndex = IndexOf(stfUse, Day.Shifts(lLoop).StaffCode, True)
				' An unknown staff code always passes, as in ActualWages, and an empty CostCentre
				' lets every shift through.
				If (lIndex = -1) OrElse (CostCentre = "") OrElse (stfUse.Items(lIndex).CostCentre = CostCentre) Then
					minsWorked = TotalDepartmentMinutes(Day.Shifts(lLoop), Department, RolesToInclude)
					' A shift with zero minutes still goes into the sum (adding 0) but does not
					' add to the staff count.
					If minsWorked > 0 Then
						outWorkedStaff = outWorkedStaff + 1
					End If
					ActualMinutes = ActualMinutes + minsWorked
				End If
			Next
		End Function

		''' <summary>
		''' Same as the single-department ActualMinutes, except that TotalDepartmentMinutes receives
		''' the list of departments.
		''' </summary>
		Public Function ActualMinutes(Day As Day, stfUse As StaffList, Departments As List(Of String), RolesToInclude As List(Of String), Optional CostCentre As String = "", Optional ByRef outWorkedStaff As Integer = 0) As Long
			Dim lLoop As Integer
			Dim lUBound As Integer
			Dim lIndex As Integer
			Dim minsWorked As Long
			'Returns the total minutes worked by staff for the specified department on the Day requested
			ActualMinutes = 0
			outWorkedStaff = 0
			lUBound = Day.Shifts.Count - 1
			For lLoop = 0 To lUBound
				lIndex = IndexOf(stfUse, Day.Shifts(lLoop).StaffCode, True)
				If (lIndex = -1) OrElse (CostCentre = "") OrElse (stfUse.Items(lIndex).CostCentre = CostCentre) Then
					minsWorked = TotalDepartmentMinutes(Day.Shifts(lLoop), Departments, RolesToInclude)
					If minsWorked > 0 Then
						outWorkedStaff = outWorkedStaff + 1
					End If
					ActualMinutes = ActualMinutes + minsWorked
				End If
			Next
		End Function


		''' <summary>
		''' Uses TotalDepartmentRoleMinutes with the same cost-centre rule as ActualMinutes.
		''' outNonWorkedStaff is not reset here, so a value passed in by reference is incremented on
		''' top of what it already holds.
		''' </summary>
		Public Function ActualMinutesInRoles(Day As Day, stfUse As StaffList, Department As String, RolesToInclude As List(Of String), Optional CostCentre As String = "", Optional ByRef outNonWorkedStaff As Integer = 0) As Long
			Dim lLoop As Integer
			Dim lUBound As Integer
			Dim lIndex As Integer
			Dim minsNonWorked As Long

			'Returns the total minutes worked by staff for the specified department on the Day requested .. ONLY for the role(s) passed in.
			ActualMinutesInRoles = 0
			lUBound = Day.Shifts.Count - 1
			For lLoop = 0 To lUBound
				lIndex = IndexOf(stfUse, Day.Shifts(lLoop).StaffCode, True)
				If (lIndex = -1) OrElse (CostCentre = "") OrElse (stfUse.Items(lIndex).CostCentre = CostCentre) Then
					minsNonWorked = TotalDepartmentRoleMinutes(Day.Shifts(lLoop), Department, RolesToInclude)
					If minsNonWorked > 0 Then
						outNonWorkedStaff = outNonWorkedStaff + 1
					End If
					ActualMinutesInRoles = ActualMinutesInRoles + minsNonWorked
				End If
			Next
		End Function

		''' <summary>
		''' Sums GetPaidSplitMinutesForDepartment over every shift, with no staff lookup, budget
		''' exclusion or cost-centre filter. An empty Day gives 0.
		''' </summary>
		Public Function MinutesPaidForDepartment(Day As Day, Department As String) As Long
			Dim lLoop As Integer
			Dim lUBound As Integer

			MinutesPaidForDepartment = 0

			lUBound = Day.Shifts.Count - 1
			For lLoop = 0 To lUBound
				MinutesPaidForDepartment = MinutesPaidForDepartment + GetPaidSplitMinutesForDepartment(Day.Shifts(lLoop), Department, True)
			Next
		End Function

		''' <summary>
		''' Same as MinutesPaidForDepartment, with a list of departments passed through.
		''' </summary>
		Public Function MinutesPaidForDepartments(Day As Day, Departments As List(Of String)) As Long
			Dim lLoop As Integer
			Dim lUBound As Integer

			MinutesPaidForDepartments = 0

			lUBound = Day.Shifts.Count - 1
			For lLoop = 0 To lUBound
				MinutesPaidForDepartments = MinutesPaidForDepartments + GetPaidSplitMinutesForDepartment(Day.Shifts(lLoop), Departments, True)
			Next
		End Function

		''' <summary>
		''' Sorts Day.Shifts in place with a ShiftSorter built from the given options. The order is
		''' worked out entirely in ShiftSorter.Compare.
		''' </summary>
		Public Sub Sort(ByRef Day As Day, ByVal SiteCode As String, ByVal Staff As StaffList, ByVal SortByName As Boolean, ByVal ShowSurnameLast As Boolean, IsUseXero As Boolean, IsPayroll As Boolean)
			Day.Shifts.Sort(New ShiftSorter(SiteCode, Staff, SortByName, ShowSurnameLast, IsUseXero, IsPayroll))
		End Sub

		''' <summary>
		''' Picks CustomRowSorter, which resolves names through StaffName against a StaffList.
		''' </summary>
		Public Sub CustomSort(ByRef Day As Day,
												ByVal SiteCode As String,
												ByVal Staff As StaffList,
												ByVal SortMethod As enmTimeSort,
												ByVal IsUseXero As Boolean,
												ByVal IsPayroll As Boolean,
												ByVal SortByName As Boolean,
												ByVal StaffCodeOrder As List(Of String),
												ByVal ShowSurnameLast As Boolean)
			Day.Shifts.Sort(New CustomRowSorter(SiteCode, Staff, SortMethod, IsUseXero, IsPayroll, SortByName, StaffCodeOrder, ShowSurnameLast))
		End Sub

		Private Function EarliestBlankRole(oShift As ObsaTo.Core.Timesheet.Shift) As Integer
			Dim lLoop As Integer
			Dim lUBound As Integer

			'Returns the index of the first shift split that has a role.. if no split has a role,
			'then -1 is returned
			lUBound = oShift.Splits.Count - 1
			For lLoop = 0 To lUBound
				' VB string equality treats Nothing as equal to "", so a split whose Role is
				' Nothing counts as having no role. With no splits the loop does not run and -1 is
				' returned.
				If oShift.Splits(lLoop).Role <> "" Then Return lLoop
			Next
			Return -1
		End Function

		''' <summary>
		''' Overload for staff held in a SortedList keyed by staff code. CustomRowSorter2 looks
		''' names up directly by key instead of going through StaffName.
		''' </summary>
		Public Sub CustomSort(ByRef Day As Day, ByVal SiteCode As String, ByVal Staff As SortedList(Of String, StaffListItem), ByVal SortMethod As enmTimeSort, ByVal IsUseXero As Boolean, ByVal IsPayroll As Boolean, ByVal SortByName As Boolean,
														ByVal StaffCodeOrder As List(Of String), ByVal ShowSurnameLast As Boolean)
			Day.Shifts.Sort(New CustomRowSorter2(SiteCode, Staff, SortMethod, IsUseXero, IsPayroll, SortByName, StaffCodeOrder, ShowSurnameLast))
		End Sub


		''' <summary>
		''' Ordering when SortByName is true: by staff name alone. Otherwise, shifts that have
		''' splits come before shifts without any. Shifts with splits are grouped by the department
		''' of their first split in String.Compare order, and ordered by name within a department.
		''' For example, with "Bar" for Ann and "Kitchen" for Bob, Ann comes first whatever the
		''' names.
		''' </summary>
		<Serializable()>
		Private Class ShiftSorter
			Implements System.Collections.Generic.IComparer(Of ObsaTo.Core.Timesheet.Shift)
			''' <summary>
			''' These fields are set only in the constructor, so every Compare during one Sort call
			''' sees the same settings.
			''' </summary>
			Private msSiteCode As String
			Private mbSortByName As Boolean
			Private mStaff As StaffList
			Private mbShowSurnameLast As Boolean
			Private mIsUseXero As Boolean
			Private mIsPayroll As Boolean

			Public Sub New(ByVal SiteCode As String, ByVal Staff As StaffList, ByVal SortByName As Boolean, ByVal ShowSurnameLast As Boolean, ByVal IsUseXero As Boolean, ByVal IsPayroll As Boolean)
				msSiteCode = SiteCode
				mStaff = Staff
				mbSortByName = SortByName
				mbShowSurnameLast = ShowSurnameLast
				mIsUseXero = IsUseXero
				mIsPayroll = IsPayroll
			End Sub

			Public Function Compare(x As ObsaTo.Core.Timesheet.Shift, y As ObsaTo.Core.Timesheet.Shift) As Integer Implements System.Collections.Generic.IComparer(Of ObsaTo.Core.Timesheet.Shift).Compare
				Dim lNames As String
				Dim rNames As String

				If mbSortByName Then
					lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
					rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
					Return String.Compare(lNames, rNames)
				End If

				' A shift with no splits goes after any shift that has splits. Two such shifts
				' fall back to name order.
				If x.Splits.Count = 0 Then
					If y.Splits.Count <> 0 Then Return 1

					lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
					rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
					Return String.Compare(lNames, rNames)
				End If

				' This point is reached only when x has splits, so x sorts before a y that has
				' none.
				If y.Splits.Count = 0 Then Return -1

				If x.Splits(0).Department = y.Splits(0).Department Then
					lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
					rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
					Return String.Compare(lNames, rNames)
				End If

				' Departments are compared with String.Compare, which is culture-sensitive, not
				' ordinal.
				Return String.Compare(x.Splits(0).Department, y.Splits(0).Department)
			End Function
		End Class

		''' <summary>
		''' Comparer whose rule depends on mSortMethod. The ROSTER case repeats ShiftSorter's
		''' ordering exactly, and the other cases order by name, payroll code, times, role, a
		''' supplied code order, or department.
		''' </summary>
		<Serializable()>
		Private Class CustomRowSorter
			Implements System.Collections.Generic.IComparer(Of ObsaTo.Core.Timesheet.Shift)
			Private msSiteCode As String
			Private mSortMethod As enmTimeSort
			Private mStaff As StaffList
			Private mIsUseXero As Boolean
			Private mIsPayroll As Boolean
			Private mbSortByName As Boolean
			Private mStaffCodeOrder As List(Of String)
			Private mbShowSurnameLast As Boolean

			Public Sub New(ByVal SiteCode As String, ByVal Staff As StaffList, ByVal SortMethod As enmTimeSort, ByVal IsUseXero As Boolean, ByVal IsPayroll As Boolean, ByVal SortByName As Boolean,
								ByVal StaffCodeOrder As List(Of String), ByVal ShowSurnameLast As Boolean)
				msSiteCode = SiteCode
				mStaff = Staff
				mSortMethod = SortMethod
				mIsUseXero = IsUseXero
				mIsPayroll = IsPayroll
				mbSortByName = SortByName
				mStaffCodeOrder = StaffCodeOrder
				mbShowSurnameLast = ShowSurnameLast
			End Sub

			Public Function Compare(x As ObsaTo.Core.Timesheet.Shift, y As ObsaTo.Core.Timesheet.Shift) As Integer Implements System.Collections.Generic.IComparer(Of ObsaTo.Core.Timesheet.Shift).Compare
				Dim lNames As String
				Dim rNames As String
				Dim xPayrollCode As String
				Dim yPayrollCode As String
				Dim xIdx As Integer
				Dim yIdx As Integer
				Dim xBlankRole As Integer
				Dim xBlankRoleText As String
				Dim yBlankRole As Integer
				Dim yBlankRoleText As String
				Dim xDeptName As String
				Dim yDeptName As String

				Select Case mSortMethod
					Case enmTimeSort.ROSTER
						If mbSortByName Then
							lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							Return String.Compare(lNames, rNames)
						End If

						If x.Splits.Count = 0 Then
							If y.Splits.Count <> 0 Then Return 1

							lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							Return String.Compare(lNames, rNames)
						End If

						If y.Splits.Count = 0 Then Return -1

						If x.Splits(0).Department = y.Splits(0).Department Then
							lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, True, mbShowSurnameLast, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							Return String.Compare(lNames, rNames)
						End If

						Return String.Compare(x.Splits(0).Department, y.Splits(0).Department)
					' FIRST_NAME and SURNAME differ only in the fourth argument to StaffName, True
					' here and False for SURNAME.
					Case enmTimeSort.FIRST_NAME
						lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, True, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
						rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, True, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
						Return String.Compare(lNames, rNames)
					Case enmTimeSort.SURNAME
						lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, False,
																		  x.StaffCode, mIsUseXero,
																		  mIsPayroll, False, False, "", False, False)
						rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, False,
																		   y.StaffCode, mIsUseXero,
																		   mIsPayroll, False, False, "", False, False)
						Return String.Compare(lNames, rNames)
					Case enmTimeSort.PAYROLL_CODE
						' Both payroll codes start empty. They go through StaffName and then,
						' together with the two names, to ComparePayrollCodes, which decides the
						' result.
						xPayrollCode = ""
						yPayrollCode = ""
						lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, False,
																		 x.StaffCode, mIsUseXero,
																		 mIsPayroll, False, False, xPayrollCode, False, False)
						rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, False,
																		   y.StaffCode, mIsUseXero,
																		   mIsPayroll, False, False, yPayrollCode, False, False)
						Return ComparePayrollCodes(lNames, rNames, xPayrollCode, yPayrollCode)
					' Shifts with no splits go last and two empty shifts are equal. Otherwise
					' CompareTo orders by the StartTime of the first split.
					Case enmTimeSort.START_TIME
						If x.Splits.Count = 0 Then
							If y.Splits.Count = 0 Then Return 0
							Return 1
						End If
						If y.Splits.Count = 0 Then Return -1
						Return x.Splits(0).StartTime.CompareTo(y.Splits(0).StartTime)
					Case enmTimeSort.END_TIME
						If x.Splits.Count = 0 Then
							If y.Splits.Count = 0 Then Return 0
							Return 1
						End If
						If y.Splits.Count = 0 Then Return -1
						' Uses the EndTime of the last split, so a shift is ordered by when its
						' final split finishes.
						Return x.Splits(x.Splits.Count - 1).EndTime.CompareTo(y.Splits(y.Splits.Count - 1).EndTime)
					' Each shift's role text is the Role of its first split that has one, or "" if
					' none does. If both are blank, the shifts are ordered by name. Otherwise the
					' arguments are swapped, giving descending role order, and a shift with a role
					' comes before one without because "" compares lower. For example, "Waiter"
					' sorts before "Chef", and "Chef" sorts before blank.
					Case enmTimeSort.ROLE
						xBlankRole = EarliestBlankRole(x)
						xBlankRoleText = ""
						If (x.Splits.Count > 0) AndAlso (xBlankRole > -1) Then
							xBlankRoleText = x.Splits(xBlankRole).Role
						End If
						yBlankRole = EarliestBlankRole(y)
						yBlankRoleText = ""
						If (y.Splits.Count > 0) AndAlso (yBlankRole > -1) Then
							yBlankRoleText = y.Splits(yBlankRole).Role
						End If

						If (xBlankRoleText = "") AndAlso (yBlankRoleText = "") Then
							lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, True, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, True, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							Return String.Compare(lNames, rNames)
						End If
						Return String.Compare(yBlankRoleText, xBlankRoleText)
					' Orders by position in mStaffCodeOrder, which must not be Nothing for this
					' case. Codes missing from the list go last, and two missing codes are equal
					' because both positions are -1. With the order [B, A], B comes before A.
					Case enmTimeSort.ROSTER_STAFF_NAME_ORDER
						xIdx = mStaffCodeOrder.IndexOf(x.StaffCode)
						yIdx = mStaffCodeOrder.IndexOf(y.StaffCode)
						If xIdx = yIdx Then Return 0
						If xIdx = -1 Then Return 1
						If yIdx = -1 Then Return -1
						If xIdx < yIdx Then Return -1
						Return 1
					' Any other sort method groups by the department of the first split and then
					' by name. Here a shift with no splits uses "" as its department, which
					' String.Compare puts before any named department, so empty shifts come first,
					' unlike in ROSTER.
					Case Else
						xDeptName = ""
						If x.Splits.Count > 0 Then
							xDeptName = x.Splits(0).Department
						End If
						yDeptName = ""
						If y.Splits.Count > 0 Then
							yDeptName = y.Splits(0).Department
						End If

						If xDeptName = yDeptName Then
							lNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, True, x.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							rNames = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(msSiteCode, mStaff, False, True, y.StaffCode, mIsUseXero, mIsPayroll, False, False, "", False, False)
							Return String.Compare(lNames, rNames)
						End If
						Return String.Compare(xDeptName, yDeptName)
				End Select
			End Function
		End Class

		''' <summary>
		''' Same ordering rules as CustomRowSorter, but names come from modAPIStaffListItem.FullName
		''' on the SortedList entry. Tie-breaks by name in ROSTER, ROLE, PAYROLL_CODE and the
		''' default case all pass mbShowSurnameLast and True to GetStaffName.
		''' </summary>
		<Serializable()>
		Private Class CustomRowSorter2
			Implements System.Collections.Generic.IComparer(Of ObsaTo.Core.Timesheet.Shift)
			Private msSiteCode As String
			Private mSortMethod As enmTimeSort
			Private mStaff As SortedList(Of String, StaffListItem)
			Private mIsUseXero As Boolean
			Private mIsPayroll As Boolean
			Private mbSortByName As Boolean
			Private mStaffCodeOrder As List(Of String)
			Private mbShowSurnameLast As Boolean


			Public Sub New(ByVal SiteCode As String, ByVal Staff As SortedList(Of String, StaffListItem), ByVal SortMethod As enmTimeSort, ByVal IsUseXero As Boolean, ByVal IsPayroll As Boolean, ByVal SortByName As Boolean,
								ByVal StaffCodeOrder As List(Of String), ByVal ShowSurnameLast As Boolean)
				msSiteCode = SiteCode
				mStaff = Staff
				mSortMethod = SortMethod
				mIsUseXero = IsUseXero
				mIsPayroll = IsPayroll
				mbSortByName = SortByName
				mStaffCodeOrder = StaffCodeOrder
				mbShowSurnameLast = ShowSurnameLast
			End Sub

			''' <summary>
			''' For a code with no entry, this returns placeholder text containing the code rather
			''' than throwing. Such shifts therefore sort as if they were named with that text.
			''' </summary>
			Private Function GetStaffName(ByVal StaffCode As String, ByVal SurnameFirst As Boolean, ByVal UseDisplayName As Boolean) As String
				If mStaff.ContainsKey(StaffCode) Then
					Return modAPIStaffListItem.FullName(msSiteCode, mStaff(StaffCode), SurnameFirst, UseDisplayName, mIsUseXero, mIsPayroll, False, False, False, False)
				Else
					Return "No Staff Member with Code : " + StaffCode
				End If
			End Function

			Public Function Compare(x As ObsaTo.Core.Timesheet.Shift, y As ObsaTo.Core.Timesheet.Shift) As Integer Implements System.Collections.Generic.IComparer(Of ObsaTo.Core.Timesheet.Shift).Compare
				Dim lNames As String
				Dim rNames As String
				Dim xPayrollCode As String
				Dim yPayrollCode As String
				Dim xIdx As Integer
				Dim yIdx As Integer
				Dim xBlankRole As Integer
				Dim xBlankRoleText As String
				Dim yBlankRole As Integer
				Dim yBlankRoleText As String
				Dim xDeptName As String
				Dim yDeptName As String

				Select Case mSortMethod
					Case enmTimeSort.ROSTER
						If mbSortByName Then
							lNames = GetStaffName(x.StaffCode, mbShowSurnameLast, True)
							rNames = GetStaffName(y.StaffCode, mbShowSurnameLast, True)
							Return String.Compare(lNames, rNames)
						End If

						If x.Splits.Count = 0 Then
							If y.Splits.Count <> 0 Then Return 1

							lNames = GetStaffName(x.StaffCode, mbShowSurnameLast, True)
							rNames = GetStaffName(y.StaffCode, mbShowSurnameLast, True)
							Return String.Compare(lNames, rNames)
						End If

						If y.Splits.Count = 0 Then Return -1

						If x.Splits(0).Department = y.Splits(0).Department Then
							lNames = GetStaffName(x.StaffCode, mbShowSurnameLast, True)
							rNames = GetStaffName(y.StaffCode, mbShowSurnameLast, True)
							Return String.Compare(lNames, rNames)
						End If

						Return String.Compare(x.Splits(0).Department, y.Splits(0).Department)
					Case enmTimeSort.FIRST_NAME
						' FIRST_NAME passes False as the second argument and SURNAME passes True.
						' Neither uses the display-name flag.
						lNames = GetStaffName(x.StaffCode, False, False)
						rNames = GetStaffName(y.StaffCode, False, False)
						Return String.Compare(lNames, rNames)
					Case enmTimeSort.SURNAME
						lNames = GetStaffName(x.StaffCode, True, False)
						rNames = GetStaffName(y.StaffCode, True, False)
						Return String.Compare(lNames, rNames)
					Case enmTimeSort.PAYROLL_CODE
						' The payroll code is read straight from ExternalPayrollCode, and is ""
						' when the staff code has no entry.
						If mStaff.ContainsKey(x.StaffCode) Then
							xPayrollCode = mStaff(x.StaffCode).ExternalPayrollCode
						Else
							xPayrollCode = ""
						End If
						If mStaff.ContainsKey(y.StaffCode) Then
							yPayrollCode = mStaff(y.StaffCode).ExternalPayrollCode
						Else
							yPayrollCode = ""
						End If
						' ComparePayrollCodes receives names built with mbShowSurnameLast and the
						' display-name flag, along with both payroll codes.
						Return ComparePayrollCodes(GetStaffName(x.StaffCode, mbShowSurnameLast, True), GetStaffName(y.StaffCode, mbShowSurnameLast, True), xPayrollCode, yPayrollCode)
					Case enmTimeSort.START_TIME
						If x.Splits.Count = 0 Then
							If y.Splits.Count = 0 Then Return 0
							Return 1
						End If
						If y.Splits.Count = 0 Then Return -1
						Return x.Splits(0).StartTime.CompareTo(y.Splits(0).StartTime)
					Case enmTimeSort.END_TIME
						If x.Splits.Count = 0 Then
							If y.Splits.Count = 0 Then Return 0
							Return 1
						End If
						If y.Splits.Count = 0 Then Return -1
						Return x.Splits(x.Splits.Count - 1).EndTime.CompareTo(y.Splits(y.Splits.Count - 1).EndTime)
					Case enmTimeSort.ROLE
						xBlankRole = EarliestBlankRole(x)
						xBlankRoleText = ""
						If (x.Splits.Count > 0) AndAlso (xBlankRole > -1) Then
							xBlankRoleText = x.Splits(xBlankRole).Role
						End If
						yBlankRole = EarliestBlankRole(y)
						yBlankRoleText = ""
						If (y.Splits.Count > 0) AndAlso (yBlankRole > -1) Then
							yBlankRoleText = y.Splits(yBlankRole).Role
						End If

						If (xBlankRoleText = "") AndAlso (yBlankRoleText = "") Then
							lNames = GetStaffName(x.StaffCode, mbShowSurnameLast, True)
							rNames = GetStaffName(y.StaffCode, mbShowSurnameLast, True)
							Return String.Compare(lNames, rNames)
						End If
						Return String.Compare(yBlankRoleText, xBlankRoleText)
					Case enmTimeSort.ROSTER_STAFF_NAME_ORDER
						' Same rule as in CustomRowSorter: listed codes in list order, unlisted
						' codes last and equal to each other.
						xIdx = mStaffCodeOrder.IndexOf(x.StaffCode)
						yIdx = mStaffCodeOrder.IndexOf(y.StaffCode)
						If xIdx = yIdx Then Return 0
						If xIdx = -1 Then Return 1
						If yIdx = -1 Then Return -1
						If xIdx < yIdx Then Return -1
						Return 1
					' Same as CustomRowSorter's default case: a shift with no splits has
					' department "" and sorts before named departments. Name ties use
					' GetStaffName.
					Case Else
						xDeptName = ""
						If x.Splits.Count > 0 Then
							xDeptName = x.Splits(0).Department
						End If
						yDeptName = ""
						If y.Splits.Count > 0 Then
							yDeptName = y.Splits(0).Department
						End If

						If xDeptName = yDeptName Then
							lNames = GetStaffName(x.StaffCode, mbShowSurnameLast, True)
							rNames = GetStaffName(y.StaffCode, mbShowSurnameLast, True)
							Return String.Compare(lNames, rNames)
						End If
						Return String.Compare(xDeptName, yDeptName)
				End Select
			End Function

		End Class

	End Module

End Namespace
