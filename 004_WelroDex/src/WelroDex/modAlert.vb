' Builds lists of staff alerts for a roster. It covers availability conflicts at this site and,
' when enabled, at other loaded sites, shifts rostered at another site, splits longer than a
' configured limit, hours above a maximum or below a minimum, and qualifications nearing or past
' expiry. The builders all write into the shared list m_Alerts, each first replacing it with a new
' list, and read the roster, roster type, start date and pay group held in module fields. Every
' finding goes through AddAlert, which groups identical texts for one staff member and alert type
' into one clsAlertDetail and returns its index so the caller can store the text and append the
' date. The public Alert function hands its work wholly to modAlertObject.cAlert, while
' LoadGlobalAlerts checks qualification expiry across the whole staff list without any roster.
Option Explicit On
Option Strict On
Namespace WelroDex
Partial Public Module modAlert

    ''' <summary>
    ''' Roster whose days, rows and splits BuildRosterAlerts walks; its
    ''' MinutesRosteredForStaffMemberInDepartment totals also feed the hours checks.
    ''' </summary>
    Private m_Roster As clRoster
    ''' <summary>
    ''' Only NORMAL_ROSTER produces roster alerts; any other type leaves m_Alerts empty.
    ''' </summary>
    Private m_RosterType As enumRosterType
    ''' <summary>
    ''' Day 0 of the roster; day index n maps to this date plus n days, and that date's text is what
    ''' gets recorded on roster alerts.
    ''' </summary>
    Private m_RosterStartDate As Date
    ''' <summary>
    ''' Pay group passed to _comodMain when asking which roles count toward worked hours and which
    ''' roles exist.
    ''' </summary>
    Private m_PayGroup As clGroups.clPayGroup
    ''' <summary>
    ''' Result list shared by LoadGlobalAlerts, BuildRosterAlerts and AddAlert; each builder starts
    ''' it fresh and AddAlert returns positions in it, so items must not be reordered or removed
    ''' while a build runs.
    ''' </summary>
    Private m_Alerts As List(Of clsAlertDetail)

