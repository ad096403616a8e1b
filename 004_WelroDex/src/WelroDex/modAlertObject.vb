' Builds the list of staff alert details shown for a roster. It produces either qualification
' expiry alerts for the signed-in site or, for a normal roster, per-day alerts for availability
' clashes, shifts already rostered elsewhere, over-long splits, weekly or fortnightly hour limits
' and expiring shift qualifications. The module function constructs clmodAlert, whose constructor
' does all the work: BuildLists first fills the staff and qualification lookups from StaffAPI,
' then exactly one of the two alert builders runs, and Alert hands back the result. Every alert
' passes through GetAlertIndex, which keeps one detail per staff code, alert type and alert text
' and collects the dates it applies to. Repeated checks of the same problem therefore add dates
' rather than new rows.
Imports ObsaTo.Core

Namespace WelroDex
Public Module modAlertObject

	''' <summary>
	''' Callers only get the finished list; the clmodAlert object is not kept after construction.
	''' </summary>
	Public Function cAlert(GlobalAlerts As Boolean, RosterStartDate As Date, RosterType As enumRosterType, Roster As clRoster, Roster_APIv1 As SolriNia.Core.Roster, Roster_APIv2 As ObsaTo.Core.Roster) As List(Of modAlert.clsAlertDetail)
		Return New clmodAlert(GlobalAlerts, RosterStartDate, RosterType, Roster, Roster_APIv1, Roster_APIv2).Alert
	End Function


	Partial Public Class clmodAlert
		Dim Roster As clRoster
		Dim RosterType As enumRosterType
		Dim RosterStartDate As Date
		''' <summary>
		''' Pay group in force on the roster start date; it decides which roles count toward worked
		''' hours in the roster checks.
		''' </summary>
		Dim PayGroup As clGroups.clPayGroup
		''' <summary>
		''' Result list; each builder replaces it with a fresh list before adding, and the
		''' constructor runs only one builder, so only that builder's alerts are returned.
		''' </summary>
		Dim AlertDetails As List(Of modAlert.clsAlertDetail)

		Dim Staff As SortedList(Of String, clStaff.Entry)
		Dim InActiveStaff As SortedList(Of String, String)
		Dim StaffExt As SortedList(Of String, clStaffExt.Entry)

		''' <summary>
		''' Non-terminated staff keyed by staff code, filled by BuildLists; a code missing here is
		''' named as deactivated staff by FullName and gets no split checks in Alert_Roster_v2.
		''' </summary>
		Dim StaffList As SortedList(Of String, StaffListItem)
		Dim StaffQual As SortedList(Of String, List(Of clStaffExt.clEmployeeQualifications))

		''' <summary>
		''' Qualifications per staff code for the signed-in site, keyed by qualification code; only
		''' staff whose site record has a qualification collection appear.
		''' </summary>
		Dim Staff_APIv2_Quals As SortedList(Of String, APIDictionaryList(Of String, Qualification))

		''' <summary>
		''' Site code taken from the session username; it is also the key into each staff member's
		''' SiteInfo.
		''' </summary>
		Dim Site As String

		''' <summary>
		''' Works out the alerts for the signed-in site: the qualification expiry alerts when
		''' GlobalAlerts, else the alerts of the roster starting on RosterStartDate.
		''' </summary>
		Public Sub New(ByVal GlobalAlerts As Boolean, ByVal RosterStartDate As Date, ByVal RosterType As enumRosterType, ByVal Roster As clRoster, ByVal Roster_APIv1 As SolriNia.Core.Roster, ByVal Roster_APIv2 As ObsaTo.Core.Roster)
			Me.Roster = Roster
			Me.RosterType = RosterType
			Me.RosterStartDate = RosterStartDate
			Site = Cloud.Session.modSession.Username
			PayGroup = _comodFiles.Groups.GetPayGroupAt(RosterStartDate)
			AlertDetails = New List(Of modAlert.clsAlertDetail)
			StaffList = New SortedList(Of String, StaffListItem)
			Staff_APIv2_Quals = New SortedList(Of String, APIDictionaryList(Of String, Qualification))
			' BuildLists must run before Alert_Roster_v2, which reads StaffList and
			' Staff_APIv2_Quals; Alert_Qualifications reads StaffAPI directly.
			BuildLists()
			If GlobalAlerts Then
				Alert_Qualifications()
			Else
				Alert_Roster_v2()
			End If
		End Sub


		''' <summary>
		''' Skips terminated staff and keeps the first entry seen for a duplicate code. A staff
		''' member goes into StaffList even when their site record has no qualifications; only the
		''' qualification lookup skips them.
		''' </summary>
		Public Sub BuildLists()

			For X As Integer = 0 To StaffAPI.Items.Count - 1
				If StaffAPI.Items(X).TerminationDate.Set = True Then Continue For

				Dim StaffCode As String = StaffAPI.Items(X).Code
				Dim StaffMember As StaffListItem = StaffAPI.Items(X)

				If StaffList.ContainsKey(StaffCode) = False Then StaffList.Add(StaffCode, StaffMember)

				If StaffMember.SiteInfo(Site).Qualifications Is Nothing Then Continue For

				If Staff_APIv2_Quals.ContainsKey(StaffCode) = False Then Staff_APIv2_Quals.Add(StaffCode, StaffMember.SiteInfo(Site).Qualifications)
			Next


		End Sub

		''' <summary>
		''' Returns the list the constructor built; calling it again returns the same list object,
		''' not a recomputed one.
		''' </summary>
		Public Function Alert() As List(Of modAlert.clsAlertDetail)

			Return Me.AlertDetails
		End Function

		''' <summary>
		''' Scans every non-terminated staff member in StaffAPI, not just those on the roster, and
		''' raises one alert per qualification with a set expiry date that falls inside its
		''' notification window. IncludeNotExpired is False here, so expired alerts carry their day
		''' count.
		''' </summary>
		Private Sub Alert_Qualifications()
			AlertDetails = New List(Of modAlert.clsAlertDetail)
			'**************************************************************************************************
			'*	Expiry Alert
			'**************************************************************************************************

			Dim SiteCode As String = Cloud.Session.modSession.Username

			For i = 0 To StaffAPI.Items.Count - 1
				Dim StaffMember As StaffListItem = StaffAPI.Items(i)

				If StaffMember.TerminationDate.Set = True Then Continue For

				Dim StaffCode As String = StaffMember.Code
				Dim StaffName As String = StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.FullName(Cloud.Session.modSession.Username, StaffAPI.Items(i), False, False, False, False, False, False, False, False)

				' Staff with no record for this site, or no qualification collection there,
				' produce no alerts.
				If StaffMember.SiteInfo.ContainsKey(SiteCode) = False Then Continue For
				If StaffMember.SiteInfo(SiteCode).Qualifications Is Nothing Then Continue For

				For intECount As Integer = 0 To StaffAPI.Items(i).SiteInfo(SiteCode).Qualifications.Count - 1
					'CREATE SEPARATE ALERTS BASED ON QUALIFICATIONS
					Dim QualCode As String = StaffAPI.Items(i).SiteInfo(SiteCode).Qualifications.Keys(intECount)

					If StaffMember.SiteInfo(SiteCode).Qualifications(QualCode).Expiry.Set = True Then
						AddStaffAlert(QualCode, StaffMember.SiteInfo(SiteCode).Qualifications(QualCode).Expiry.Value, StaffCode, StaffName, False)
					End If
				Next
			Next
		End Sub

		''' <summary>
		''' Looks the code up in StaffList. An unknown code gets an empty surname and a first name
		''' made of the text 'Deactivated Staff [' plus the code, which then goes through the
		''' first-name-only path. Example: Surname 'Smith ', FirstName ' Jo' gives 'Smith, Jo' with
		''' SurnameFirst and 'Jo Smith' without.
		''' </summary>
		Private Function FullName(StaffCode As String, SurnameFirst As Boolean, UseDisplayNameIfAvailable As Boolean) As String

			Dim DispName As String
			Dim Surname As String
			Dim FirstName As String
			Dim StaffFullName As String = ""

			If StaffList.ContainsKey(StaffCode) = True Then
				DispName = StaffList(StaffCode).SiteInfo(Site).DispName
				Surname = StaffList(StaffCode).Surname
				FirstName = StaffList(StaffCode).FirstName
			Else
				DispName = ""
				Surname = ""
				FirstName = "Deactivated Staff [" & StaffCode
			End If


			' The display name wins only when requested and not empty; it is returned untrimmed.
			If UseDisplayNameIfAvailable = True Then
				If DispName <> "" Then StaffFullName += DispName : GoTo jmp
			End If

			' When only one of the two names is present, that name alone is returned, trimmed;
			' with neither, the result is empty.
			If Surname = "" Then
				If FirstName = "" Then GoTo jmp

				StaffFullName += FirstName.Trim
				GoTo jmp
			End If

			If FirstName = "" Then
				StaffFullName += Surname.Trim
				GoTo jmp
			End If

			If SurnameFirst = True Then
				StaffFullName = $"{Surname.Trim}, {FirstName.Trim}"
			Else
				'First Name Surname
				StaffFullName = $"{FirstName.Trim} {Surname.Trim}"
			End If
