' Adds batches of staff clock times to weekly clock-time records, choosing the business day each
' time belongs to, optionally relabelling times as alternating clock-ins and clock-outs, and
' optionally saving changed weeks through the Core API. AddClockTimes drives the flow:
' SetupClockResequencing sorts the incoming times and loads, or creates empty, one ClockDetails
' per week covering them with a day of margin. Each time is then placed into the editable copy of
' its week, and touched weeks are submitted. The per-week ClockDetails list is the shared state;
' it is built in ascending, contiguous week order, and the previous-day and neighbouring-week
' lookups depend on that through list positions and date ranges. Business hours, the overlap of
' one day's end with the next day's start, the early clock-in cut-off and the maximum shift length
' (0 read as 14 hours) decide both day placement and in/out labelling.
Imports ObsaTo
Imports StaffEntryLookup
Imports ClockTimeOrdering

Namespace WelroDex
Partial Public Class clAddClockTimes
	Private BuddyRatesWeekStartDay% ' 1-based starting day of week
	''' <summary>
	''' Business-day window used by the day-boundary helpers: a negative start hour or an end hour
	''' of 24 or more pushes the window onto a neighbouring date. MaxShiftHours of 0 is read as 14
	''' wherever it is used.
	''' </summary>
	Private ClockInDefaultStartTime As Core.Time, ClockOutDefaultEndTime As Core.Time, MaxShiftHours%
	''' <summary>
	''' Set from putEarlyClockInAtEndOfPreviousDay: when True, a time before LateShiftThreshold that
	''' follows a clock-out is placed on the previous day.
	''' </summary>
	Private IgnoreAndOutsOnDifferentDays As Boolean
	''' <summary>
	''' Time of day of that cut-off; callers apply it to a specific date with clTime.ToDate.
	''' </summary>
	Private LateShiftThreshold As Core.Time

	''' <summary>
	''' The site's week start (0 for Monday) and business hours, the hours after which a clock-on
	''' is taken as never clocked off (0 for 14), and whether an early clock-in before the cut-off
	''' belongs to the end of the previous day.
	''' </summary>
	Public Sub New(ByVal startingWeekDayIndex As Integer, ByVal businessStartTime As Core.Time, ByVal businessEndTime As Core.Time, ByVal assumeForgotClockOffAfterHours As Integer, ByVal putEarlyClockInAtEndOfPreviousDay As Boolean, ByVal earlyClockInCutOff As Core.Time)
		BuddyRatesWeekStartDay = startingWeekDayIndex
		ClockInDefaultStartTime = businessStartTime
		ClockOutDefaultEndTime = businessEndTime
		MaxShiftHours = assumeForgotClockOffAfterHours
		IgnoreAndOutsOnDifferentDays = putEarlyClockInAtEndOfPreviousDay
		LateShiftThreshold = earlyClockInCutOff
	End Sub

	Partial Public Class ClockDetails
		''' <summary>
		''' Set when API_ClockTimesToChange has been edited; only touched weeks are submitted, and
		''' AddClockTimes fails when none is touched.
		''' </summary>
		Public touched As Boolean
		Public clockTimes As clClockTimes
		Public weekStartDate As DateTime
		''' <summary>
		''' Server copy as read, passed next to the edited copy to UpdateClockTimes.
		''' </summary>
		Public API_OrigClockTimes As Core.ClockTimes
		''' <summary>
		''' Editable copy that every placement and resequencing step reads and writes.
		''' </summary>
		Public API_ClockTimesToChange As Core.ClockTimes

		''' <summary>
		''' Takes the week start from the clClockTimes; the API copies stay Nothing, while the
		''' placement and resequencing methods all read API_ClockTimesToChange.
		''' </summary>
		Public Sub New(ByRef clockTimes As clClockTimes)
			touched = False
			Me.clockTimes = clockTimes
			weekStartDate = clockTimes.WeekStartDate
		End Sub

		''' <summary>A week read from the server: its start, the times as read and the copy to change.</summary>
		Public Sub New(ByVal weekStartDate As DateTime, ByVal origClockTimes As Core.ClockTimes, ByVal clockTimesToChange As Core.ClockTimes)
			touched = False
			Me.weekStartDate = weekStartDate
			API_OrigClockTimes = origClockTimes
			API_ClockTimesToChange = clockTimesToChange
		End Sub
	End Class

	''' <summary>
	''' Returns True with the list unchanged when no item has any time. Otherwise weeks start on the
	''' week start on or before the earliest time less one day and are appended until the latest
	''' time plus one day is covered. outResequencedTimes must already be a list, because weeks are
	''' added to it.
	''' </summary>
	Public Function SetupClockResequencing(siteCode As String, bridaToAPIv2_1 As Core, clockTimesItems As List(Of ClockTimesItem), readFromAndWriteToServer As Boolean, ByRef outResequencedTimes As List(Of ClockDetails), ByRef outError As String) As Boolean
		Dim earliestClockDate As Nullable(Of DateTime) = Nothing
		Dim latestClockDate As Nullable(Of DateTime) = Nothing
		CalculateEarliestAndLatestClockDatesFromClockTimes(clockTimesItems, earliestClockDate, latestClockDate)
		If Not earliestClockDate.HasValue OrElse Not latestClockDate.HasValue Then
			Return True
		End If
		Dim clockStartDate As DateTime = CDate(GetWeekStartDateText(BuddyRatesWeekStartDay, earliestClockDate.Value))
		If Not ReadCurrentClockTimesFromTheServerForDateRange(siteCode, bridaToAPIv2_1, clockStartDate, latestClockDate.Value, outResequencedTimes, readFromAndWriteToServer, outError) Then Return False
		Return True
	End Function

	''' <summary>
	''' Items are processed in list order and each item's times in time order, sorted during setup,
	''' because GetLastClockTime reads the times already placed to decide on the next one. Returns
	''' False at the first failure, before anything is submitted, and also when nothing changed, for
	''' example when every time was a duplicate.
	''' </summary>
	Public Function AddClockTimes(siteCode As String, locationId As Long, bridaToAPIv2_1 As Core, ignoreDuplicateTimes As Boolean, resequenceInAndOuts As Boolean, clockTimesItems As List(Of ClockTimesItem), readFromAndWriteToServer As Boolean, ByRef outResequencedTimes As List(Of ClockDetails), ByRef outError As String) As Boolean
		If Not SetupClockResequencing(siteCode, bridaToAPIv2_1, clockTimesItems, readFromAndWriteToServer, outResequencedTimes, outError) Then Return False

		For i% = 0 To clockTimesItems.Count - 1
			If Not AddClockTimeItem(siteCode, ignoreDuplicateTimes, resequenceInAndOuts, outResequencedTimes, clockTimesItems(i), outError) Then Return False
		Next

		' A batch that changes nothing is reported as an error, not as success.
		If Not AnyTouchedClockDetails(outResequencedTimes) Then
			outError = String.Format(StringTable.StringTable.GetMessageText(639590), StringTable.StringTable.GetMessageText(4824), StringTable.StringTable.GetMessageText(4824))
			Return False
		End If

		' Weeks are submitted one by one and a failure stops the loop, so earlier weeks may
		' already be saved.
		If readFromAndWriteToServer Then
			For Each cd In outResequencedTimes
				If Not SubmitResequencedTimes(siteCode, cd, bridaToAPIv2_1, outError) Then Return False
			Next
		End If

		Return True
	End Function

	Private Function AnyTouchedClockDetails(ByVal clockTimes As List(Of ClockDetails)) As Boolean
		For Each cd In clockTimes
			If cd.touched Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Untouched weeks return True with no call. For a touched week the start is recomputed from
	''' weekStartDate, and UpdateClockTimes gets both the original and the changed copy; on failure
	''' the returned message is kept behind a prefix naming the site and week.
	''' </summary>
	Private Function SubmitResequencedTimes(siteCode As String, ByVal cd As ClockDetails, bridaToAPIv2_1 As Core, ByRef outError As String) As Boolean
		If cd.touched Then
			Dim weekStartText As String = GetWeekStartDateText(BuddyRatesWeekStartDay, cd.weekStartDate)
			If Not bridaToAPIv2_1.UpdateClockTimes(StringTable.StringTable.GetMessageText(639782), siteCode, CDate(weekStartText), cd.API_OrigClockTimes, cd.API_ClockTimesToChange, New Core.LocalCopyRefresh(True), New List(Of String), outError) Then
				outError = String.Format(StringTable.StringTable.GetMessageText(639844), siteCode, Format(weekStartText, StringTable.StringTable.GetMessageText(22826))) & StringTable.StringTable.GetMessageText(4824) & outError
				Return False
			End If
			Return True
		End If
		Return True
	End Function

	''' <summary>
	''' One staff member's incoming times. staffCode must convert with CLng, since every lookup
	''' turns it into a staff id; the times list is sorted in place during setup.
	''' </summary>
	<Serializable()>
	Public Class ClockTimesItem
		Public staffCode$ = ""
		Public times As New List(Of Core.ClockTimes.ClockTime)
		Public Sub New(ByVal staffCode As String, ByVal times As List(Of Core.ClockTimes.ClockTime))
			Me.staffCode = staffCode
			Me.times = times
		End Sub
	End Class

	''' <summary>
	''' Serialises the object to JSON and sends it, prefixed with address, through AuditToEmail
	''' under act; if serialisation throws, the exception text is sent instead so the audit still
	''' goes out.
	''' </summary>
	Private Sub Chk(act$, ByVal exceptionObj As Object, address$)
		Try
			Dim pak$ = JSONUtils.JSON_Serialise(exceptionObj)

			modSportal.AuditToEmail(address & pak, act)
		Catch ex As Exception
			modSportal.AuditToEmail(String.Format(StringTable.StringTable.GetMessageText(639982), address, ex), act)
		End Try
	End Sub

	''' <summary>
	''' Each item's times are sorted in place by Time, which lets AddClockTimeItem feed them in
	''' order. The range is widened by a day each way because a time can be placed on the previous
	''' or next day. Example: 10 Mar 08:00 and 12 Mar 17:00 give 9 Mar 08:00 to 13 Mar 17:00. Both
	''' outputs stay Nothing when no item has a time.
	''' </summary>
	Public Sub CalculateEarliestAndLatestClockDatesFromClockTimes(ByVal clockTimesItems As List(Of ClockTimesItem), ByRef outEarliestClockDate As Nullable(Of DateTime), ByRef outLatestClockDate As Nullable(Of DateTime))
		' Find min and max dates of new clock times
		For i% = 0 To clockTimesItems.Count - 1
			Dim clockTimesItem As ClockTimesItem = clockTimesItems(i)
			clockTimesItem.times.Sort(Function(x, y) x.Time.CompareTo(y.Time))
			For j% = 0 To clockTimesItem.times.Count - 1
				With clockTimesItem.times(j).Time
					' The first time seen seeds both bounds.
					If Not outEarliestClockDate.HasValue Then
						outEarliestClockDate = .AddDays(-1)
					End If
					If Not outLatestClockDate.HasValue Then
						outLatestClockDate = .AddDays(1)
					End If

					If .AddDays(-1) < outEarliestClockDate Then outEarliestClockDate = .AddDays(-1)
					If .AddDays(+1) > outLatestClockDate Then outLatestClockDate = .AddDays(+1)
				End With
			Next
		Next
	End Sub

	''' <summary>
	''' Appends one seven-day ClockDetails per week while its start is on or before lastClockDate,
	''' in ascending order. Example: start Monday 3rd and last 19th 17:00 give weeks from the 3rd,
	''' 10th and 17th. With server access each week holds the server's original and target copies;
	''' without it both are new empty ClockTimes for the same seven days. A failed read returns
	''' False with site and week prefixed, keeping weeks already appended.
	''' </summary>
	Public Function ReadCurrentClockTimesFromTheServerForDateRange(ByVal siteCode As String, ByVal bridaToAPIv2_1 As Core, ByVal clockStartDate As DateTime, ByVal lastClockDate As DateTime, ByRef outClockCache As List(Of ClockDetails), readFromAndWriteToServer As Boolean, ByRef outError As String) As Boolean
		' Create a ClockDetails entry for each week, with the existing times when reading from the server
		While clockStartDate <= lastClockDate
			If readFromAndWriteToServer Then
				Dim clockTimesOrig As Core.ClockTimes = Nothing
				Dim clockTimesTarget As Core.ClockTimes = Nothing
				If Not bridaToAPIv2_1.GetClockTimes(siteCode, clockStartDate, clockStartDate.AddDays(6), clockTimesOrig, clockTimesTarget, outError) Then
					outError = StringTable.StringTable.GetMessageText(640062) & siteCode & StringTable.StringTable.GetMessageText(640144) & Format(clockStartDate, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(129348) & outError
					Return False
				End If
				outClockCache.Add(New ClockDetails(clockStartDate, clockTimesOrig, clockTimesTarget))
			Else
				outClockCache.Add(New ClockDetails(clockStartDate, New Core.ClockTimes(clockStartDate, clockStartDate.AddDays(6)), New Core.ClockTimes(clockStartDate, clockStartDate.AddDays(6))))
			End If

			clockStartDate = clockStartDate.AddDays(7)
		End While

		Return True
	End Function

	''' <summary>
	''' Places each of the staff member's times, stopping at the first failure; when resequencing,
	''' relabels that staff member across every loaded week once all of their times are in.
	''' </summary>
	Private Function AddClockTimeItem(siteCode As String, ignoreDuplicateTimes As Boolean, resequenceInAndOuts As Boolean, ByRef clkCache As List(Of ClockDetails), ByVal clockTimesItem As ClockTimesItem,
                                      ByRef outError As String) As Boolean
		For t% = 0 To clockTimesItem.times.Count - 1
			If Not AddClockTimeToCacheAndResequence(siteCode, ignoreDuplicateTimes, resequenceInAndOuts, clkCache, clockTimesItem.staffCode, clockTimesItem.times(t), outError) Then Return False
		Next
		If resequenceInAndOuts Then
			ResequenceInsAndOutsAcrossDays(clkCache, clockTimesItem.staffCode)
		End If
		Return True
	End Function

	''' <summary>
	''' Places one time: trims seconds, picks its business day and day offset, finds the loaded week
	''' for that day, skips it when already present, else adds it to the staff member's entry,
	''' creating one if needed, and marks the week touched. Returns False when placement throws or
	''' the day's week is not loaded.
	''' </summary>
	Public Function AddClockTimeToCacheAndResequence(siteCode$, ByVal ignoreDuplicateTimes As Boolean, ByVal resequenceInAndOuts As Boolean, ByRef clkCache As List(Of ClockDetails),
                                                     ByVal staffCode$, ByVal clockTime As Core.ClockTimes.ClockTime, ByRef outError As String) As Boolean
		Dim dayOffset% = 0
		Dim clockDate As Date = Nothing

		' Drop the seconds
		clockTime.Time = clockTime.Time.AddSeconds(0 - clockTime.Time.Second)

		' May shift the time to the previous or next calendar day and, when resequencing, rewrites
		' its IsClockIn; it has to run before the week lookup, which is based on clockDate.
		If Not GetClockDateAndDayOffset(clockTime, clkCache, resequenceInAndOuts, siteCode, staffCode, clockDate, dayOffset, outError) Then Return False

		Dim weekStartDate As Date = CDate(GetWeekStartDateText(BuddyRatesWeekStartDay, clockDate)).Date

		' Find the week holding the clock's day
		Dim foundIdx% = -1
		For j% = 0 To clkCache.Count - 1
			If clkCache(j).weekStartDate.Date = weekStartDate Then
				foundIdx = j
				Exit For
			End If
		Next
		' A day outside the loaded weeks is an error; no week is added for it.
		If foundIdx = -1 Then
			outError = StringTable.StringTable.GetMessageText(640188) & Format(weekStartDate, StringTable.StringTable.GetMessageText(131112)) & StringTable.StringTable.GetMessageText(640252)
			Return False
		End If

		Dim dayDate As Date = weekStartDate.AddDays(dayOffset)
		Dim clockTimes As Core.ClockTimes = clkCache(foundIdx).API_ClockTimesToChange
		Dim entryIdx% = EntryLookupModule.FindEntryIndex(clockTimes.Days(dayDate), CLng(staffCode))
		' A time already on the target day is skipped whether or not ignoreDuplicateTimes is set;
		' that flag only widens the search to the previous day.
		Dim isDuplicate As Boolean = EntryContainsClockTime(clockTimes.Days(dayDate).Entries, entryIdx, clockTime)

		If ignoreDuplicateTimes AndAlso Not isDuplicate Then
			' Also look for the time on the previous day
			Dim prevEntry As New Core.ClockTimes.Entry()
			Dim prevDate As Date = dayDate.AddDays(-1)
			' On a week's first day the previous day lives in the preceding ClockDetails, found by
			' list position; for the first loaded week there is none, and the empty entry matches
			' nothing.
			If dayOffset = 0 Then
				If foundIdx > 0 Then
					Dim prevDay As Core.ClockTimes.Day = clkCache(foundIdx - 1).API_ClockTimesToChange.Days(prevDate)
					Dim prevEntryIdx% = EntryLookupModule.FindEntryIndex(prevDay, CLng(staffCode))
					If prevEntryIdx <> -1 Then prevEntry = prevDay.Entries(prevEntryIdx)
				End If
			Else
				Dim prevEntryIdx% = EntryLookupModule.FindEntryIndex(clockTimes.Days(prevDate), CLng(staffCode))
				If prevEntryIdx <> -1 Then prevEntry = clockTimes.Days(prevDate).Entries(prevEntryIdx)
			End If
			isDuplicate = ContainsClockTime(prevEntry, clockTime)
		End If

		If isDuplicate Then Return True

		clkCache(foundIdx).touched = True

		Dim clockEntry As Core.ClockTimes.Entry
		' Reuses the staff member's entry for the day, else adds a new one carrying the staff id.
		If entryIdx <> -1 Then
			clockEntry = clockTimes.Days(dayDate).Entries(entryIdx)
		Else
			clockEntry = New Core.ClockTimes.Entry()
			clockEntry.StaffId = CLng(staffCode)
			clockTimes.Days(dayDate).Entries.Add(clockEntry)  ' Add the entry for this staff
		End If
		clockEntry.Times.Add(clockTime)

		' Called after every add; resequencing later reads this entry's times by position.
		EntrySortingModule.SortTimes(clockEntry)
		Return True
	End Function

	Private Function EntryContainsClockTime(ByVal ces As Core.APIIDList(Of Core.ClockTimes.Entry), staffCodeIdx As Integer, ByVal StartTime As Core.ClockTimes.ClockTime) As Boolean
		' A missing (-1) or empty entry never contains the time.
		If staffCodeIdx < 0 OrElse ces(staffCodeIdx).Times.Count = 0 Then Return False
		Return ContainsClockTime(ces(staffCodeIdx), StartTime)
	End Function

	''' <summary>
	''' Compares full DateTime values, so the same clock time on another date does not match.
	''' </summary>
	Private Function ContainsClockTime(ByVal cce As Core.ClockTimes.Entry, ByVal sTime As Core.ClockTimes.ClockTime) As Boolean
		If cce.Times.Count = 0 Then Return False
		Dim lastIdx = cce.Times.Count - 1
		For i = 0 To lastIdx
			If cce.Times(i).Time = sTime.Time Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Walks every day of every loaded week in order, relabelling the staff member's times against
	''' the neighbouring days and marking each week whose days changed. The counter caps each week
	''' at 100 days as a loop guard.
	''' </summary>
	Private Sub ResequenceInsAndOutsAcrossDays(ByRef clockDetails As List(Of ClockDetails), ByVal staffCode$)
		Dim prevDayChanged As Boolean, thisDayChanged As Boolean, nextDayChanged As Boolean
		For Each clockDetail In clockDetails
			Dim offset_num% = 0
			Dim cts As Core.ClockTimes = clockDetail.API_ClockTimesToChange
			Dim dayDate As Date = cts.StartDate
			While dayDate <= cts.EndDate AndAlso offset_num < 100
				' Set only on a week's first day, pointing at the week before; on other days the
				' previous pair gets an empty Day, since that pair was already handled as the
				' next-day pair of the day before.
				Dim prevIdx As Integer? = PayWeekJumps_AndOut_NextClkDetail(clockDetails, dayDate, offset_num)
				' In an ascending list this is the current week except on its last day, where it
				' is the following week if one is loaded.
				Dim nextIdx As Integer? = PayWeekJumps_InsOuts_NextClkDetail(clockDetails, dayDate)

				Dim prevDay As Core.ClockTimes.Day
				' A new Day belongs to no week, so any change made to it is dropped and no week is
				' marked.
				If prevIdx.HasValue Then
					prevDay = clockDetails(prevIdx.Value).API_ClockTimesToChange.Days(dayDate.AddDays(-1))
				Else
					prevDay = New Core.ClockTimes.Day()
				End If

				Dim nextDay As Core.ClockTimes.Day
				If nextIdx.HasValue Then
					nextDay = clockDetails(nextIdx.Value).API_ClockTimesToChange.Days(dayDate.AddDays(1))
				Else
					nextDay = New Core.ClockTimes.Day()
				End If

				ResequenceInsOutsForDay(staffCode, dayDate, prevDay, cts.Days(dayDate), nextDay, prevDayChanged, thisDayChanged, nextDayChanged)

				EnableClkDetailIfChanged(clockDetails, prevIdx, prevDayChanged)
				TouchClockDetailIfChanged(clockDetails, clockDetail, thisDayChanged)
				EnableClkDetailIfChanged(clockDetails, nextIdx, nextDayChanged)

				dayDate = dayDate.AddDays(1)
				offset_num += 1
			End While
		Next
	End Sub

	''' <summary>
	''' Returns Nothing for every day but the first of a week. For the first day it returns the
	''' index before the last week starting on or before the date, or Nothing when there is none.
	''' </summary>
	Private Function PayWeekJumps_AndOut_NextClkDetail(ByVal clockDetails As List(Of ClockDetails), startOfWeek As DateTime, ByVal offset_num As Integer) As Integer?
		If offset_num = 0 AndAlso clockDetails.Any() Then
			' In an ascending list this finds the current week, so idx - 1 is the week before it.
			Dim idx = clockDetails.FindLastIndex(Function(item) item.API_ClockTimesToChange.StartDate <= startOfWeek)
			Return If(idx > 0, idx - 1, CType(Nothing, Integer?))
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Returns the index of the first week ending on or after the next day, or Nothing when no
	''' loaded week holds it.
	''' </summary>
	Private Function PayWeekJumps_InsOuts_NextClkDetail(ByVal clockDetails As List(Of ClockDetails), startOfWeek As DateTime) As Integer?
		If clockDetails.Any() Then
			Dim idx% = clockDetails.FindIndex(Function(item) item.API_ClockTimesToChange.EndDate >= startOfWeek.AddDays(1))
			Return If(idx <> -1, idx, CType(Nothing, Integer?))
		End If
		Return Nothing
	End Function

	''' <summary>
	''' Marks the week at foundIdx touched; Nothing means the day was not part of any week.
	''' </summary>
	Private Sub EnableClkDetailIfChanged(ByRef clockDetails As List(Of ClockDetails), foundIdx As Integer?, ByVal touched As Boolean)
		If touched Then
			If foundIdx.HasValue Then clockDetails(foundIdx.Value).touched = True
		End If
	End Sub

	Private Sub TouchClockDetailIfChanged(ByRef clockDetails As List(Of ClockDetails), ByVal clockDetail As ClockDetails, ByVal touched As Boolean)
		If touched Then
			clockDetail.touched = True
		End If
	End Sub

	''' <summary>
	''' Resequences the pair (previous day, this day) and then (this day, next day), merging the
	''' flags so a day changed in either pair is reported. The first pair is dated dayDate - 1
	''' because ResequenceDayPair takes the first day's date.
	''' </summary>
	Private Sub ResequenceInsOutsForDay(ByVal staffCode$, ByVal dayDate As Date,
                                        ByRef prevDay As Core.ClockTimes.Day, ByRef thisDay As Core.ClockTimes.Day, ByRef nextDay As Core.ClockTimes.Day,
                                        ByRef prevDayChanged As Boolean, ByRef thisDayChanged As Boolean, ByRef nextDayChanged As Boolean)
		prevDayChanged = False
		thisDayChanged = False
		nextDayChanged = False
		Dim firstChanged As Boolean = False
		Dim secondChanged As Boolean = False

		ResequenceDayPair(staffCode, dayDate.AddDays(-1), prevDay, thisDay, firstChanged, secondChanged)
		If firstChanged Then prevDayChanged = True
		If secondChanged Then thisDayChanged = True

		ResequenceDayPair(staffCode, dayDate, thisDay, nextDay, firstChanged, secondChanged)
		If firstChanged Then thisDayChanged = True
		If secondChanged Then nextDayChanged = True
	End Sub

	''' <summary>
	''' Relabels the first day, carries whether its last time is a clock-in to the second day and,
	''' when business days overlap, may move the second day's first time onto the first day: as an
	''' early clock-in when no shift is open, or as the clock-out of an open shift. The second day
	''' is relabelled last, after its first time may have moved away.
	''' </summary>
	Private Sub ResequenceDayPair(ByVal staffCode$, ByVal dayDate As Date, ByRef firstDay As Core.ClockTimes.Day, ByRef secondDay As Core.ClockTimes.Day,
                                  ByRef firstDayChanged As Boolean, ByRef secondDayChanged As Boolean)
		Dim maxHours% = If(MaxShiftHours <> 0, MaxShiftHours, 14)
		Dim stillClockedIn As Boolean = False

		Dim firstIdx% = EntryLookupModule.FindEntryIndex(firstDay, CLng(staffCode))
		If firstIdx <> -1 Then
			' Leaves stillClockedIn as the label of the first day's last time after relabelling.
			AlternateInsAndOuts(maxHours, firstDay.Entries(firstIdx), stillClockedIn, firstDayChanged)
		End If

		Dim secondIdx% = EntryLookupModule.FindEntryIndex(secondDay, CLng(staffCode))
		If DefaultDayWindowsOverlap(ClockInDefaultStartTime, ClockOutDefaultEndTime) Then
			stillClockedIn = CheckShiftStillOpen(stillClockedIn, maxHours, firstDay, secondDay, firstIdx, secondIdx)
			stillClockedIn = MoveEarlyTimeToPreviousDay(stillClockedIn, dayDate, firstDay, secondDay, firstIdx, secondIdx, CLng(staffCode), firstDayChanged, secondDayChanged)
			' An early clock-in may have just created the first day's entry; the index is
			' refreshed because MoveClockOutToPreviousDay indexes it directly.
			If firstIdx = -1 Then firstIdx = EntryLookupModule.FindEntryIndex(firstDay, CLng(staffCode))
			stillClockedIn = MoveClockOutToPreviousDay(stillClockedIn, firstDay, secondDay, firstIdx, secondIdx, firstDayChanged, secondDayChanged)
		End If

		' secondIdx is -1 when the staff member had no entry or the clock-out move emptied and
		' removed it.
		If secondIdx = -1 Then Exit Sub

		' A separate flag is needed because AlternateInsAndOuts resets its flag to False, which
		' would erase a True set by the moves above.
		Dim secondTimesChanged As Boolean = False
		AlternateInsAndOuts(maxHours, secondDay.Entries(secondIdx), stillClockedIn, secondTimesChanged)
		If secondTimesChanged Then secondDayChanged = True
	End Sub

	''' <summary>
	''' Treats the shift as closed when the next day's first time is more than maxHours after the
	''' first day's last time. The caller passes MaxShiftHours, with 0 meaning 14 hours.
	''' </summary>
	Private Function CheckShiftStillOpen(ByVal stillClockedIn As Boolean, ByVal maxHours%, ByVal firstDay As Core.ClockTimes.Day, ByVal secondDay As Core.ClockTimes.Day, ByVal firstIdx%, ByVal secondIdx%) As Boolean
		If stillClockedIn AndAlso firstIdx <> -1 AndAlso secondIdx <> -1 AndAlso
		   firstDay.Entries(firstIdx).Times.Count > 0 AndAlso secondDay.Entries(secondIdx).Times.Count > 0 Then
			Dim lastTime As Date = firstDay.Entries(firstIdx).Times(firstDay.Entries(firstIdx).Times.Count - 1).Time
			Dim nextTime As Date = secondDay.Entries(secondIdx).Times(0).Time
			If nextTime > lastTime Then
				Dim gap As TimeSpan = nextTime - lastTime
				' CInt rounds the hours, so with 14 maxHours a 14 h 20 m gap (14) keeps the shift
				' open while 14 h 40 m (15) closes it.
				If CInt(gap.TotalHours) > maxHours Then Return False
			End If
		End If
		Return stillClockedIn
	End Function

	''' <summary>
	''' Runs only when no shift is open. The second day's first time moves to the end of the first
	''' day as a clock-in when the option is on, it falls before the cut-off on the second day, and
	''' it is later than the first day's last time or the first day has none. Returns True, as the
	''' moved clock-in opens a shift.
	''' </summary>
	Private Function MoveEarlyTimeToPreviousDay(ByVal stillClockedIn As Boolean, ByVal dayDate As Date, ByVal firstDay As Core.ClockTimes.Day, ByVal secondDay As Core.ClockTimes.Day,
                                                ByVal firstIdx%, ByVal secondIdx%, ByVal staffId As Long,
                                                ByRef firstDayChanged As Boolean, ByRef secondDayChanged As Boolean) As Boolean
		If stillClockedIn OrElse secondIdx = -1 Then Return stillClockedIn
		If secondDay.Entries(secondIdx).Times.Count <= 0 Then Return stillClockedIn

		Dim firstTimeNextDay As Date = secondDay.Entries(secondIdx).Times(0).Time
		' dayDate is the first day, so the cut-off is taken on the second day's date.
		Dim lateShiftEnd As Date = New clTime(LateShiftThreshold.Hour, LateShiftThreshold.Minute).ToDate(dayDate.AddDays(1), False)
		Dim beforeLateShiftEnd As Boolean
		If IgnoreAndOutsOnDifferentDays Then
			beforeLateShiftEnd = firstTimeNextDay < lateShiftEnd
		Else
			beforeLateShiftEnd = False
		End If

		Dim hasTimes As Boolean = firstIdx <> -1 AndAlso firstDay.Entries(firstIdx).Times.Count > 0
		Dim lastTime As Date = If(hasTimes, firstDay.Entries(firstIdx).Times(firstDay.Entries(firstIdx).Times.Count - 1).Time, Date.MinValue)
		Dim isLater As Boolean = Not hasTimes OrElse lastTime < firstTimeNextDay
		If Not beforeLateShiftEnd Then Return stillClockedIn
		If Not isLater Then Return stillClockedIn

		' A clone is added and the original removed; the second day's entry is kept even when left
		' empty, so secondIdx stays valid.
		Dim movedTime As Core.ClockTimes.ClockTime = _comodMain.Clone(Of Core.ClockTimes.ClockTime)(secondDay.Entries(secondIdx).Times(0))
		movedTime.IsClockIn = True
		If hasTimes Then
			firstDay.Entries(firstIdx).Times.Add(movedTime)
		Else
			Dim newEntry As New Core.ClockTimes.Entry() With {.StaffId = staffId, .Times = New Core.APIIDList(Of Core.ClockTimes.ClockTime) From {movedTime}}
			firstDay.Entries.Add(newEntry)
		End If
		secondDay.Entries(secondIdx).Times.RemoveAt(0)
		firstDayChanged = True
		secondDayChanged = True
		Return True
	End Function

	''' <summary>
	''' Runs only when a shift is open, which in ResequenceDayPair implies the first day has an
	''' entry with times. If the second day's first time is later than the first day's last and
	''' within maxHours after CInt rounding, it moves to the first day as a clock-out and False is
	''' returned, the shift being closed; otherwise the input comes back unchanged.
	''' </summary>
	Private Function MoveClockOutToPreviousDay(ByVal stillClockedIn As Boolean, ByVal firstDay As Core.ClockTimes.Day, ByVal secondDay As Core.ClockTimes.Day,
                                               ByVal firstIdx%, ByRef secondIdx%,
                                               ByRef firstDayChanged As Boolean, ByRef secondDayChanged As Boolean) As Boolean
		If Not stillClockedIn OrElse secondIdx = -1 Then Return stillClockedIn
		If secondDay.Entries(secondIdx).Times.Count <= 0 Then Return stillClockedIn

		Dim lastIdx% = firstDay.Entries(firstIdx).Times.Count - 1
		Dim lastTime As Date = firstDay.Entries(firstIdx).Times(lastIdx).Time
		Dim nextTime As Date = secondDay.Entries(secondIdx).Times(0).Time
		If nextTime <= lastTime Then Return stillClockedIn

		Dim gap As TimeSpan = nextTime - lastTime
		Dim maxHours% = If(MaxShiftHours = 0, 14, MaxShiftHours)
		If CInt(gap.TotalHours) > maxHours Then Return stillClockedIn

		Dim movedTime As Core.ClockTimes.ClockTime = _comodMain.Clone(Of Core.ClockTimes.ClockTime)(secondDay.Entries(secondIdx).Times(0))
		movedTime.IsClockIn = False
		firstDay.Entries(firstIdx).Times.Add(movedTime)
		secondDay.Entries(secondIdx).Times.RemoveAt(0)
		' An emptied entry is removed and secondIdx set to -1 through ByRef, so the caller skips
		' relabelling it.
		If secondDay.Entries(secondIdx).Times.Count = 0 Then
			secondDay.Entries.RemoveAt(secondIdx)
			secondIdx = -1
		End If
		firstDayChanged = True
		secondDayChanged = True
		Return False
	End Function

	''' <summary>
	''' The first time keeps its label; each later time becomes a clock-in after a gap over maxHours
	''' (CInt-rounded), else the opposite of the time before. Example with 14: 08:00 in, 12:00 in,
	''' 13:00 out, 17:00 in become in, out, in, out. lastIsClockIn is not read on entry; it ends as
	''' the last time's label, or False for an empty entry.
	''' </summary>
	Private Sub AlternateInsAndOuts(ByVal maxHours%, ByRef entry As Core.ClockTimes.Entry, ByRef lastIsClockIn As Boolean, ByRef changed As Boolean)
		changed = False
		lastIsClockIn = False
		If entry.Times.Count <= 0 Then Exit Sub

		lastIsClockIn = entry.Times(0).IsClockIn
		Dim lastIdx% = entry.Times.Count - 1
		For i% = 1 To lastIdx
			Dim gap As TimeSpan = entry.Times(i).Time - entry.Times(i - 1).Time
			If CInt(gap.TotalHours) > maxHours Then
				' Too long since the previous time, so this one starts a new shift
				If Not entry.Times(i).IsClockIn Then
					entry.Times(i).IsClockIn = True
					changed = True
				End If
			ElseIf lastIsClockIn Then
				If entry.Times(i).IsClockIn Then
					entry.Times(i).IsClockIn = False
					changed = True
				End If
			Else
				If Not entry.Times(i).IsClockIn Then
					entry.Times(i).IsClockIn = True
					changed = True
				End If
			End If
			lastIsClockIn = entry.Times(i).IsClockIn
		Next
	End Sub

	''' <summary>
	''' Decides the day a time belongs to and its offset from the week start, from the business-day
	''' boundaries around the time's own date and the staff member's last placed time. Results come
	''' back through clockDate and dayOffset; any exception becomes an error naming the site.
	''' </summary>
	Private Function GetClockDateAndDayOffset(ByRef clockTimeItem As Core.ClockTimes.ClockTime,
                                              ByVal clockTimesSequenced As List(Of ClockDetails), ByVal resequenceInAndOuts As Boolean,
                                              ByVal siteCode$, ByVal staffCode$, ByRef clockDate As Date, ByRef dayOffset As Integer, ByRef outError As String) As Boolean
		Try
			clockDate = clockTimeItem.Time
			Dim yesterdaysEndTime As DateTime = GetYesterdaysEndTime(clockTimeItem.Time)
			Dim todaysStartTime As DateTime = GetTodaysStartTime(clockTimeItem.Time)
			Dim todaysEndTime As DateTime = GetTodaysEndTime(clockTimeItem.Time)
			Dim tomorrowsStartTime As DateTime = GetTomorrowsStartTime(clockTimeItem.Time)
			Dim lastIsClockIn As Boolean = False
			Dim lastClockTime As DateTime = Nothing

			' The last time is needed for resequencing and for clock-outs; a clock-in without
			' resequencing is placed as if the last state were a clock-out.
			If resequenceInAndOuts OrElse Not clockTimeItem.IsClockIn Then
				If Not GetLastClockTime(clockTimesSequenced, siteCode, staffCode, clockTimeItem.Time, lastClockTime, lastIsClockIn, outError) Then Return False
			End If

			If resequenceInAndOuts Then
				' Resequencing forces the new time to be the opposite of the last state.
				clockTimeItem.IsClockIn = Not lastIsClockIn
			End If

			Dim lateShiftEnd As DateTime = New clTime(LateShiftThreshold.Hour, LateShiftThreshold.Minute).ToDate(clockTimeItem.Time.Date, False)

			' When one business day ends after the next one starts, a time in the overlap is
			' placed by what the staff member was last doing.
			If DefaultDayWindowsOverlap(ClockInDefaultStartTime, ClockOutDefaultEndTime) Then
				Dim previousDate As DateTime = clockTimeItem.Time.AddDays(-1)
				Dim isEarlyClockIn As Boolean = Not lastIsClockIn AndAlso IgnoreAndOutsOnDifferentDays AndAlso clockTimeItem.Time < lateShiftEnd
				Dim isClockOutOfYesterdaysShift As Boolean = lastIsClockIn AndAlso lastClockTime.Date < clockTimeItem.Time.Date AndAlso Not (clockTimeItem.Time > yesterdaysEndTime)
				Dim isLateClockOut As Boolean = lastIsClockIn AndAlso lastClockTime.Date < clockTimeItem.Time.Date AndAlso clockTimeItem.Time > yesterdaysEndTime
				Dim isBeforeToday As Boolean = clockTimeItem.Time < yesterdaysEndTime AndAlso clockTimeItem.Time < todaysStartTime

				' An early clock-in, a clock-out of a shift from an earlier date that is not after
				' yesterday's end, or any time before both yesterday's end and today's start goes
				' on the previous day.
				If isEarlyClockIn OrElse isClockOutOfYesterdaysShift OrElse isBeforeToday Then
					clockDate = previousDate
					dayOffset = DaysSinceWeekStart(BuddyRatesWeekStartDay, previousDate)
					Return True
				End If
				' A clock-out after yesterday's end stays on its own date; other times reach the
				' same result below.
				If isLateClockOut Then
					dayOffset = DaysSinceWeekStart(BuddyRatesWeekStartDay, clockTimeItem.Time)
					Return True
				End If
			Else
				' Without overlap, a time in the gap between two business days goes to the day
				' whose boundary is nearer, split at the gap's midpoint.
				Dim beforeYesterdaysEnd As Boolean = clockTimeItem.Time < yesterdaysEndTime
				Dim isEarlyClockIn As Boolean = Not lastIsClockIn AndAlso IgnoreAndOutsOnDifferentDays AndAlso clockTimeItem.Time < lateShiftEnd
				Dim beforeTodaysStart As Boolean = clockTimeItem.Time < todaysStartTime
				Dim afterTodaysEnd As Boolean = clockTimeItem.Time > todaysEndTime
				Dim halfGapBeforeToday% = CInt((todaysStartTime - yesterdaysEndTime).TotalMinutes / 2)
				Dim halfGapAfterToday% = CInt((tomorrowsStartTime - todaysEndTime).TotalMinutes / 2)

				If beforeYesterdaysEnd OrElse isEarlyClockIn Then
					clockDate = clockTimeItem.Time.AddDays(-1)
				ElseIf beforeTodaysStart AndAlso clockTimeItem.Time < yesterdaysEndTime.AddMinutes(halfGapBeforeToday) Then
					clockDate = clockTimeItem.Time.AddDays(-1)
				ElseIf afterTodaysEnd AndAlso clockTimeItem.Time > tomorrowsStartTime.AddMinutes(0 - halfGapAfterToday) Then
					clockDate = clockTimeItem.Time.AddDays(1)
				End If
			End If

			dayOffset = DaysSinceWeekStart(BuddyRatesWeekStartDay, clockDate)
			Return True
		Catch ex As Exception
			outError = StringTable.StringTable.GetMessageText(640296) & siteCode & StringTable.StringTable.GetMessageText(640366) & ex.Message & If(ex.InnerException Is Nothing, "", StringTable.StringTable.GetMessageText(4824) & ex.InnerException.Message)
			Return False
		End Try
	End Function

	''' <summary>
	''' Reports the staff member's latest placed time up to clockTime and whether it was a clock-in,
	''' reading the time's own date first and yesterday only when today has none.
	''' </summary>
	Private Function GetLastClockTime(ByVal clockTimesSequenced As List(Of ClockDetails), ByVal siteCode$, ByVal staffCode$, ByVal clockTime As DateTime,
                                      ByRef lastClockTime As DateTime, ByRef lastIsClockIn As Boolean, ByRef outError As String) As Boolean
		Try
			Dim todaysTimes As Core.APIIDList(Of Core.ClockTimes.ClockTime) = GetStaffTimesUpTo(clockTimesSequenced, clockTime, clockTime, staffCode)
			Dim yesterdaysTimes As Core.APIIDList(Of Core.ClockTimes.ClockTime)
			' A business day ending strictly before 24:00 cannot run into today, so yesterday is
			' not read; at exactly 24:00 both tests hold and it is read.
			If EndsAtOrBeforeMidnight(ClockOutDefaultEndTime) AndAlso Not EndsAtOrAfterMidnight(ClockOutDefaultEndTime) Then
				yesterdaysTimes = New Core.APIIDList(Of Core.ClockTimes.ClockTime)()
			Else
				yesterdaysTimes = GetStaffTimesUpTo(clockTimesSequenced, clockTime.AddDays(-1), clockTime, staffCode)
			End If

			Dim maxHours% = If(MaxShiftHours = 0, 14, MaxShiftHours)

			If todaysTimes.Count = 0 Then
				If yesterdaysTimes.Count = 0 Then
					' With no times the last state is a clock-out placed maxHours + 1 hours
					' earlier, outside any shift length.
					lastClockTime = clockTime.AddHours(0 - maxHours - 1)
					lastIsClockIn = False
					Return True
				End If

				Dim lastYesterday As Core.ClockTimes.ClockTime = yesterdaysTimes(yesterdaysTimes.Count - 1)
				lastClockTime = lastYesterday.Time
				lastIsClockIn = lastYesterday.IsClockIn
				If lastIsClockIn AndAlso lastClockTime < clockTime Then
					' A clock-in older than maxHours is taken as never clocked off, so the shift
					' counts as closed. This compares exact hours, without the CInt rounding used
					' elsewhere: with 14, a 06:00 clock-in followed at 20:30 counts as closed.
					If (clockTime - lastClockTime).TotalHours > maxHours Then
						lastIsClockIn = False
					End If
				End If
				Return True
			End If

			Dim lastToday As Core.ClockTimes.ClockTime = todaysTimes(todaysTimes.Count - 1)
			' Only the time of day is taken and put on clockTime's date, since a day's entry can
			' hold a time moved from the next calendar date.
			lastClockTime = New DateTime(clockTime.Year, clockTime.Month, clockTime.Day, lastToday.Time.Hour, lastToday.Time.Minute, lastToday.Time.Second)
			lastIsClockIn = lastToday.IsClockIn
			If lastIsClockIn AndAlso lastClockTime < clockTime Then
				If (clockTime - lastClockTime).TotalHours > maxHours Then
					lastIsClockIn = False
				End If
			End If
			Return True
		Catch ex As Exception
			outError = StringTable.StringTable.GetMessageText(640378) & staffCode & StringTable.StringTable.GetMessageText(640492) & siteCode & StringTable.StringTable.GetMessageText(640366) & ex.Message & If(ex.InnerException Is Nothing, "", StringTable.StringTable.GetMessageText(4824) & ex.InnerException.Message)
			Return False
		End Try
	End Function

	''' <summary>
	''' Finds the first loaded week holding dayDate and returns a clone of the staff member's times
	''' for that date with any time after upToTime removed, so the cache is left as it was. Returns
	''' an empty list when no week holds the date or the staff member has no entry.
	''' </summary>
	Private Function GetStaffTimesUpTo(ByVal clockDetails As List(Of ClockDetails), ByVal dayDate As DateTime, ByVal upToTime As DateTime, ByVal staffCode$) As Core.APIIDList(Of Core.ClockTimes.ClockTime)
		For i% = 0 To clockDetails.Count - 1
			Dim cd As ClockDetails = clockDetails(i)
			If dayDate.Date >= cd.weekStartDate.Date Then
				If dayDate.Date < cd.weekStartDate.Date.AddDays(7) Then
					Dim entryIdx% = EntryLookupModule.FindEntryIndex(cd.API_ClockTimesToChange.Days(dayDate.Date), CLng(staffCode))
					If entryIdx = -1 Then
						Return New Core.APIIDList(Of Core.ClockTimes.ClockTime)()
					End If
					Dim times As Core.APIIDList(Of Core.ClockTimes.ClockTime) = _comodMain.Clone(Of Core.APIIDList(Of Core.ClockTimes.ClockTime))(cd.API_ClockTimesToChange.Days(dayDate.Date).Entries(entryIdx).Times)
					For j% = times.Count - 1 To 0 Step -1
						If times(j).Time > upToTime Then
							times.RemoveAt(j)
						End If
					Next
					Return times
				End If
			End If
		Next
		Return New Core.APIIDList(Of Core.ClockTimes.ClockTime)()
	End Function

	''' <summary>
	''' End of the previous business day; an end hour of 24 or more runs past midnight, so it lands
	''' on the time's own date. Built as text and read back with CDate, so it follows the current
	''' culture's date format.
	''' </summary>
	Public Function GetYesterdaysEndTime(ByVal ActualDateTime As DateTime) As DateTime
		Dim actualDate As Date = ActualDateTime.Date
		DaysSinceWeekStart(BuddyRatesWeekStartDay, actualDate.AddDays(-1))
		Dim endTime As New clTime(ClockOutDefaultEndTime.Hour, ClockOutDefaultEndTime.Minute)
		If endTime.Hour < 24 Then
			Return CDate(CStr(actualDate.AddDays(-1)) & StringTable.StringTable.GetMessageText(4832) & endTime.ToString(False, False))
		End If
		Return CDate(CStr(actualDate) & StringTable.StringTable.GetMessageText(4832) & endTime.ToString(False, False))
	End Function

	''' <summary>
	''' A negative start hour means the business day begins the evening before, so the date moves
	''' back a day.
	''' </summary>
	Private Function GetTodaysStartTime(ByVal actualDateTime As DateTime) As DateTime
		Dim dayDate As Date = actualDateTime.Date
		DaysSinceWeekStart(BuddyRatesWeekStartDay, dayDate)
		Dim startTime As New clTime(ClockInDefaultStartTime.Hour, ClockInDefaultStartTime.Minute)
		If startTime.Hour < 0 Then
			dayDate = dayDate.AddDays(-1)
		End If
		Return CDate(CStr(dayDate) & StringTable.StringTable.GetMessageText(4832) & startTime.ToString(False, False))
	End Function

	''' <summary>
	''' An end hour of 24 or more puts today's end on tomorrow's date.
	''' </summary>
	Private Function GetTodaysEndTime(ByVal actualDateTime As DateTime) As DateTime
		Dim dayDate As Date = actualDateTime.Date
		DaysSinceWeekStart(BuddyRatesWeekStartDay, dayDate)
		Dim endTime As New clTime(ClockOutDefaultEndTime.Hour, ClockOutDefaultEndTime.Minute)
		If endTime.Hour >= 24 Then
			Return CDate(CStr(dayDate.AddDays(1)) & StringTable.StringTable.GetMessageText(4832) & endTime.ToString(False, False))
		End If
		Return CDate(CStr(dayDate) & StringTable.StringTable.GetMessageText(4832) & endTime.ToString(False, False))
	End Function

	''' <summary>
	''' Same rule as GetTodaysStartTime, applied one day later.
	''' </summary>
	Private Function GetTomorrowsStartTime(ByVal actualDateTime As DateTime) As DateTime
		Dim dayDate As Date = actualDateTime.Date
		DaysSinceWeekStart(BuddyRatesWeekStartDay, dayDate.AddDays(1))
		Dim startTime As New clTime(ClockInDefaultStartTime.Hour, ClockInDefaultStartTime.Minute)
		If startTime.Hour < 0 Then
			dayDate = dayDate.AddDays(-1)
		End If
		Return CDate(CStr(dayDate.AddDays(1)) & StringTable.StringTable.GetMessageText(4832) & startTime.ToString(False, False))
	End Function

	''' <summary>
	''' Paired with EndsAtOrAfterMidnight: only an end strictly before 24:00 passes this and fails
	''' that.
	''' </summary>
	Private Function EndsAtOrBeforeMidnight(ByVal endTime As Core.Time) As Boolean
		Return New clTime(endTime.Hour, endTime.Minute) <= New clTime(24, 0)
	End Function

	Private Function EndsAtOrAfterMidnight(ByVal endTime As Core.Time) As Boolean
		Return New clTime(endTime.Hour, endTime.Minute) >= New clTime(24, 0)
	End Function

	''' <summary>
	''' True when the end time less 1440 (a day in minutes) is still after the start, so one
	''' business day ends after the next starts. Example: start 06:00, end 30:30 gives 06:30 &gt;
	''' 06:00.
	''' </summary>
	Private Function DefaultDayWindowsOverlap(ByVal startTime As Core.Time, ByVal endTime As Core.Time) As Boolean
		Return (New clTime(endTime.Hour, endTime.Minute) - 1440) > New clTime(startTime.Hour, startTime.Minute)
	End Function

	''' <summary>
	''' Text form of the week start on or before dayDate; callers read it back as a date with CDate.
	''' </summary>
	Private Function GetWeekStartDateText(ByVal weekStartDay As Integer, ByVal dayDate As DateTime) As String
		Return Format(dayDate.AddDays(0 - DaysSinceWeekStart(weekStartDay, dayDate)), StringTable.StringTable.GetMessageText(12760))
	End Function

	''' <summary>
	''' Weekday with Monday first gives Monday 0 to Sunday 6, and the result is days since the week
	''' start, with weekStartDay 0 meaning Monday. Example: a week starting Wednesday (2) and a
	''' Monday date give (7 - 2 + 0) Mod 7 = 5.
	''' </summary>
	Private Function DaysSinceWeekStart(ByVal weekStartDay As Integer, ByVal dayDate As DateTime) As Integer
		Dim dayIdx% = Weekday(dayDate, FirstDayOfWeek.Monday) - 1
		Return (7 - weekStartDay + dayIdx) Mod 7
	End Function
End Class
End Namespace