#Region " Painting Alerts "

    ''' <summary>
    ''' Grouping key used by AddAlert together with staff code and alert text; availability found at
    ''' this site and at other sites shares AVAILABILITY, while other-site rostering, split length
    ''' and hours all share ROSTER.
    ''' </summary>
    Public Enum enmAlertType
        AVAILABILITY
        ROSTER
        QUALIFICATION
    End Enum
    ''' <summary>
    ''' One grouped alert: a staff member, an alert type and one text, with every date on which that
    ''' same text arose collected in RosterDates.
    ''' </summary>
    Public Class clsAlertDetail
        Public StaffCode As String
        Public StaffName As String
        ''' <summary>
        ''' Left Nothing by AddAlert on a new item; callers set it straight after, and AddAlert's
        ''' later matching compares against it.
        ''' </summary>
        Public StaffAlert As String
        ''' <summary>
        ''' Only the rostered-at-another-site check fills this; every other alert keeps the empty
        ''' default.
        ''' </summary>
        Public Site As String
        Public Type As enmAlertType
        ''' <summary>
        ''' Holds date strings, not Date values, so repeats are detected by exact text; roster
        ''' checks format with one message-text pattern, qualification alerts with a fixed pattern.
        ''' </summary>
        Public RosterDates As List(Of String)

        Public Sub New()
            Site = ""
            RosterDates = New List(Of String)
        End Sub
    End Class

    ''' <summary>
    ''' Returns whatever modAlertObject.cAlert builds from the same arguments; none of this module's
    ''' fields are read or written on the way.
    ''' </summary>
    Public Function Alert(ByVal GlobalAlerts As Boolean, ByVal RosterStartDate As Date, ByVal RosterType As enumRosterType, ByVal Roster As clRoster, ByVal Roster_APIv1 As SolriNia.Core.Roster, ByVal Roster_APIv2 As ObsaTo.Core.Roster) As List(Of clsAlertDetail)
        Return modAlertObject.cAlert(GlobalAlerts, RosterStartDate, RosterType, Roster, Roster_APIv1, Roster_APIv2)
    End Function


    ''' <summary>
    ''' Rebuilds m_Alerts with qualification expiry alerts for every staff member who is not
    ''' terminated, ignoring any roster; nothing is returned, so the result is read from m_Alerts.
    ''' </summary>
    Public Sub LoadGlobalAlerts()
        m_Alerts = New List(Of clsAlertDetail)
        ' Site info is keyed by the session username, so only qualifications recorded under the
        ' current session's key are examined; staff with no entry for it are skipped.
        Dim sUsername As String = Cloud.Session.modSession.Username
        For Index As Integer = 0 To _comodFiles.StaffAPI.Items.Count - 1
            'skip terminated staff
            If _comodFiles.StaffAPI.Items(Index).TerminationDate.Set Then Continue For
            If _comodFiles.StaffAPI.Items(Index).SiteInfo.ContainsKey(sUsername) Then
                If _comodFiles.StaffAPI.Items(Index).SiteInfo(sUsername).Qualifications IsNot Nothing Then
                    ' Qualifications are reached by position through Keys so each key can be
                    ' passed to AlertQualificationExpiry along with its expiry.
                    For QDIndex As Integer = 0 To _comodFiles.StaffAPI.Items(Index).SiteInfo(sUsername).Qualifications.Count - 1
                        Dim sQKey As String = _comodFiles.StaffAPI.Items(Index).SiteInfo(sUsername).Qualifications.Keys(QDIndex)
                        Dim oQual As ObsaTo.Core.Qualification = _comodFiles.StaffAPI.Items(Index).SiteInfo(sUsername).Qualifications(sQKey)
                        ' inRoster False makes the alert text include the number of days past
                        ' expiry; a qualification with no expiry set produces nothing.
                        If oQual.Expiry.Set Then AlertQualificationExpiry(sQKey, oQual.Expiry.Value, Index, False)
                        oQual = Nothing
                    Next

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Rebuilds m_Alerts from m_Roster by visiting every split of every row of every day and
    ''' running, in order, qualification, availability, other-site availability, other-site
    ''' rostering, split length, maximum hours and minimum hours checks. The same finding recurs
    ''' across splits and days, and AddAlert collapses those repeats into one alert per text with a
    ''' list of dates.
    ''' </summary>
    Private Sub BuildRosterAlerts()

        Dim iMaxDayIndex As Integer
        Dim iDayIndex As Integer
        Dim iRowIndex As Integer
        Dim iSplitIndex As Integer
        Dim iStaffIndex As Integer

        Dim sAlertText As String = ""
        Dim sRosterRoleIsCounted As Boolean

        Dim sStaffName As String = ""
        Dim sStaffCode As String
        Dim sSite As String
        Dim sRosterText As String

        Dim iAvailAlertIndex As Integer
        Dim iStoreAvailAlertIndex As Integer
        Dim iRosterAlertIndex As Integer
        Dim iSplitAlertIndex As Integer
        Dim iMaxHoursAlertIndex As Integer
        Dim iMinHoursAlertIndex As Integer

        Dim dMaxHours As Single
        Dim dHoursRosteredCountedRoles As Single
        Dim dMinHours As Single
        Dim dHoursRosteredAllRoles As Single

        Dim lRosterRolesCounted As List(Of String) 'Roles counted in worked hours

        Dim iQualIndex As Integer
        Dim oScd As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Qualification)
        Dim sQualKey As String

        m_Alerts = New List(Of clsAlertDetail)

        ' Any roster type other than NORMAL_ROSTER leaves m_Alerts as the new empty list, not the
        ' previous result.
        If m_RosterType <> enumRosterType.NORMAL_ROSTER Then Exit Sub

        ' A fortnightly roster covers day indexes 0 to 13, otherwise 0 to 6; m_Roster.Days must
        ' hold at least that many days.
        If _comodFiles.GarviDex.FortnightlyRoster = False Then
            iMaxDayIndex = 6
        Else
            iMaxDayIndex = 13
        End If

        For iDayIndex = 0 To iMaxDayIndex
            For iRowIndex = 0 To m_Roster.Days(iDayIndex).Rows.Count - 1
                For iSplitIndex = 0 To m_Roster.Days(iDayIndex).Rows(iRowIndex).Splits.Count - 1

                    ' Position in _comodFiles.StaffAPI, or -1 when the row's code is not found;
                    ' the same position is later used to index App.RosterHelpers.CurrentStaff.
                    iStaffIndex = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(_comodFiles.StaffAPI, m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, True)

                    'QUALIFICATION EXPIRY
                    If iStaffIndex <> -1 Then
                        ' Starts as an empty list so the loop below runs zero times when the staff
                        ' member has no site info under the session username; Qualifications
                        ' itself may be Nothing, hence the next check.
                        oScd = New ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Qualification)
                        If _comodFiles.StaffAPI.Items(iStaffIndex).SiteInfo.ContainsKey(Cloud.Session.modSession.Username) Then
                            oScd = _comodFiles.StaffAPI.Items(iStaffIndex).SiteInfo(Cloud.Session.modSession.Username).Qualifications
                        End If
                        If oScd IsNot Nothing Then
                            For iQualIndex = 0 To oScd.Count - 1
                                ' The key is taken by position from
                                ' RosterRules2.StaffRosterHelpers.GetQualifications, while the
                                ' count and the expiry value come from oScd.
                                sQualKey = RosterRules2.StaffRosterHelpers.GetQualifications(Cloud.Session.modSession.Username, m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode).Keys(iQualIndex)
                                ' Only keys present in the master qualification list are checked.
                                ' This runs once per split, but with inRoster True the text
                                ' carries no day count and the recorded date is the expiry date,
                                ' so AddAlert returns -1 for every repeat and one alert remains.
                                If _comodFiles.Qualification.IndexOf(sQualKey) <> -1 Then
                                    If oScd(sQualKey).Expiry.Set Then AlertQualificationExpiry(sQualKey, oScd(sQualKey).Expiry.Value, iStaffIndex, True)
                                End If
                            Next
                        End If
                    End If

                    ' The counted-role list is fetched only when the split has a role type.
                    lRosterRolesCounted = New List(Of String)
                    If m_Roster.Days(iDayIndex).Rows(iRowIndex).Splits(iSplitIndex).RoleType <> "" Then
                        lRosterRolesCounted = _comodMain.GetRolesCountedInWorkedHours(m_PayGroup, False, True)
                    End If

                    ' A split with no role type counts toward worked hours; otherwise it counts
                    ' only if its role type is in the list. This flag gates the availability and
                    ' maximum-hours checks.
                    If m_Roster.Days(iDayIndex).Rows(iRowIndex).Splits(iSplitIndex).RoleType = "" Then
                        sRosterRoleIsCounted = True
                    Else
                        sRosterRoleIsCounted = lRosterRolesCounted.Contains(m_Roster.Days(iDayIndex).Rows(iRowIndex).Splits(iSplitIndex).RoleType)
                    End If

                    ' Qualification checks above have already run; these skips stop the remaining
                    ' checks for rows with no staff code or a code not in the staff list.
                    If m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode = "" Then Continue For
                    If iStaffIndex = -1 Then Continue For

                    sAlertText = ""

                    'AVAILABILITY
                    If sRosterRoleIsCounted Then
                        sStaffCode = m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode
                        sStaffName = ""
                        sStaffName = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(Cloud.Session.modSession.Username, _comodFiles.StaffAPI, True, _comodFiles.LocOpts.ShowSurnameLast, sStaffCode, False, False, True, False, "", False, False)
                        sAlertText = Availability(m_RosterStartDate.AddDays(iDayIndex), iDayIndex, m_Roster.Days(iDayIndex).Rows(iRowIndex).Splits(iSplitIndex).Span, sStaffCode, sStaffName)
                        If sAlertText <> "" Then
                            ' AddAlert either makes a new item, returns an existing item with the
                            ' same staff, type and text, or returns -1 when this date is already
                            ' listed for it; the two lines below fill in text and date in the
                            ' first two cases.
                            iAvailAlertIndex = AddAlert(sStaffCode, sStaffName, enmAlertType.AVAILABILITY, m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)), sAlertText)
                            If iAvailAlertIndex <> -1 Then
                                m_Alerts(iAvailAlertIndex).StaffAlert = sAlertText
                                m_Alerts(iAvailAlertIndex).RosterDates.Add(m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)))
                            End If
                        End If
                    End If

                    'AVAILABILITY IN THE STORES
                    If _comodFiles.Access.IncludeAvailability Then
                        ' StoreAvailability receives the day index modulo 7, e.g. index 10 becomes
                        ' 3, plus the staff member's external payroll code so other sites can
                        ' match the person by payroll code.
                        sAlertText = StoreAvailability(m_RosterStartDate.AddDays(iDayIndex), iDayIndex Mod 7, m_Roster.Days(iDayIndex).Rows(iRowIndex).Splits(iSplitIndex).Span, m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, _comodMain.StaffName(App.RosterHelpers.CurrentStaff, True, _comodFiles.LocOpts.ShowSurnameLast, m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, True, False, "", False), App.RosterHelpers.CurrentStaff(iStaffIndex).ExternalPayrollCode)
                        If sAlertText <> "" Then
                            iStoreAvailAlertIndex = AddAlert(m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, App.RosterHelpers.CurrentStaff(iStaffIndex).FullName(False, True, False, False), enmAlertType.AVAILABILITY, m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)), sAlertText)
                            If iStoreAvailAlertIndex <> -1 Then
                                m_Alerts(iStoreAvailAlertIndex).StaffAlert = sAlertText
                                m_Alerts(iStoreAvailAlertIndex).RosterDates.Add(m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)))
                            End If
                        End If
                    End If

                    'ROSTERED AT ANOTHER SITE
                    sSite = ""
                    sRosterText = ""
                    ' FindRosterMatch is given empty sRosterText and sSite; when it returns True,
                    ' the values left in them build the message and the site stored on the alert.
                    If App.RosterHelpers.FindRosterMatch(sRosterText, sSite, m_Roster.Days(iDayIndex).Rows(iRowIndex).Splits(iSplitIndex).Span, iDayIndex, m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, App.RosterHelpers.CurrentStaff(iStaffIndex).ExternalPayrollCode) Then
                        sAlertText = StringTable.GetMessageText(814658) & sRosterText & StringTable.GetMessageText(189260) & sSite
                        iRosterAlertIndex = AddAlert(m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, App.RosterHelpers.CurrentStaff(iStaffIndex).FullName(False, True, False, False), enmAlertType.ROSTER, m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)), sAlertText)
                        If iRosterAlertIndex <> -1 Then
                            m_Alerts(iRosterAlertIndex).StaffAlert = sAlertText
                            m_Alerts(iRosterAlertIndex).Site = sSite
                            m_Alerts(iRosterAlertIndex).RosterDates.Add(m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)))
                        End If
                    End If

                    'MAX SPLIT LENGTH
                    If m_Roster.Days(iDayIndex).Rows(iRowIndex).Splits(iSplitIndex).Span.Minutes > _comodFiles.GlobalSettings.Roster.MaxSplitMinutes And _comodFiles.GlobalSettings.Roster.EnableAlertForMaxSplitHours Then
                        sAlertText = StringTable.GetMessageText(814718) & CStr(_comodFiles.GlobalSettings.Roster.MaxSplitMinutes / 60) & StringTable.GetMessageText(814822)
                        If sAlertText <> "" Then
                            iSplitAlertIndex = AddAlert(m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, App.RosterHelpers.CurrentStaff(iStaffIndex).FullName(False, True, False, False), enmAlertType.ROSTER, m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)), sAlertText)
                            If iSplitAlertIndex <> -1 Then
                                m_Alerts(iSplitAlertIndex).StaffAlert = sAlertText
                                m_Alerts(iSplitAlertIndex).RosterDates.Add(m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)))
                            End If
                        End If
                    End If

                    'MAX HOURS
                    If sRosterRoleIsCounted Then
                        If RosterRules2.StaffRosterHelpers.HasMaxHours(App.RosterHelpers.CurrentStaff(iStaffIndex)) Then
                            dMaxHours = RosterRules2.StaffRosterHelpers.GetMaxHours(App.RosterHelpers.CurrentStaff(iStaffIndex))
                            ' A maximum of zero or less is treated as no limit.
                            If dMaxHours > 0 Then
                                dHoursRosteredCountedRoles = CSng(m_Roster.MinutesRosteredForStaffMemberInDepartment(App.RosterHelpers.CurrentStaff(iStaffIndex).Code, "", _comodMain.GetRolesCountedInWorkedHours(m_PayGroup, True, False)) / 60)
                                If dHoursRosteredCountedRoles > dMaxHours Then
                                    sAlertText = StringTable.GetMessageText(814926) & If(_comodFiles.GarviDex.FortnightlyRoster, StringTable.GetMessageText(750752), StringTable.GetMessageText(815004)) & StringTable.GetMessageText(815020) & CStr(dMaxHours) & StringTable.GetMessageText(815044) & Format(dHoursRosteredCountedRoles - dMaxHours, StringTable.GetMessageText(134282)) & StringTable.GetMessageText(242170)
                                    iMaxHoursAlertIndex = AddAlert(m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, App.RosterHelpers.CurrentStaff(iStaffIndex).FullName(False, True, False, False), enmAlertType.ROSTER, m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)), sAlertText)
                                    If iMaxHoursAlertIndex <> -1 Then
                                        m_Alerts(iMaxHoursAlertIndex).StaffAlert = sAlertText
                                        m_Alerts(iMaxHoursAlertIndex).RosterDates.Add(m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)))
                                    End If
                                End If
                            End If
                        End If
                    End If

                    'MIN HOURS
                    If RosterRules2.StaffRosterHelpers.HasMinHours(App.RosterHelpers.CurrentStaff(iStaffIndex)) Then
                        dMinHours = RosterRules2.StaffRosterHelpers.GetMinHours(App.RosterHelpers.CurrentStaff(iStaffIndex))
                        ' A minimum of zero or less is treated as no limit.
                        If dMinHours > 0 Then
                            dHoursRosteredAllRoles = CSng(m_Roster.MinutesRosteredForStaffMemberInDepartment(App.RosterHelpers.CurrentStaff(iStaffIndex).Code, "", _comodMain.GetAllRoles(m_PayGroup)) / 60)
                            If dHoursRosteredAllRoles < dMinHours Then
                                sAlertText = StringTable.GetMessageText(815068) & CStr(dMinHours) & StringTable.GetMessageText(815142) & If(_comodFiles.GarviDex.FortnightlyRoster, StringTable.GetMessageText(125882), StringTable.GetMessageText(125904)) & StringTable.GetMessageText(16830) & Format(dMinHours - dHoursRosteredAllRoles, StringTable.GetMessageText(134282)) & StringTable.GetMessageText(815176)
                                iMinHoursAlertIndex = AddAlert(m_Roster.Days(iDayIndex).Rows(iRowIndex).StaffCode, App.RosterHelpers.CurrentStaff(iStaffIndex).FullName(False, True, False, False), enmAlertType.ROSTER, m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)), sAlertText)
                                If iMinHoursAlertIndex <> -1 Then
                                    m_Alerts(iMinHoursAlertIndex).StaffAlert = sAlertText
                                    m_Alerts(iMinHoursAlertIndex).RosterDates.Add(m_RosterStartDate.AddDays(iDayIndex).ToString(StringTable.GetMessageText(246070)))
                                End If
                            End If
                        End If
                    End If

                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Looks for an alert with the same staff code, type and text. If found and sDate is not yet in
    ''' its dates, returns its index; if sDate is already listed, returns -1 so the caller adds
    ''' nothing. With no match it appends a new alert with StaffAlert unset and no dates and returns
    ''' its index; the caller must then set StaffAlert and add the date, or the item never matches
    ''' later calls. Example: a text on Monday creates index 0, the same text on Tuesday returns 0,
    ''' and Monday again returns -1.
    ''' </summary>
    Private Function AddAlert(ByVal sStaffCode As String, ByVal sStaffName As String, ByVal eAlertType As enmAlertType, ByVal sDate As String, ByVal sAlert As String) As Integer

        Dim oAlert As clsAlertDetail


        Dim iIndex As Integer

        Dim iMaxIndex As Integer

        iMaxIndex = m_Alerts.Count - 1

        ' Only the first item matching staff, type and text decides the result; the scan ends
        ' there.
        For iIndex = 0 To iMaxIndex
            If m_Alerts(iIndex).StaffCode <> sStaffCode Then Continue For

            'this staff code has already created an alert of this type
            If m_Alerts(iIndex).Type <> eAlertType Then Continue For

            'this staff code, has created an alert for this item before. 
            'CHECK IF IT IS THE SAME ALERT THAT HAS ALREADY BEEN CREATED
            If m_Alerts(iIndex).StaffAlert <> sAlert Then Continue For

            'CHECK THAT THIS PARTICULAR DATE IS NOT ALREADY IN THE LIST
            If m_Alerts(iIndex).RosterDates.Contains(sDate) = False Then
                Return iIndex
            Else
                Return -1
            End If

        Next

        oAlert = New clsAlertDetail

        oAlert.StaffCode = sStaffCode
        oAlert.StaffName = sStaffName
        oAlert.Type = eAlertType

        m_Alerts.Add(oAlert)

        ' The new item was appended, so its index is the last position.
        Return m_Alerts.Count - 1

    End Function