jmp:		Return StaffFullName
		End Function

		'Build Qualification Alert Object 1
		Private Sub AddStaffAlert(Qualification As String, ExpiryDate As Date, StaffCode As String, StaffName As String, Optional IncludeNotExpired As Boolean = False)

			Dim intXPos As Integer
			Dim intYPos As Integer
			Dim StaffAlert As String
			Dim CurrentDate As Date

			' Qualifications not found in the master list, or marked neither for renewal nor for
			' notification, raise nothing.
			Dim QualIndex As Integer = _comodFiles.Qualification.IndexOf(Qualification)

			If QualIndex <> -1 Then
				If _comodFiles.Qualification(QualIndex).RequiresRenewal = True OrElse _comodFiles.Qualification(QualIndex).ShowNotification = True Then

					CurrentDate = Now.Date

					' Alerts start NotificationDays before expiry and continue after it. Example:
					' NotificationDays 30, today 1 March, expiry 20 March; 31 March is later, so
					' the text becomes the qualification name followed by ' Expiry [19 Days'.
					If CurrentDate.AddDays(_comodFiles.Qualification(QualIndex).NotificationDays) > ExpiryDate Then

						' A default, unset Date equals Nothing and is skipped.
						If ExpiryDate <> Nothing Then

							StaffAlert = ""

							' Example: today 10 March and expiry 8 March give the name followed by
							' ' Expired [2 Days]'. When IncludeNotExpired is True, as on the
							' roster path, the text is only the name followed by ' Expired'.
							If CurrentDate.Date > ExpiryDate Then
								If IncludeNotExpired = True Then
									StaffAlert = _comodFiles.Qualification(QualIndex).Name & " Expired"
								Else
									StaffAlert = _comodFiles.Qualification(QualIndex).Name & " Expired [" & CurrentDate.Date.Subtract(ExpiryDate).Days & " " & If(CurrentDate.Date.Subtract(ExpiryDate).Days = 1, "Day", "Days") & "]"
								End If
							Else
								StaffAlert = _comodFiles.Qualification(QualIndex).Name & " Expiry [" & ExpiryDate.Subtract(CurrentDate.Date).Days & " " & If(ExpiryDate.Subtract(CurrentDate.Date).Days = 1, "Day", "Days")
							End If

							If StaffAlert <> "" Then

								'last parameter indicates if it is a previously expired or subsequently expired qualification
								If IncludeNotExpired = True Then

									' The date recorded is the expiry date, not a roster day.
									' Repeated checks of the same qualification for one staff
									' member therefore find that date already listed, and
									' GetAlertIndex returns -1.
									intXPos = GetAlertIndex(StaffCode, StaffName, enmAlertType.QUALIFICATION, ExpiryDate.Date.ToString("ddd dd/MM/yyyy"), StaffAlert)

									If intXPos <> -1 Then
										AlertDetails(intXPos).StaffAlert = StaffAlert
										AlertDetails(intXPos).RosterDates.Add(ExpiryDate.Date.ToString("ddd dd/MM/yyyy"))
									End If

								Else

									intYPos = GetAlertIndex(StaffCode, StaffName, enmAlertType.QUALIFICATION, ExpiryDate.Date.ToString("ddd dd/MM/yyyy"), StaffAlert)

									If intYPos <> -1 Then
										AlertDetails(intYPos).StaffAlert = StaffAlert

										If ExpiryDate.Date <> Nothing Then
											AlertDetails(intYPos).RosterDates.Add(ExpiryDate.Date.ToString("ddd dd/MM/yyyy"))
										End If
									End If

								End If
							End If
						End If
					End If
				End If
			End If

		End Sub

		'build roster alerts
		Private Sub Alert_Roster_v2()
			Dim StaffAlert As String
			Dim LastDay As Integer

			Dim MaxHours As Single
			Dim MinHours As Single

			Dim RosterMax As Single
			Dim RosterMin As Single

			Dim Actual As Single
			Dim ActualMin As Single

			Dim intSpanCount As Integer
			Dim intSplitCount As Integer

			Dim StaffMember As Integer
			Dim StaffCode As String
			Dim StaffName As String
			Dim ExternalPayrollCode As String
			Dim QualCode As String

			' This local StaffList and the local Site below shadow the fields of the same names;
			' the staff lookup is reached through Me.StaffList, and the Site field is not used in
			' this method.
			Dim StaffList As StaffListItem

			Dim IncludeSplit As Boolean
			Dim Site As String
			Dim RosteredTime As String

			Dim lngAlertAvailIndex As Integer
			Dim lngAlertAvailSiteIndex As Integer
			Dim lngAlertRosteredIndex As Integer
			Dim lngAlertSplitIndex As Integer
			Dim lngAlertMaxIndex As Integer
			Dim lngAlertMinIndex As Integer

			Dim RoleTypes As List(Of String)

			AlertDetails = New List(Of modAlert.clsAlertDetail)

			' Only normal rosters get alerts; any other roster type leaves an empty list.
			If RosterType <> modEnums.enumRosterType.NORMAL_ROSTER Then Exit Sub

			' Day runs 0 to 6 for a weekly roster or 0 to 13 for a fortnightly one, as an offset
			' from RosterStartDate.
			LastDay = If(_comodFiles.GarviDex.FortnightlyRoster, 13, 6)

			For Day As Integer = 0 To LastDay

				'***********************************************************************************************************************************************
				'Roster alert - add roster cells to the alert detail
				'***********************************************************************************************************************************************

				For StaffMember = 0 To Roster.Days(Day).Rows.Count - 1
					StaffCode = Roster.Days(Day).Rows(StaffMember).StaffCode

					If String.IsNullOrEmpty(StaffCode) Then Continue For

					' First name first, never the display name.
					StaffName = FullName(StaffCode, False, False)

					'****************************************************************************************************************************************
					'*    QUALIFICATIONS ALERT
					'****************************************************************************************************************************************
					If Roster.Days(Day).Rows(StaffMember).ShiftQualifications IsNot Nothing Then

						For intSpanCount = 0 To Roster.Days(Day).Rows(StaffMember).ShiftQualifications.Count - 1
							QualCode = Roster.Days(Day).Rows(StaffMember).ShiftQualifications(intSpanCount)

							If Staff_APIv2_Quals.ContainsKey(StaffCode) Then
								If Staff_APIv2_Quals(StaffCode).ContainsKey(QualCode) Then
									If Staff_APIv2_Quals(StaffCode)(QualCode).Expiry.Set = True Then
										AddStaffAlert(QualCode, Staff_APIv2_Quals(StaffCode)(QualCode).Expiry.Value, StaffCode, StaffName, True)
									End If
								End If
							End If
						Next
					End If

					' Reset per row; -1 means no limit, which the greater-than-zero tests below
					' treat as no check.
					ExternalPayrollCode = ""
					MaxHours = -1
					MinHours = -1

					For intSplitCount = 0 To Roster.Days(Day).Rows(StaffMember).Splits.Count - 1

						RoleTypes = New List(Of String)
						' A split with a role counts only when that role is among the roles
						' counted in worked hours for the pay group; a split with no role always
						' counts. IncludeSplit gates the local availability check and the
						' maximum-hours check but not the minimum-hours check.
						If Roster.Days(Day).Rows(StaffMember).Splits(intSplitCount).RoleType <> "" Then
							RoleTypes = GetRolesCountedInWorkedHours(PayGroup, False, True)
						End If

						IncludeSplit = If(Roster.Days(Day).Rows(StaffMember).Splits(intSplitCount).RoleType <> "", RoleTypes.Contains(Roster.Days(Day).Rows(StaffMember).Splits(intSplitCount).RoleType), True)

						If Roster.Days(Day).Rows(StaffMember).StaffCode = "" Then Continue For
						' Staff not in StaffList, such as terminated members, get no split checks
						' at all.
						If Me.StaffList.ContainsKey(StaffCode) = False Then Continue For

						StaffAlert = ""
						StaffList = Me.StaffList(StaffCode)
						ExternalPayrollCode = StaffList.ExternalPayrollCode

						' Both override branches read the same staff fields, so MaxHours and
						' MinHours take the staff member's own values whenever they are set.
						If StaffList.CentralOverrides.MaxHours = True Then
							If StaffList.MaxHours.Set = True Then MaxHours = StaffList.MaxHours.Value
						Else
							If StaffList.MaxHours.Set = True Then MaxHours = StaffList.MaxHours.Value
						End If

						If StaffList.CentralOverrides.MinHours = True Then
							If StaffList.MinHours.Set = True Then MinHours = StaffList.MinHours.Value
						Else
							If StaffList.MinHours.Set = True Then MinHours = StaffList.MinHours.Value
						End If

						StaffList = Nothing

						'check to see if split is available
						If IncludeSplit = True Then
							' Day is passed as the full roster index so that Availability can map
							' it onto weekly or fortnightly availability cycles.
							StaffAlert = Availability(RosterStartDate.AddDays(Day), Day, Roster.Days(Day).Rows(StaffMember).Splits(intSplitCount).Span, StaffCode, StaffName)

							If StaffAlert <> "" Then
								lngAlertAvailIndex = GetAlertIndex(StaffCode, StaffName, enmAlertType.AVAILABILITY, RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"), StaffAlert)

								If lngAlertAvailIndex <> -1 Then
									AlertDetails(lngAlertAvailIndex).StaffAlert = StaffAlert
									AlertDetails(lngAlertAvailIndex).RosterDates.Add(RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"))
								End If
							End If
						End If

						If _comodFiles.Access.IncludeAvailability = True Then
							' Checked in every loaded site with Day Mod 7; this check and the
							' local one both record AVAILABILITY alerts, which merge only when
							' their text matches.
							StaffAlert = AvailabilityAllSites(RosterStartDate.AddDays(Day), Day Mod 7, Roster.Days(Day).Rows(StaffMember).Splits(intSplitCount).Span, StaffCode, StaffName, ExternalPayrollCode)

							If StaffAlert <> "" Then
								lngAlertAvailSiteIndex = GetAlertIndex(StaffCode, StaffName, enmAlertType.AVAILABILITY, RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"), StaffAlert)

								If lngAlertAvailSiteIndex <> -1 Then
									AlertDetails(lngAlertAvailSiteIndex).StaffAlert = StaffAlert
									AlertDetails(lngAlertAvailSiteIndex).RosterDates.Add(RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"))
								End If
							End If
						End If

						'Rostered at another site
						Site = ""
						' Both are cleared before the call and read after it to build the message,
						' and Site is also stored on the alert detail.
						RosteredTime = ""

						If App.RosterHelpers.FindRosterMatch(RosteredTime, Site, Roster.Days(Day).Rows(StaffMember).Splits(intSplitCount).Span, Day, StaffCode, ExternalPayrollCode) Then
							StaffAlert = "Employee is already rostered " & RosteredTime & " at " & Site

							lngAlertRosteredIndex = GetAlertIndex(StaffCode, StaffName, enmAlertType.ROSTER, RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"), StaffAlert)

							If lngAlertRosteredIndex <> -1 Then
								AlertDetails(lngAlertRosteredIndex).StaffAlert = StaffAlert
								AlertDetails(lngAlertRosteredIndex).Site = Site
								AlertDetails(lngAlertRosteredIndex).RosterDates.Add(RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"))
							End If
						End If

						'*****************************************************************************************************************************************
						'*   Max Split Hours Alert
						'*****************************************************************************************************************************************
						If Roster.Days(Day).Rows(StaffMember).Splits(intSplitCount).Span.Minutes > _comodFiles.GlobalSettings.Roster.MaxSplitMinutes And _comodFiles.GlobalSettings.Roster.EnableAlertForMaxSplitHours Then
							StaffAlert = "Split exceeds the Maximum Split Hours [" & _comodFiles.GlobalSettings.Roster.MaxSplitMinutes / 60 & "Hrs]"

							If StaffAlert <> "" Then
								lngAlertSplitIndex = GetAlertIndex(StaffCode, StaffName, enmAlertType.ROSTER, RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"), StaffAlert)

								If lngAlertSplitIndex <> -1 Then
									AlertDetails(lngAlertSplitIndex).StaffAlert = StaffAlert
									AlertDetails(lngAlertSplitIndex).RosterDates.Add(RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"))
								End If
							End If
						End If

						'#######################################################################################################################################################################################
						'	TOTAL MAX
						'#######################################################################################################################################################################################
						If IncludeSplit = True Then
							If MaxHours > 0 Then
								RosterMax = MaxHours

								If RosterMax > 0 Then
									' Actual is the staff member's total for the whole roster, not
									' for this day, so the same text recurs on every day they work
									' an included split and GetAlertIndex gathers those days into
									' one alert. Example: MaxHours 38 and 2430 minutes rostered
									' give 40.5 hours and 'Over by:- 2.50Hrs'.
									Actual = CSng(Roster.MinutesRosteredForStaffMemberInDepartment(StaffCode, "", GetRolesCountedInWorkedHours(PayGroup, True, False)) / 60)

									If Actual > RosterMax Then
										StaffAlert = "Employee has exceeded their Maximum available hours for the " & If(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight", "Week") & " [Max:- " & RosterMax & "Hrs - Over by:- " & Format(Actual - RosterMax, "0.00") & "Hrs]."

										lngAlertMaxIndex = GetAlertIndex(StaffCode, StaffName, enmAlertType.ROSTER, RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"), StaffAlert)

										If lngAlertMaxIndex <> -1 Then
											AlertDetails(lngAlertMaxIndex).StaffAlert = StaffAlert
											AlertDetails(lngAlertMaxIndex).RosterDates.Add(RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"))
										End If
									End If
								End If
							End If
						End If

						'#######################################################################################################################################################################################
						'	MIN CHECK
						'#######################################################################################################################################################################################
						If MinHours > 0 Then
							RosterMin = MinHours

							If RosterMin > 0 Then
								' Counts all roles, unlike the maximum check. Example: MinHours 20
								' and 915 minutes rostered give 15.25 hours and '4.75Hrs short'.
								ActualMin = CSng(Roster.MinutesRosteredForStaffMemberInDepartment(StaffCode, "", GetAllRoles(PayGroup)) / 60)

								If ActualMin < RosterMin Then
									StaffAlert = "Employee has not been rostered their Minimum required hours [Min:- " & RosterMin & "Hrs per " & If(_comodFiles.GarviDex.FortnightlyRoster, "Fortnight", "Week") & ", " & Format(RosterMin - ActualMin, "0.00") & "Hrs short]."

									lngAlertMinIndex = GetAlertIndex(StaffCode, StaffName, enmAlertType.ROSTER, RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"), StaffAlert)

									If lngAlertMinIndex <> -1 Then
										AlertDetails(lngAlertMinIndex).StaffAlert = StaffAlert
										AlertDetails(lngAlertMinIndex).RosterDates.Add(RosterStartDate.AddDays(Day).ToString("ddd dd/MM/yyyy"))
									End If
								End If
							End If
						End If

					Next
				Next
			Next

		End Sub

		'finds the alert for the details or creates a new alert object, returns -1 if the date is already listed
		Private Function GetAlertIndex(StaffCode As String, StaffName As String, AlertType As enmAlertType, sDate As String, StaffAlert As String) As Integer
			Dim i As Integer
			Dim intXPos As Integer
			Dim tu As modAlert.clsAlertDetail


			' Entries stay unique by staff code, type and text because callers set StaffAlert on
			' the returned entry straight away. A match whose date list already holds sDate
			' returns -1, so the caller adds nothing; this stops duplicates when several splits or
			' rows hit the same day.
			For i = 0 To AlertDetails.Count - 1
				If AlertDetails(i).StaffCode = StaffCode Then
					If AlertDetails(i).Type = AlertType Then
						If AlertDetails(i).StaffAlert = StaffAlert Then

							If AlertDetails(i).RosterDates.Contains(sDate) = True Then
								intXPos = -1
							Else
								intXPos = i
							End If
							Return intXPos
						End If
					End If
				End If
			Next

			'create new alert detail
			tu = New modAlert.clsAlertDetail()

			' A new entry carries only code, name and type; the caller must fill StaffAlert and
			' add the date, otherwise later lookups cannot match it.
			tu.StaffCode = StaffCode
			tu.StaffName = StaffName
			tu.Type = AlertType

			AlertDetails.Add(tu)
			intXPos = AlertDetails.Count - 1

			Return intXPos

		End Function

		''' <summary>
		''' Checks this site's availability entries for the staff member, with date ranges inclusive
		''' at both ends. Each matching entry is examined in turn: a later one replaces the alert
		''' when its condition fires, or clears it when its type is unrecognised. A later entry
		''' whose condition is not met leaves the earlier alert in place.
		''' </summary>
		Private Function Availability(CheckDate As Date, CheckDayIndex As Integer, CheckSpan As clPeriod, StaffCode As String, StaffName As String) As String

			Dim CheckDay As Date
			Dim AvailAlert As String
			Dim DayIndex As Integer
			Dim AvailDay As clAvailability.clDay
			Dim AvailType As modEnums.enmAvailTypes
			Dim AvailEntry As clAvailability.Entry

			If StaffCode = "" Then
				Availability = ""
				Exit Function
			End If

			' The round trip through 'dd/MM/yyyy' text discards the time of day before dates are
			' compared.
			CheckDay = CDate(Format(CheckDate, "dd/MM/yyyy"))
			AvailAlert = ""

			For X As Integer = 0 To _comodFiles.Avail.Count - 1
				AvailEntry = _comodFiles.Avail(X)

				If AvailEntry.StaffCode = StaffCode Then
					If DateDiff(DateInterval.Day, CDate(Format(AvailEntry.StartDate, "dd/MM/yyyy")), CheckDay) >= 0 And DateDiff(DateInterval.Day, CheckDay, CDate(Format(AvailEntry.EndDate, "dd/MM/yyyy"))) >= 0 Then

						' Example: Day 9 maps to index 2 of a weekly entry but stays 9 in a
						' fortnightly one.
						DayIndex = CheckDayIndex Mod If(AvailEntry.FortnightlyCycle, 14, 7)
						AvailDay = AvailEntry(DayIndex)
						AvailType = AvailDay.AvailabilityType

						Select Case AvailType
							Case modEnums.enmAvailTypes.NOT_AT_ALL
								AvailAlert = "Not Available"

							Case modEnums.enmAvailTypes.BEFORE
								' Example: with availability before 14:00, a 10:00-15:00 shift
								' ends later, so the alert fires.
								If CheckSpan.EndTime > AvailDay.Span.StartTime Then
									AvailAlert = "Available Before [" & AvailDay.Span.StartTime.ToString(False, False) & "]"
								End If

							Case modEnums.enmAvailTypes.AFTER
								' Fires when the shift starts earlier than the time the staff
								' member becomes available.
								If CheckSpan.StartTime < AvailDay.Span.StartTime Then
									AvailAlert = "Available After [" & AvailDay.Span.StartTime.ToString(False, False) & "]"
								End If

							Case modEnums.enmAvailTypes.BETWEEN
								' Fires unless the whole shift lies inside the available span.
								If CheckSpan.OverlapMinutes(AvailDay.Span) < CheckSpan.Minutes Then
									AvailAlert = "Available Between [" & AvailDay.Span.StartTime.ToString(False, False) & " - " & AvailDay.Span.EndTime.ToString(False, False) & "]"
								End If

							Case modEnums.enmAvailTypes.OUTSIDE
								' Fires on any overlap with the unavailable span.
								If CheckSpan.OverlapMinutes(AvailDay.Span) > 0 Then
									AvailAlert = StaffName & " Unavailable [" & AvailDay.Span.StartTime.ToString(False, False) & " - " & AvailDay.Span.EndTime.ToString(False, False) & "]"
								End If

							Case Else
								AvailAlert = ""
						End Select

						AvailDay = Nothing
					End If
				End If

				AvailEntry = Nothing
			Next

			If AvailAlert = "" Then
				Availability = ""
			Else
				Availability = AvailAlert
			End If

		End Function

		'checks the staff member's availability in every loaded site
		Private Function AvailabilityAllSites(StartDate As Date, CheckDayIndex As Integer, CheckSpan As clPeriod, StaffCode As String, StaffName As String, ExternalPayrollCode As String) As String

			Dim CheckDate As Date
			Dim AvailAlert As String
			Dim StaffIndex As Integer
			Dim AvailEntry As clAvailability.Entry
			Dim AvailDay As clAvailability.clDay
			Dim AvailType As modEnums.enmAvailTypes
			Dim InputStaffCode As String = StaffCode

			AvailAlert = ""

			' Runs only when all sites are loaded and a staff code is given; otherwise the result
			' is empty.
			If _comodFiles.Access.LoadAllSites = True Then
				If StaffCode <> "" Then

					For SiteIndex As Integer = 0 To App.RosterHelpers.RosterEntries.Count - 1

						' The code is reset for each site. Unless the centralised payroll bureau
						' and multi-store assignment are both enabled, it is replaced by that
						' site's staff code found through the external payroll code; with no match
						' the original code is used.
						StaffCode = InputStaffCode
						If _comodFiles.GarviDex.CentralisedPayrollBureau = False OrElse _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores = False Then
							If ExternalPayrollCode <> "" Then
								StaffIndex = App.RosterHelpers.RosterEntries(SiteIndex).Staff.IndexOfExternalPayrollCode("", ExternalPayrollCode, False)

								If StaffIndex <> -1 Then
									StaffCode = App.RosterHelpers.RosterEntries(SiteIndex).Staff(StaffIndex).Code
								End If
							End If
						End If

						CheckDate = CDate(Format(StartDate, "dd/MM/yyyy"))

						For AvailIndex As Integer = 0 To App.RosterHelpers.RosterEntries(SiteIndex).Availability.Count - 1
							AvailEntry = App.RosterHelpers.RosterEntries(SiteIndex).Availability(AvailIndex)

							If AvailEntry.StaffCode = StaffCode Then
								If CheckDate >= CDate(Format(AvailEntry.StartDate, "dd/MM/yyyy")) And CheckDate <= CDate(Format(AvailEntry.EndDate, "dd/MM/yyyy")) Then

									' CheckDayIndex is used directly, without the weekly or
									' fortnightly mapping done in Availability; the roster caller
									' passes Day Mod 7.
									AvailDay = AvailEntry(CheckDayIndex)
									AvailType = AvailDay.AvailabilityType

									' Same rules as Availability, except the OUTSIDE text omits
									' the staff name; the last site and entry that set an alert
									' decide the result.
									Select Case AvailType
										Case modEnums.enmAvailTypes.NOT_AT_ALL
											AvailAlert = "Not Available"

										Case modEnums.enmAvailTypes.BEFORE
											If CheckSpan.EndTime > AvailDay.Span.StartTime Then
												AvailAlert = "Available Before [" & AvailDay.Span.StartTime.ToString(False, False) & "]"
											End If

										Case modEnums.enmAvailTypes.AFTER
											If CheckSpan.StartTime < AvailDay.Span.StartTime Then
												AvailAlert = "Available After [" & AvailDay.Span.StartTime.ToString(False, False) & "]"
											End If

										Case modEnums.enmAvailTypes.BETWEEN
											If CheckSpan.OverlapMinutes(AvailDay.Span) < CheckSpan.Minutes Then
												AvailAlert = "Available Between [" & AvailDay.Span.StartTime.ToString(False, False) & " - " & AvailDay.Span.EndTime.ToString(False, False) & "]"
											End If

										Case modEnums.enmAvailTypes.OUTSIDE
											If CheckSpan.OverlapMinutes(AvailDay.Span) > 0 Then
												AvailAlert = "Unavailable [" & AvailDay.Span.StartTime.ToString(False, False) & " - " & AvailDay.Span.EndTime.ToString(False, False) & "]"
											End If

										Case Else
											AvailAlert = ""
									End Select

									AvailDay = Nothing
								End If
							End If

							AvailEntry = Nothing
						Next
					Next

				End If
			End If

			If AvailAlert = "" Then
				AvailabilityAllSites = ""
			Else
				AvailabilityAllSites = AvailAlert
			End If

		End Function

		''' <summary>
		''' Stored in each alert detail's Type and matched by GetAlertIndex, so the same text under
		''' different types stays in separate alerts.
		''' </summary>
		Public Enum enmAlertType
			AVAILABILITY = 0
			ROSTER = 1
			QUALIFICATION = 2
		End Enum

	End Class

End Module

End Namespace
