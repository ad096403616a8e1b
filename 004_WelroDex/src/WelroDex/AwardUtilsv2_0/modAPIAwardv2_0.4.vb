' Interprets one staff member's collated timesheet row for a one- or two-week period under a pay
' group's award setup, changing rCollated and the matching pay spread row in place.
' ProcessAwardRows gathers the pay group's roles, takes carried-over splits and public-holiday
' parts from the previous timesheet, and splits and merges shifts. It then runs overtime, pay
' group rules, per-role rules, allowances, advanced or standard overtime, penalty accounting,
' calculations and percentage loadings. Overtime splits gathered into otSplits during the overtime
' pass are appended to the row only at the very end, after every rule pass has run.
Imports WelroDex.TimesheetUtilsv2_0
Imports ObsaTo.Core

Namespace WelroDex.AwardUtilsv2_0
	Partial Public Module modAPIAwardv2_0
		Partial Public Class Interpreter

#Region "Interpretation"

			<System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
			Private Sub ProcessAwardRows(ByVal frmOwner As Form,
										 ByVal sEE_Code As String,
										 ByVal eClock As StaffListItem,
										 ByRef rCollated As modAPIAwardCollatedRowv2_0.CollatedTimesheetRow,
										 ByVal oPayGroup As Group,
										 ByVal dateSunday As Date,
										 ByRef pastTimesheets As List(Of List(Of Timesheet.PHPart)),
										 ByVal sDept As String,
										 ByVal eTimesheet As Timesheet,
										 ByVal spread As modAPIAwardPaySpreadv2_0.PaySpread,
										 ByVal baseTimesheets As EightFourTwoWeekBaseTS,
										 ByVal bAPINextYear As Boolean,
										 ByVal bWeeklyAward As Boolean)

				'Staff who start after the end of the period have nothing to interpret
				If eClock.StartDate.Set Then
					' A weekly period ends on dateSunday+6 and a fortnightly one on dateSunday+13,
					' compared by date only. For example, with a fortnightly award and dateSunday
					' on the 1st, a start date of the 15th exits here, while the 14th goes on.
					If eClock.StartDate.Value.Date > dateSunday.Date.AddDays(If(bWeeklyAward, 6, 13)) Then
						Exit Sub
					End If
				End If

				Dim psRow As modAPIAwardPaySpreadv2_0.PaySpread.Row = Nothing
				' When no spread row matches the staff code, psRow stays Nothing and every later
				' pay spread adjustment is skipped.
				Dim iSpreadRow As Integer = IndexOfRow(spread.Rows, rCollated.StaffCode)
				If iSpreadRow <> -1 Then
					psRow = spread.Rows(iSpreadRow)
				End If

				Dim roles As New List(Of Role)
				Dim allowanceRoles As New List(Of Role)
				' Holds 14 entries, indexes 0 to 13, one per day of a fortnight. Entries start as
				' Nothing until ExtractOvertimeSplits fills them.
				Dim otSplits(13) As List(Of Timesheet.Split)
				Dim naExceptionRoles As New List(Of String)

				'Collect the roles that apply to this pay group
				For iRole As Integer = 0 To _timesheet.PayGroups.Roles.Count - 1
					With _timesheet.PayGroups.Roles(iRole)
						' Roles with OptAllow set go only to allowanceRoles, so they never reach
						' the worked or leave lists or the rule passes, and are handled only by
						' ApplyAllowanceRules.
						If .ApplicGroups.Contains(oPayGroup.Name) Then
							If _timesheet.PayGroups.Roles(iRole).OptAllow.Set Then
								allowanceRoles.Add(_comodMain.Clone(Of Role)(_timesheet.PayGroups.Roles(iRole)))
							Else
								roles.Add(_comodMain.Clone(Of Role)(_timesheet.PayGroups.Roles(iRole)))
								' NA exception names are collected only for non-allowance roles
								' and are passed to both DailyShiftList builds.
								If .NAExceptions Then
									naExceptionRoles.Add(.Name)
								End If
							End If
						End If
					End With
				Next iRole

				Dim prevSplits As APIIDList(Of Timesheet.Split) = Nothing
				Dim phParts As New List(Of Timesheet.PHPart)
				' With no previous timesheet, prevSplits stays Nothing and phParts stays empty.
				If eTimesheet IsNot Nothing Then
					'Splits carried over from the last day of the previous period
					With modAPIAwardCollatedRowv2_0.GetCollatedTimesheetRow(eTimesheet, DirectCast(GetStaffCode(eClock), String)).Days(If(bWeeklyAward, 6, 13))
						If .Shift IsNot Nothing Then
							prevSplits = .Shift.Splits
						End If
					End With

					phParts = eTimesheet.Days(GetEndDate(eTimesheet)).PHParts

					' Runs backwards so RemoveAt does not shift parts not yet visited. The test
					' keeps parts whose start is on or before dateSunday and whose end is on or
					' after it, for example a part from the 30th to the 2nd with dateSunday on the
					' 1st.
					For iPH As Integer = phParts.Count - 1 To 0 Step -1
						If DateDiff(DateInterval.Day, phParts(iPH).StartDate, dateSunday) >= 0 AndAlso DateDiff(DateInterval.Day, phParts(iPH).EndDate, dateSunday) <= 0 Then
							' A part that covers dateSunday is removed when pastTimesheets(0) is
							' empty, or when any entry in it does not itself cover dateSunday.
							' Exit For stops the same index from being removed twice.
							If pastTimesheets(0).Count = 0 Then
								phParts.RemoveAt(iPH)
							Else
								For iPast As Integer = 0 To pastTimesheets(0).Count - 1
									If DateDiff(DateInterval.Day, pastTimesheets(0)(iPast).StartDate, dateSunday) < 0 OrElse DateDiff(DateInterval.Day, pastTimesheets(0)(iPast).EndDate, dateSunday) > 0 Then
										phParts.RemoveAt(iPH)
										Exit For
									End If
								Next iPast
							End If
						End If
					Next iPH
				End If

				' When KeepWrappedPenaltiesOnSameDay is set, wrapping is off whatever the business
				' hours are.
				Dim bWrapOverMidnight As Boolean = If(_timesheet.PayGroups.KeepWrappedPenaltiesOnSameDay, False, _comodMain.BusinessHoursIncludeMidnight(GetGarviDexSettings()))

				' This first list reflects the shifts before public-holiday splitting and is the
				' one the splitters receive. It is built again further down once the splits have
				' changed.
				Dim dailyShifts As New modAPIAwardDailyShiftv2_0.DailyShiftList(GetGarviDexSettings().BusinessHours.Span, GetGarviDexSettings().SplitBreakDifferential, dateSunday, _timesheet.PayGroups, rCollated, prevSplits, False, bWeeklyAward, naExceptionRoles)

				' Both splitters take the same arguments. The pay group flag alone decides whether
				' the legacy rules or the shifted-part windows are used.
				If _timesheet.PayGroups.UseLegacyPHRules Then
					PublicHolidaySplitter(rCollated, dailyShifts, dateSunday, pastTimesheets, bWrapOverMidnight, phParts, bWeeklyAward)
				Else
					SplitShiftsByShiftedPartWindows(rCollated, dailyShifts, dateSunday, pastTimesheets, bWrapOverMidnight, phParts, bWeeklyAward)
				End If

				' Roles are cleared and overtime is marked before adjacent splits are merged, so
				' the merge works on the cleaned splits.
				ClearInvalidRolesAndMarkOT(rCollated, oPayGroup, roles)
				MergeAdjacentSplits(rCollated)

				'Rebuild the daily shifts now that the splits have changed
				dailyShifts = New modAPIAwardDailyShiftv2_0.DailyShiftList(GetGarviDexSettings().BusinessHours.Span, GetGarviDexSettings().SplitBreakDifferential, dateSunday, _timesheet.PayGroups, rCollated, prevSplits, False, bWeeklyAward, naExceptionRoles)

				Dim workedRoles As New List(Of String)
				Dim workedOrLeaveRoles As New List(Of String)
				Dim onTopOfSalaryRoles As New List(Of String)

				' A role that is both worked and leave appears once in workedOrLeaveRoles. Only
				' the worked names go into the AwardContext.
				For iRole As Integer = 0 To roles.Count - 1
					If roles(iRole).IsWorked Then
						workedRoles.Add(roles(iRole).Name)
					End If
					If roles(iRole).IsWorked OrElse roles(iRole).IsLeave Then
						workedOrLeaveRoles.Add(roles(iRole).Name)
					End If
					If roles(iRole).OnTopOfSalary Then
						onTopOfSalaryRoles.Add(roles(iRole).Name)
					End If
				Next iRole

				Dim context As New AwardContext With {.BaseTimesheet = baseTimesheets, .Text = rCollated.StaffCode, .Names = workedRoles}

				'Overtime
				If oPayGroup.OT.Use Then
					' Weekly overtime marking runs only when a positive weekly limit on starts is
					' configured.
					If oPayGroup.OT.MaxStarts.PerWeek > 0 Then
						MarkWeeklyOvertime(dateSunday, rCollated, oPayGroup, workedRoles)
					End If

					' The same two-element array goes to both ApplyWrapRules calls, so any counts
					' the first call records are visible to the second. The False pass runs only
					' when OverSecondMins is positive.
					Dim wrapCounts(1) As Integer
					If oPayGroup.OT.OverSecondMins > 0 Then
						ApplyWrapRules(False, dailyShifts, rCollated, pastTimesheets, oPayGroup, prevSplits, roles, wrapCounts)
					End If
					ApplyWrapRules(True, dailyShifts, rCollated, pastTimesheets, oPayGroup, prevSplits, roles, wrapCounts)

					AccumulateOvertime(dateSunday, eClock, rCollated, oPayGroup, baseTimesheets, roles, sEE_Code)
					MergeAdjacentSplits2(rCollated)
					ExtractOvertimeSplits(context, dateSunday, dailyShifts, rCollated, pastTimesheets, oPayGroup, roles, otSplits, bWeeklyAward)

					'Take the overtime out of the pay spread row
					If psRow IsNot Nothing Then
						' Each overtime split is cut out of any pay spread split on the same day
						' that fully contains it. An exact match is removed, a shared start or end
						' is trimmed, and an inner overlap splits the split in two. For example,
						' spread 09:00–17:00 with overtime 12:00–13:00 becomes 09:00–12:00 and
						' 13:00–17:00, both keeping RoleType and Department.
						For iDay As Integer = 0 To 13
							For iOT As Integer = 0 To otSplits(iDay).Count - 1
								With otSplits(iDay)(iOT)
									' The loop runs backwards, so a removal does not skip a split
									' and the tail inserted at iSplit+1 is not visited again.
									For iSplit As Integer = psRow.Days(iDay).Splits.Count - 1 To 0 Step -1
										If .StartTime >= psRow.Days(iDay).Splits(iSplit).StartTime AndAlso .EndTime <= psRow.Days(iDay).Splits(iSplit).EndTime Then
											If .StartTime = psRow.Days(iDay).Splits(iSplit).StartTime AndAlso .EndTime = psRow.Days(iDay).Splits(iSplit).EndTime Then
												psRow.Days(iDay).Splits.RemoveAt(iSplit)
											ElseIf .StartTime = psRow.Days(iDay).Splits(iSplit).StartTime Then
												psRow.Days(iDay).Splits(iSplit).StartTime = .EndTime
											ElseIf .EndTime = psRow.Days(iDay).Splits(iSplit).EndTime Then
												psRow.Days(iDay).Splits(iSplit).EndTime = .StartTime
											Else
												Dim oldEnd As Date = psRow.Days(iDay).Splits(iSplit).EndTime
												psRow.Days(iDay).Splits(iSplit).EndTime = .StartTime
												Dim newSplit As New modAPIAwardPaySpreadv2_0.PaySpread.Split(.EndTime, oldEnd, psRow.Days(iDay).Splits(iSplit).RoleType, psRow.Days(iDay).Splits(iSplit).Department)
												psRow.Days(iDay).Splits.Insert(iSplit + 1, newSplit)
											End If
										End If
									Next iSplit
								End With
							Next iOT
						Next iDay
					End If

					' Overtime is split at midnight only when wrapping over midnight is active and
					' the pay group applies wrap rules to overtime.
					If bWrapOverMidnight AndAlso _timesheet.PayGroups.ApplyWrapRulesToOT Then
						SplitOvertimeAtMidnight(rCollated, pastTimesheets)
					End If
				End If

				'Pay group rules for each day
				For iDay As Integer = 0 To 13
					' Pay group rules run once per day for the whole day, with split index -1 and
					' the role flag False, before any role-specific pass.
					ApplyRoleRules(context, dateSunday, pastTimesheets, bWrapOverMidnight, False, dailyShifts, roles, False, rCollated, iDay, oPayGroup.Rules, oPayGroup.PHRules, oPayGroup.UsePHRules, bWeeklyAward, -1, False, False, False, False)
				Next iDay

				'Role rules
				For iRole As Integer = 0 To roles.Count - 1
					' Of the listed options, only these six run the role's own rules day by day.
					' PROCESS_NORMALLY_FOR_PENALTIES_ONLY and both account-for-penalties options
					' are left out here.
					Select Case roles(iRole).RoleOpt
						Case RoleOption.PROCESS_NORMALLY,
							 RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY,
							 RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY,
							 RoleOption.PROCESS_NORMALLY_FOR_NON_CORE_ONLY,
							 RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY,
							 RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY
							For iDay As Integer = 0 To 13
								ProcessDayRules(context, dateSunday, pastTimesheets, bWrapOverMidnight, _timesheet.PayGroups.KeepWrapOnDayIndex, _timesheet.PayGroups.KeepWrapOnPubHols, dailyShifts, roles, roles(iRole).Name, rCollated, iDay, roles(iRole).Rules, roles(iRole).PHRules, roles(iRole).UsePHRules, bWeeklyAward, -1)
							Next iDay
					End Select

					' The pay group rules are then applied to each split of this role.
					' USE_RULES_AND_ACCOUNT_FOR_PENALTIES is not listed, so for that option
					' bAccountForPenalties only matters in the accounting pass below.
					Select Case roles(iRole).RoleOpt
						Case RoleOption.PROCESS_NORMALLY,
							 RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY,
							 RoleOption.PROCESS_NORMALLY_FOR_PENALTIES_ONLY,
							 RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY,
							 RoleOption.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE,
							 RoleOption.PROCESS_NORMALLY_FOR_NON_CORE_ONLY,
							 RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY,
							 RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY

							Dim bPenaltiesOnly As Boolean = roles(iRole).RoleOpt = RoleOption.PROCESS_NORMALLY_FOR_PENALTIES_ONLY OrElse roles(iRole).RoleOpt = RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_PENALTIES_ONLY
							' For example, USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY gives
							' bPenaltiesOnly False, bAccountForPenalties True and bNonCoreOnly
							' False.
							Dim bAccountForPenalties As Boolean = roles(iRole).RoleOpt = RoleOption.USE_RULES_AND_ACCOUNT_FOR_PENALTIES OrElse roles(iRole).RoleOpt = RoleOption.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE OrElse roles(iRole).RoleOpt = RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_CORE_ONLY
							Dim bNonCoreOnly As Boolean = roles(iRole).RoleOpt = RoleOption.PROCESS_NORMALLY_FOR_NON_CORE_ONLY OrElse roles(iRole).RoleOpt = RoleOption.USE_RULES_AND_ALSO_PROCESS_NORMALLY_FOR_NON_CORE_ONLY

							For iDay As Integer = 0 To 13
								If rCollated.Days(iDay).Shift IsNot Nothing Then
									For iSplit As Integer = 0 To rCollated.Days(iDay).Shift.Splits.Count - 1
										If rCollated.Days(iDay).Shift.Splits(iSplit).Role = roles(iRole).Name Then
											ApplyRoleRules(context, dateSunday, pastTimesheets, bWrapOverMidnight, bPenaltiesOnly, dailyShifts, roles, True, rCollated, iDay, oPayGroup.Rules, oPayGroup.PHRules, oPayGroup.UsePHRules, bWeeklyAward, iSplit, False, bAccountForPenalties, bNonCoreOnly, False)
										End If
									Next iSplit
								End If
							Next iDay
					End Select
				Next iRole

				If allowanceRoles.Count > 0 Then
					ApplyAllowanceRules(rCollated, dateSunday, allowanceRoles)
				End If

				' Advanced overtime and standard overtime are alternatives; exactly one runs when
				' overtime is in use.
				If oPayGroup.OT.Use Then
					If oPayGroup.OT.Advanced.Use Then
						ProcessAllDays(context, dateSunday, rCollated, oPayGroup.OT.Advanced, prevSplits, roles, bWrapOverMidnight, dailyShifts, pastTimesheets, bWeeklyAward)
					Else
						ApplyStandardOvertime(dateSunday, rCollated, oPayGroup, prevSplits, roles, bWrapOverMidnight, dailyShifts, pastTimesheets, bWeeklyAward)
					End If
				End If

				'Roles that account for penalties move their paid minutes into the rule's column
				For iRole As Integer = 0 To roles.Count - 1
					' Each split of the role has its weighted minutes summed, its pay minutes
					' cleared, and the total added to the first rule's column. Roles with no rules
					' are skipped entirely.
					If roles(iRole).RoleOpt = RoleOption.USE_RULES_AND_ACCOUNT_FOR_PENALTIES OrElse roles(iRole).RoleOpt = RoleOption.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE Then
						If roles(iRole).Rules.Count > 0 Then
							Dim iRuleCol As Integer = IndexOfPayColumn(_timesheet.PayGroups, roles(iRole).Rules(0).Col)

							For iDay As Integer = 0 To 13
								If rCollated.Days(iDay).Shift IsNot Nothing Then
									For iSplit As Integer = 0 To rCollated.Days(iDay).Shift.Splits.Count - 1
										If rCollated.Days(iDay).Shift.Splits(iSplit).Role = roles(iRole).Name Then
											Dim iMins As Integer = 0
											For iCol As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
												' CInt rounds the running total at each column. For
												' example, 60 minutes in a column with a multiplier
												' of 1.5 adds 90, so 90000 is stored in
												' MinsNoSpanTimes1000.
												iMins = CInt(iMins + _Split.modAPISplit.GetColMinutes(rCollated.Days(iDay).Shift.Splits(iSplit), iCol, 0) * GetMultiplier(_timesheet.PayGroups.Columns(iCol), _customisedAward))
											Next iCol

											_Split.modAPISplit.ClearPayMinutes(rCollated.Days(iDay).Shift.Splits(iSplit), -1)

											' If the rule's column is not found, the split's
											' minutes stay cleared and nothing is added back.
											If iRuleCol <> -1 Then
												rCollated.Days(iDay).Shift.Splits(iSplit).TSColumns(iRuleCol).MinsNoSpanTimes1000 += iMins * 1000
											End If

											' The pay-non-core option then reapplies the pay group
											' rules to that split with the non-core flag set.
											If roles(iRole).RoleOpt = RoleOption.USE_RULES_AND_ACCOUNT_FOR_PENALTIES_AND_PAY_NON_CORE Then
												ApplyRoleRules(context, dateSunday, pastTimesheets, bWrapOverMidnight, False, dailyShifts, roles, True, rCollated, iDay, oPayGroup.Rules, oPayGroup.PHRules, oPayGroup.UsePHRules, bWeeklyAward, iSplit, False, False, True, False)
											End If
										End If
									Next iSplit
								End If
							Next iDay
						End If
					End If
				Next iRole

				If psRow IsNot Nothing Then
					ClearInvalidPublicHolidayRoles(psRow, dateSunday, roles, pastTimesheets)
				End If

				' Calculations run before ApplyShiftSplits, and both run after all rule and
				' overtime passes.
				ApplyCalculations(frmOwner, eClock, rCollated, oPayGroup, psRow, workedRoles, workedOrLeaveRoles, onTopOfSalaryRoles, sDept, dailyShifts, dateSunday, pastTimesheets, bAPINextYear, bWeeklyAward)
				ApplyShiftSplits(rCollated, dateSunday, sDept, bWeeklyAward)

				'Percentage loadings from one column onto another, paid on the last day of the period
				Dim iLastDay As Integer = If(bWeeklyAward, 6, 13)
				For iCol As Integer = 0 To _timesheet.PayGroups.Columns.Count - 1
					With _timesheet.PayGroups.Columns(iCol)
						If .AddPCToCol <> "" AndAlso .PCToAdd <> 0 Then
							Dim iTargetCol As Integer = IndexOfPayColumn(_timesheet.PayGroups, .AddPCToCol)
							If iTargetCol <> -1 Then
								' The percentage is taken of the column's minutes over the whole
								' row. For example, 600 minutes with PCToAdd 17.5 gives 105 extra
								' minutes, stored as 105000.
								Dim sngExtraMins As Single = GetSplitMinutes(rCollated, iCol) * (.PCToAdd / 100)
								If sngExtraMins <> 0 Then
									With rCollated.Days(iLastDay)
										If .Shift Is Nothing Then
											.Shift = New Timesheet.Shift
										End If

										' With no split on the last day, a zero-length split at
										' midnight in department sDept is created to carry the
										' loading, which always goes on the first split of that
										' day.
										If .Shift.Splits.Count = 0 Then
											Dim newSplit As New Timesheet.Split
											Dim dDay As Date = dateSunday.AddDays(iLastDay)
											newSplit.StartTime = New Date(dDay.Year, dDay.Month, dDay.Day)
											newSplit.EndTime = New Date(dDay.Year, dDay.Month, dDay.Day)
											newSplit.Department = sDept
											.Shift.Splits.Add(newSplit)
										End If

										.Shift.Splits(0).TSColumns(iTargetCol).MinsNoSpanTimes1000 += sngExtraMins * 1000
									End With
								End If
							End If
						End If
					End With
				Next iCol

				'Put the overtime splits back into the collated row
				For iDay As Integer = 0 To 13
					' Days without overtime are left as Nothing and skipped. Each overtime split
					' is added as a copy; the JSON round trip adds a new object rather than the
					' list's own instance.
					If otSplits(iDay) IsNot Nothing Then
						For iSplit As Integer = 0 To otSplits(iDay).Count - 1
							If FASTER Then
								rCollated.Days(iDay).Shift.Splits.Add(APIClone(Of Timesheet.Split)(otSplits(iDay)(iSplit)))
							Else
								rCollated.Days(iDay).Shift.Splits.Add(JSONDeserialise(Of Timesheet.Split)(JSONSerialise(otSplits(iDay)(iSplit), New String() {})))
							End If
						Next iSplit
					End If
				Next iDay

			End Sub

#End Region

		End Class
	End Module
End Namespace