#End Region

    ''' <summary>
    ''' Returns the availability conflict text for a staff member at this site, or "" when there is
    ''' none or the staff code is empty. Every availability entry of that staff member whose date
    ''' range includes the check date is examined in list order; a later entry that writes text, or
    ''' reaches Case Else, replaces an earlier entry's result.
    ''' </summary>
    Private Function Availability(ByVal CheckDate As Date, ByVal CheckDayIndex As Integer, ByVal CheckSpan As clPeriod, ByVal StaffCode As String, ByVal StaffName As String) As String


        Dim oStaffAvail As clAvailability.Entry
        Dim oDay As clAvailability.clDay
        Dim iMaxIndex As Integer
        Dim iRowIndex As Integer
        Dim iDayIndex As Integer

        Dim dDate As Date

        Dim sAlertText As String

        Dim eAvailType As enmAvailTypes

        If StaffCode = "" Then
            Availability = ""
            Exit Function
        End If

        ' CheckDate is formatted with a message-text pattern and parsed back, so it passes through
        ' the same conversion as the entry dates compared below.
        dDate = CDate(Format(CheckDate, StringTable.GetMessageText(12760)))

        'get the alert for the staff member and date
        sAlertText = ""

        iMaxIndex = _comodFiles.Avail.Count - 1

        For iRowIndex = 0 To iMaxIndex
            oStaffAvail = _comodFiles.Avail(iRowIndex)
            If oStaffAvail.StaffCode = StaffCode Then
                ' Both bounds are inclusive: a zero day difference on either side still matches,
                ' so an entry starting or ending on the check date applies.
                If DateDiff(DateInterval.Day, CDate(Format(oStaffAvail.StartDate, StringTable.GetMessageText(12760))), dDate) >= 0 And DateDiff(DateInterval.Day, dDate, CDate(Format(oStaffAvail.EndDate, StringTable.GetMessageText(12760)))) >= 0 Then

                    ' Availability patterns repeat every 7 days, or 14 for a fortnightly cycle;
                    ' the roster day index is reduced by that length, e.g. index 9 becomes pattern
                    ' day 2 in a weekly cycle and stays 9 in a fortnightly one.
                    iDayIndex = If(oStaffAvail.FortnightlyCycle = False, 7, 14)
                    iDayIndex = CheckDayIndex Mod iDayIndex
                    oDay = oStaffAvail(iDayIndex)

                    eAvailType = oDay.AvailabilityType
                    Select Case eAvailType
                        ' Not available that day: alert whatever the shift times.
                        Case enmAvailTypes.NOT_AT_ALL
                            sAlertText = StringTable.GetMessageText(815208)

                        ' Alert when the shift starts earlier than the pattern's start time, e.g.
                        ' available after 10:00 and shift starting at 09:00.
                        Case enmAvailTypes.AFTER
                            If CheckSpan.StartTime < oDay.Span.StartTime Then
                                sAlertText = StringTable.GetMessageText(815422) & oDay.Span.StartTime.ToString(False, False) & StringTable.GetMessageText(815412)
                            End If

                        ' Compares the shift's end with the pattern span's start time and alerts
                        ' when the shift ends later.
                        Case enmAvailTypes.BEFORE
                            If CheckSpan.EndTime > oDay.Span.StartTime Then
                                sAlertText = StringTable.GetMessageText(815312) & oDay.Span.StartTime.ToString(False, False) & StringTable.GetMessageText(815412)
                            End If

                        ' Alert unless the whole shift lies inside the window: window 09:00 to
                        ' 17:00 and shift 08:00 to 12:00 overlap 180 of 240 minutes, so it alerts.
                        Case enmAvailTypes.BETWEEN
                            If CheckSpan.OverlapMinutes(oDay.Span) < CheckSpan.Minutes Then
                                sAlertText = StringTable.GetMessageText(815524) & oDay.Span.StartTime.ToString(False, False) & StringTable.GetMessageText(4832) & oDay.Span.EndTime.ToString(False, False) & StringTable.GetMessageText(815412)
                            End If

                        ' Any overlap with the window alerts; this is the only text here that
                        ' starts with the staff name.
                        Case enmAvailTypes.OUTSIDE
                            If CheckSpan.OverlapMinutes(oDay.Span) > 0 Then
                                sAlertText = StaffName & StringTable.GetMessageText(815632) & oDay.Span.StartTime.ToString(False, False) & StringTable.GetMessageText(4832) & oDay.Span.EndTime.ToString(False, False) & StringTable.GetMessageText(815412)
                            End If

                        Case Else
                            sAlertText = ""

                    End Select

                    oDay = Nothing
                End If
            End If
            oStaffAvail = Nothing
        Next

        If sAlertText <> "" Then
            Availability = sAlertText
        Else
            Availability = ""
        End If

    End Function


    ''' <summary>
    ''' Applies the same availability rules as Availability to the availability lists of every
    ''' roster entry in App.RosterHelpers.RosterEntries, only when all sites are loaded and a staff
    ''' code is given. The result is the text left by the last matching entry visited, or "".
    ''' </summary>
    Private Function StoreAvailability(ByVal CheckDate As Date, ByVal CheckDayIndex As Integer, ByVal CheckSpan As clPeriod, ByVal StaffCode As String, ByVal StaffName As String, ByVal PayCode As String) As String


        Dim oStaffAvail As clAvailability.Entry
        Dim oDay As clAvailability.clDay
        Dim iMaxIndex As Integer
        Dim iMaxStaffIndexInStore As Integer
        Dim iItemIndex As Integer
        Dim iRowIndex As Integer
        Dim iRowIndex_StaffList As Integer
        Dim sInputStaffCode As String = StaffCode

        Dim dDate As Date

        Dim sAlertText As String

        Dim eAvailType As enmAvailTypes

        sAlertText = ""

        If _comodFiles.Access.LoadAllSites Then
            If StaffCode <> "" Then

                iMaxIndex = App.RosterHelpers.RosterEntries.Count - 1
                For iItemIndex = 0 To iMaxIndex

                    ' StaffCode is reset for each roster entry so a payroll-code match in one
                    ' entry does not carry into the next.
                    StaffCode = sInputStaffCode
                    'match the staff member in this store by their payroll code
                    If Not _comodFiles.GarviDex.CentralisedPayrollBureau OrElse Not _comodFiles.GarviDex.AllowAssigningStaffToMultipleStores Then
                        If PayCode <> "" Then
                            iRowIndex_StaffList = App.RosterHelpers.RosterEntries(iItemIndex).Staff.IndexOfExternalPayrollCode("", PayCode, False)
                            If iRowIndex_StaffList <> -1 Then
                                StaffCode = App.RosterHelpers.RosterEntries(iItemIndex).Staff(iRowIndex_StaffList).Code
                            End If
                        End If
                    End If

                    ' Check and entry dates pass through the same message-text pattern so they
                    ' compare alike.
                    dDate = CDate(Format(CheckDate, StringTable.GetMessageText(22826)))

                    iMaxStaffIndexInStore = App.RosterHelpers.RosterEntries(iItemIndex).Availability.Count - 1
                    For iRowIndex = 0 To iMaxStaffIndexInStore
                        oStaffAvail = App.RosterHelpers.RosterEntries(iItemIndex).Availability(iRowIndex)
                        If oStaffAvail.StaffCode = StaffCode Then
                            ' Both bounds inclusive, as in Availability.
                            If dDate >= CDate(Format(oStaffAvail.StartDate, StringTable.GetMessageText(22826))) And dDate <= CDate(Format(oStaffAvail.EndDate, StringTable.GetMessageText(22826))) Then

                                ' The day index is used directly with no cycle reduction;
                                ' BuildRosterAlerts passes a value from 0 to 6.
                                oDay = oStaffAvail(CheckDayIndex)

                                eAvailType = oDay.AvailabilityType
                                Select Case eAvailType
                                    Case enmAvailTypes.NOT_AT_ALL
                                        sAlertText = StringTable.GetMessageText(815208)

                                    Case enmAvailTypes.AFTER
                                        If CheckSpan.StartTime < oDay.Span.StartTime Then
                                            sAlertText = StringTable.GetMessageText(815422) & oDay.Span.StartTime.ToString(False, False) & StringTable.GetMessageText(815412)
                                        End If

                                    Case enmAvailTypes.BEFORE
                                        If CheckSpan.EndTime > oDay.Span.StartTime Then
                                            sAlertText = StringTable.GetMessageText(815312) & oDay.Span.StartTime.ToString(False, False) & StringTable.GetMessageText(815412)
                                        End If

                                    Case enmAvailTypes.BETWEEN
                                        If CheckSpan.OverlapMinutes(oDay.Span) < CheckSpan.Minutes Then
                                            sAlertText = StringTable.GetMessageText(815524) & oDay.Span.StartTime.ToString(False, False) & StringTable.GetMessageText(4832) & oDay.Span.EndTime.ToString(False, False) & StringTable.GetMessageText(815412)
                                        End If

                                    Case enmAvailTypes.OUTSIDE
                                        If CheckSpan.OverlapMinutes(oDay.Span) > 0 Then
                                            ' Unlike Availability, the OUTSIDE text here uses a
                                            ' different message and has no staff name prefix.
                                            sAlertText = StringTable.GetMessageText(815768) & oDay.Span.StartTime.ToString(False, False) & StringTable.GetMessageText(4832) & oDay.Span.EndTime.ToString(False, False) & StringTable.GetMessageText(815412)
                                        End If

                                    Case Else
                                        sAlertText = ""
                                End Select

                                oDay = Nothing
                            End If
                        End If
                        oStaffAvail = Nothing
                    Next
                Next

            End If
        End If

        If sAlertText <> "" Then
            StoreAvailability = sAlertText
        Else
            StoreAvailability = ""
        End If

    End Function

    ''' <summary>
    ''' Adds a qualification alert for the staff member (by index in the staff list) once the
    ''' expiry falls inside the qualification's notice window, by the same rules as the alert
    ''' object's staff alerts: "Expired" (with the days past on the staff-wide list, without them on
    ''' the roster so one text groups the days) or "Expiry [n Days". The expiry date is the date
    ''' listed.
    ''' </summary>
    Private Sub AlertQualificationExpiry(ByVal qualificationKey As String, ByVal expiryDate As Date, ByVal staffIndex As Integer, ByVal inRoster As Boolean)
        ' Unknown qualification keys and an unset expiry produce no alert.
        Dim qualIndex As Integer = _comodFiles.Qualification.IndexOf(qualificationKey)
        If qualIndex = -1 OrElse expiryDate = Nothing Then Exit Sub
        Dim qualification = _comodFiles.Qualification(qualIndex)
        ' Only qualifications that require renewal or show a notification can alert.
        If Not (qualification.RequiresRenewal OrElse qualification.ShowNotification) Then Exit Sub

        Dim today As Date = Now.Date
        ' Today plus NotificationDays must be later than the expiry, e.g. with 30 notice days,
        ' today 1 March and expiry 20 March, 31 March is later so it alerts with 19 days left; an
        ' expiry of 15 April does not.
        If Not today.AddDays(qualification.NotificationDays) > expiryDate Then Exit Sub

        Dim alertText As String
        ' An expiry of today is not past, so it takes the countdown branch with 0 days.
        If today > expiryDate Then
            ' Whole days since expiry, e.g. expiry three days ago gives "Expired [3 Days]" on the
            ' staff-wide list.
            Dim daysPast As Integer = today.Subtract(expiryDate.Date).Days
            alertText = qualification.Name & " Expired" & If(inRoster, "", " [" & daysPast & " " & If(daysPast = 1, "Day", "Days") & "]")
        Else
            Dim daysLeft As Integer = expiryDate.Date.Subtract(today).Days
            alertText = qualification.Name & " Expiry [" & daysLeft & " " & If(daysLeft = 1, "Day", "Days")
        End If

        ' staffIndex is a position in _comodFiles.StaffAPI, as both callers pass.
        Dim staffItem As ObsaTo.Core.StaffListItem = _comodFiles.StaffAPI.Items(staffIndex)
        Dim staffName As String = StaffUtilsv2_0.modAPIStaffv2_0.StaffName(Cloud.Session.modSession.Username, _comodFiles.StaffAPI, True, _comodFiles.LocOpts.ShowSurnameLast, staffItem.Code, False, False, True, False, "", False, False)
        ' The expiry date text is the grouping date, so repeated calls for the same qualification
        ' and text within one build get -1 from AddAlert and add nothing.
        Dim dateText As String = expiryDate.Date.ToString("ddd dd/MM/yyyy")
        Dim alertIndex As Integer = AddAlert(staffItem.Code, staffName, enmAlertType.QUALIFICATION, dateText, alertText)
        If alertIndex <> -1 Then
            m_Alerts(alertIndex).StaffAlert = alertText
            m_Alerts(alertIndex).RosterDates.Add(dateText)
        End If
    End Sub
End Module
End Namespace
