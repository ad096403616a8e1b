' Turns a loaded roster into printable report data, picking a layout from caller flags and
' site-wide settings. TryBuildRosterReport runs first: it copies its arguments into module-level
' state (GroupDate, LoadedRoster, ClonedStaff, ColumnFilter, ReportTitle, ReportYear and several
' flags) and builds the caption and group-name text. GeneratePrintableRoster and
' PromptEmployeeRosterSelection take no roster or date arguments and read that state instead, so
' calling them first would work from whatever an earlier call left behind. For fortnightly rosters
' each converter is called a second time for week two, and that result is appended to the first
' week. BuildSubmittedTimesheet separately builds a submitted timesheet day by day from a roster
' and then allocates its paid shifts.
Imports WelroDex

Namespace RosterPrinting2
Partial Module RosterPrintHelper

#Region " pvt Class AUTO-PROPERTIES "
#End Region

#Region " INTERFACE METHODS                           "

    ''' <summary>
    ''' Stores the request in module-level state and composes the caption (strText) and group name
    ''' (strSendAsGroupName) for either the email path or the print path. It does not fill any
    ''' report data itself: rptData and rptNotesData come back as new, empty clPrintData objects,
    ''' and GeneratePrintableRoster fills the data later from the stored state. The only return
    ''' statement returns True, so a failure shows up as an exception, not as False. strStartingDate
    ''' must be a string CDate can parse under the current culture, or the call throws before any
    ''' state is changed.
    ''' </summary>
    Public Function TryBuildRosterReport( _
        ByVal fobjOwner As Form, _
        ByVal fobjStaff As clStaff, _
        ByVal fobjRoster As clRoster, _
        ByVal fblnAsText As Boolean, _
        ByVal fblnInternet As Boolean, _
        ByRef rptData As clPrintData, _
        ByRef rptNotesData As clPrintData, _
        ByVal fblnSendPDFViaEmail As Boolean, _
        ByVal fintShiftPatternLength As Integer, _
        ByVal fintRosterType As modEnums.enumRosterType, _
        ByVal fstrShiftPattern As String, _
        ByVal fblnManagersOnRoster As Boolean, _
        ByVal fblnRosterIsEager As Boolean, _
        Optional ByVal Owner2 As Form = Nothing, _
        Optional ByVal strStartingDate As String = "", _
        Optional ByVal objEmployeesSelected As List(Of String) = Nothing, _
        Optional ByRef strText As String = "", _
        Optional ByRef strSendAsGroupName As String = "", _
        Optional ByVal blnShowMessagesOrWarnings As Boolean = False _
    ) As Boolean

        ' Replaces a missing selection with an empty list, so ColumnFilter is never Nothing when
        ' GeneratePrintableRoster later hands it to a converter as its column filter.
        If objEmployeesSelected Is Nothing Then objEmployeesSelected = New List(Of String)

        ' These two objects are only handed back through the ByRef parameters at the end. They
        ' stay empty here.
        Dim rptData2 As New clPrintData
        ' CDate parses strStartingDate using culture rules. The resulting date is GroupDate, which
        ' is the first day of the printed roster and the base for the week-two offset of 7 days.
        Dim dtm As Date = CDate(strStartingDate)
        Dim objNotesData2 As New clPrintData
        Dim strGroup As String = ""

        ' The parameters map onto module properties whose names differ from the parameter names:
        ' fblnInternet goes to IsSiteLoaded, fblnAsText to IsRosterLoaded, fstrShiftPattern to
        ' ReportTitle and fintShiftPatternLength to ReportYear. The later methods read the
        ' property names, so keep this mapping in mind when tracing a flag. IsRosterLoaded is
        ' overwritten again by GeneratePrintableRoster.
        IsSiteLoaded = fblnInternet
        IsRosterLoaded = fblnAsText
        GroupDate = dtm
        ReportTitle = fstrShiftPattern
        _rosterType = fintRosterType
        ReportYear = fintShiftPatternLength
        ' Takes the first site in the collection, so at least one site must be loaded. Its
        ' SiteName is passed to every converter except ConvertHoursData.
        CurrentSite = _comodFiles.GarviDex.Sites.Item(0)
        LoadedRoster = fobjRoster
        ClonedStaff = fobjStaff
        IsPrintPending = fblnManagersOnRoster
        IsSaveRequired = fblnRosterIsEager
        ' fblnSendPDFViaEmail is stored as IsLoading. GeneratePrintableRoster checks IsLoading
        ' first, and when it is True it always uses the hours-data layout, whatever the other
        ' flags say.
        IsLoading = fblnSendPDFViaEmail
        ColumnFilter = objEmployeesSelected

        ' The email branch and the print branch have the same shape. They differ only in which
        ' string-table messages make up strText and the group-name prefix.
        If fblnSendPDFViaEmail Then
            If fblnAsText = True Then
                strText = StringTable.StringTable.GetMessageText(521276)
            Else
                ' If SelectedSiteName is empty, a fixed message is used. Otherwise the site name
                ' is placed in front of a message suffix, so the caption names the site.
                strGroup = SelectedSiteName
                If strGroup = "" Then
                    strText = StringTable.StringTable.GetMessageText(521326)
                Else
                    strText = strGroup & StringTable.StringTable.GetMessageText(242170)
                End If
            End If
            ' The group name depends on the roster type. A normal roster adds GroupDate formatted
            ' with a format string taken from the string table. A rotating roster adds a
            ' fortnightly or weekly label plus ReportYear (the pattern length, e.g. 4 gives
            ' "...4"). Every other type, including templates, puts ReportTitle between two
            ' messages.
            Select Case _rosterType
                Case modEnums.enumRosterType.NORMAL_ROSTER
                    strSendAsGroupName = StringTable.StringTable.GetMessageText(521348) & Format(dtm, StringTable.StringTable.GetMessageText(226916))

                Case modEnums.enumRosterType.ROTATING_ROSTER
                    strSendAsGroupName = StringTable.StringTable.GetMessageText(521348) & _
                        IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) & _
                        StringTable.StringTable.GetMessageText(4832) & ReportYear.ToString

                Case Else
                    strSendAsGroupName = StringTable.StringTable.GetMessageText(521364) & ReportTitle & StringTable.StringTable.GetMessageText(32296)
            End Select
        Else
            If fblnAsText = True Then
                strText = StringTable.StringTable.GetMessageText(521400)
            Else
                ' This is the same site-name rule as the email branch, using the print-path
                ' message ids.
                strGroup = SelectedSiteName
                If strGroup = "" Then
                    strText = StringTable.StringTable.GetMessageText(521454)
                Else
                    strText = strGroup & StringTable.StringTable.GetMessageText(521484)
                End If
            End If
            Dim lstStr As New List(Of String)
            ' The date format and the fortnightly/weekly labels are the same as in the email
            ' branch. Only the prefixes and the template wording differ.
            Select Case _rosterType
                Case modEnums.enumRosterType.NORMAL_ROSTER
                    strSendAsGroupName = StringTable.StringTable.GetMessageText(521502) & Format(dtm, StringTable.StringTable.GetMessageText(226916))
                Case modEnums.enumRosterType.ROTATING_ROSTER
                    strSendAsGroupName = StringTable.StringTable.GetMessageText(246866) & _
                        IIf(_comodFiles.GarviDex.FortnightlyRoster, StringTable.StringTable.GetMessageText(125882), StringTable.StringTable.GetMessageText(125904)) & _
                        StringTable.StringTable.GetMessageText(4832) & ReportYear.ToString
                Case Else
                    strSendAsGroupName = StringTable.StringTable.GetMessageText(246940) & ReportTitle & StringTable.StringTable.GetMessageText(32296)
            End Select
        End If

        ' Hands the caller the two empty report objects created above. These are the only output
        ' values set besides the ByRef caption strings.
        rptNotesData = objNotesData2
        rptData = rptData2

        Return True

    End Function

    ''' <summary>
    ''' Fills rptData using one of four converters, chosen in this order: IsLoading (hours data),
    ''' then xblnExternalRoster (short roster), then xblnInternetRoster (roster with breaks), then
    ''' the plain ConvertRosterData. Each converter receives the state stored by
    ''' TryBuildRosterReport plus global roster settings. When the site prints fortnightly, the same
    ''' converter runs again for week two and the result is appended. fblnAbort is set only in the
    ''' external branch (False) and the internet branch (True). In every other branch it keeps the
    ''' value the caller passed in.
    ''' </summary>
    Public Sub GeneratePrintableRoster( _
        ByVal xblnExternalRoster As Boolean, ByVal xblnInternetRoster As Boolean, _
        ByVal xobjCloudEmployeeFilter As List(Of String), ByRef rptData As clPrintData, _
        ByVal xblnManagersOnRoster As Boolean, ByVal xblnRosterIsEager As Boolean, _
        ByRef fblnAbort As Boolean)

        Dim lstTmp As New List(Of String)
        ' This replaces the value TryBuildRosterReport stored from fblnAsText. From here on
        ' IsRosterLoaded reflects xblnRosterIsEager for this call and for any later call,
        ' including PromptEmployeeRosterSelection.
        IsRosterLoaded = xblnRosterIsEager

        ' The stored column filter is applied only when IsRosterLoaded is False. When it is True,
        ' lstTmp stays an empty list, so the converters get no column filter.
        If IsRosterLoaded = False Then
            lstTmp = ColumnFilter
        End If

        ' Hours layout. This call is the only one that omits the site, the internet credentials
        ' and the cloud employee filter.
        If IsLoading Then
            rptData = modConvertToPrintableData.ConvertHoursData( _
                                        GroupDate, _
                                         _comodFiles.LocOpts.ShowSurnameLast, _
                                        LoadedRoster, lstTmp, IsRosterLoaded, _
                                        _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _
                                        ClonedStaff, IsPrintPending, IsSaveRequired _
                                        )
            ' Week two starts 7 days after GroupDate. For example, a roster starting on the 1st
            ' prints its second week from the 8th, using LoadedRoster.GetWeek2. Append needs the
            ' rptData returned by the first call, so the week-one call must stay before this one.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                rptData.Append(modConvertToPrintableData.ConvertHoursData( _
                                        GroupDate.AddDays(7), _
                                         _comodFiles.LocOpts.ShowSurnameLast, _
                                        LoadedRoster.GetWeek2, lstTmp, IsRosterLoaded, _
                                        _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster, _
                                        ClonedStaff, IsPrintPending, IsSaveRequired _
                                        ))
            End If
        Else
            If xblnExternalRoster Then
                ' Short-roster layout for external rosters. The positional Boolean after
                ' IsSiteLoaded is False for week one and True for the week-two call. The two
                ' roster-type comparisons turn _rosterType into separate rotating and template
                ' flags.
                rptData = modConvertToPrintableData.ConvertShortRosterData(WelroDex.Cloud.Session.modSession.Username, GroupDate, _
                                        LoadedRoster, lstTmp, IsRosterLoaded, True, _
                                        CurrentSite.SiteName, _
                                        _comodFiles.SiteSettings.InternetRosterUsername, _
                                        _comodFiles.SiteSettings.InternetRosterPassword, _
                                        _comodFiles.GlobalSettings.Roster.UseDailyNotes, _
                                        _comodFiles.GlobalSettings.Roster.BreakPrint, _
                                         _comodFiles.LocOpts.ShowSurnameLast, _
                                         _rosterType = modEnums.enumRosterType.ROTATING_ROSTER, _
                                         ReportYear, _rosterType = modEnums.enumRosterType.TEMPLATE, _
                                         ReportTitle, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster _
                                        , _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _
                                        _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _
                                        _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _
                                        _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, _
                                        IsSiteLoaded, _
                                        False, _
                                        _comodFiles.GlobalSettings.Roster.PrintDailyCount, _
                                        (_comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0), _
                                        ClonedStaff, _
                                        xobjCloudEmployeeFilter, _
                                        xblnManagersOnRoster _
                                                                )
                ' This repeats the week-one call with GroupDate plus 7 days, GetWeek2 and True in
                ' the week-position argument. Any argument change made above must be mirrored
                ' here.
                If _comodFiles.GarviDex.FortnightlyRoster Then
                    rptData.Append(modConvertToPrintableData.ConvertShortRosterData(WelroDex.Cloud.Session.modSession.Username, GroupDate.AddDays(7), _
                                    LoadedRoster.GetWeek2, lstTmp, IsRosterLoaded, True, _
                                        CurrentSite.SiteName, _
                                        _comodFiles.SiteSettings.InternetRosterUsername, _
                                        _comodFiles.SiteSettings.InternetRosterPassword, _
                                        _comodFiles.GlobalSettings.Roster.UseDailyNotes, _
                                        _comodFiles.GlobalSettings.Roster.BreakPrint, _
                                         _comodFiles.LocOpts.ShowSurnameLast, _
                                         _rosterType = modEnums.enumRosterType.ROTATING_ROSTER, _
                                         ReportYear, _rosterType = modEnums.enumRosterType.TEMPLATE, _
                                         ReportTitle, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster _
                                        , _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _
                                        _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _
                                        _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _
                                        _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, _
                                        IsSiteLoaded, _
                                        True, _
                                        _comodFiles.GlobalSettings.Roster.PrintDailyCount, _
                                        (_comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0), _
                                        ClonedStaff, _
                                        xobjCloudEmployeeFilter, _
                                        xblnManagersOnRoster _
                                                                ))
                End If
                ' The external-roster path reports no abort to the caller.
                fblnAbort = False
            Else
                If xblnInternetRoster Then
                    ' Layout with breaks for internet rosters. Its arguments are in the same order
                    ' as the short-roster call, and the same week-one/week-two flag pattern
                    ' applies.
                    rptData = modConvertToPrintableData.ConvertRosterDataWithBreaksRosterData(WelroDex.Cloud.Session.modSession.Username, GroupDate, _
                                            LoadedRoster, lstTmp, IsRosterLoaded, True, _
                                                CurrentSite.SiteName, _
                                                _comodFiles.SiteSettings.InternetRosterUsername, _
                                                _comodFiles.SiteSettings.InternetRosterPassword, _
                                                _comodFiles.GlobalSettings.Roster.UseDailyNotes, _
                                                _comodFiles.GlobalSettings.Roster.BreakPrint, _
                                                 _comodFiles.LocOpts.ShowSurnameLast, _
                                                 _rosterType = modEnums.enumRosterType.ROTATING_ROSTER, _
                                                 ReportYear, _rosterType = modEnums.enumRosterType.TEMPLATE, _
                                                 ReportTitle, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster _
                                                , _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _
                                                _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _
                                                _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _
                                                _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, _
                                                IsSiteLoaded, _
                                                False, _
                                                _comodFiles.GlobalSettings.Roster.PrintDailyCount, _
                                                (_comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0), _
                                                ClonedStaff, _
                                                xobjCloudEmployeeFilter, _
                                                xblnManagersOnRoster _
                                                                        )
                    If _comodFiles.GarviDex.FortnightlyRoster Then
                        rptData.Append(modConvertToPrintableData.ConvertRosterDataWithBreaksRosterData(WelroDex.Cloud.Session.modSession.Username, _
                                        GroupDate.AddDays(7), LoadedRoster.GetWeek2, _
                                        lstTmp, IsRosterLoaded, True, _
                                            CurrentSite.SiteName, _
                                            _comodFiles.SiteSettings.InternetRosterUsername, _
                                            _comodFiles.SiteSettings.InternetRosterPassword, _
                                            _comodFiles.GlobalSettings.Roster.UseDailyNotes, _
                                            _comodFiles.GlobalSettings.Roster.BreakPrint, _
                                             _comodFiles.LocOpts.ShowSurnameLast, _
                                             _rosterType = modEnums.enumRosterType.ROTATING_ROSTER, _
                                             ReportYear, _rosterType = modEnums.enumRosterType.TEMPLATE, _
                                             ReportTitle, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster _
                                            , _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _
                                            _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _
                                            _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _
                                            _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, _
                                            IsSiteLoaded, _
                                            True, _
                                            _comodFiles.GlobalSettings.Roster.PrintDailyCount, _
                                            (_comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0), _
                                            ClonedStaff, _
                                            xobjCloudEmployeeFilter, _
                                            xblnManagersOnRoster _
                                            ))
                    End If
                    ' The internet-roster path tells the caller to abort after the data has been
                    ' built. The caller decides what that stops.
                    fblnAbort = True
                Else
                    ' Default layout when no flag applies. Unlike the two converters above, it
                    ' takes no session username as its first argument.
                    rptData = modConvertToPrintableData.ConvertRosterData( _
                                               GroupDate, _
                                              LoadedRoster, lstTmp, IsRosterLoaded, True, _
                                              CurrentSite.SiteName, _
                                              _comodFiles.SiteSettings.InternetRosterUsername, _
                                              _comodFiles.SiteSettings.InternetRosterPassword, _
                                              _comodFiles.GlobalSettings.Roster.UseDailyNotes, _
                                              _comodFiles.GlobalSettings.Roster.BreakPrint, _
                                               _comodFiles.LocOpts.ShowSurnameLast, _
                                               _rosterType = modEnums.enumRosterType.ROTATING_ROSTER, _
                                               ReportYear, _rosterType = modEnums.enumRosterType.TEMPLATE, _
                                               ReportTitle, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster _
                                              , _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _
                                              _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _
                                              _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _
                                              _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, _
                                              IsSiteLoaded, _
                                              False, _
                                              _comodFiles.GlobalSettings.Roster.PrintDailyCount, _
                                              (_comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0), _
                                              ClonedStaff, _
                                              xobjCloudEmployeeFilter, _
                                              xblnManagersOnRoster _
                                                                      )
                    If _comodFiles.GarviDex.FortnightlyRoster Then
                        rptData.Append(modConvertToPrintableData.ConvertRosterData( _
                                                   GroupDate.AddDays(7), LoadedRoster.GetWeek2, _
                                                   lstTmp, IsRosterLoaded, True, _
                                                   CurrentSite.SiteName, _
                                                  _comodFiles.SiteSettings.InternetRosterUsername, _
                                                  _comodFiles.SiteSettings.InternetRosterPassword, _
                                                  _comodFiles.GlobalSettings.Roster.UseDailyNotes, _
                                                  _comodFiles.GlobalSettings.Roster.BreakPrint, _
                                                   _comodFiles.LocOpts.ShowSurnameLast, _
                                                 _rosterType = modEnums.enumRosterType.ROTATING_ROSTER, _
                                                   ReportYear, _rosterType = modEnums.enumRosterType.TEMPLATE, _
                                                   ReportTitle, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster _
                                                  , _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _
                                                  _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _
                                                  _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _
                                                  _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, _
                                                  IsSiteLoaded, _
                                                  True, _
                                                  _comodFiles.GlobalSettings.Roster.PrintDailyCount, _
                                                  (_comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0), _
                                                  ClonedStaff, _
                                                  xobjCloudEmployeeFilter, _
                                                  xblnManagersOnRoster _
                                                      ))
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the employee selection dialog, seeded with lstFilter, ClonedStaff, GroupDate and
    ''' strDept. On OK it builds a per-employee roster from the employees picked. On any other
    ''' result rptData becomes a new empty clPrintData, so the caller always gets an object back,
    ''' never Nothing. It relies on GroupDate, LoadedRoster, ClonedStaff and CurrentSite already
    ''' being set by TryBuildRosterReport.
    ''' </summary>
    Public Sub PromptEmployeeRosterSelection(ByRef rptData As clPrintData, _
                                              ByVal lstFilter As List(Of String), _
                                              ByVal Owner As Form, _
                                              ByVal strDept As String)

        Dim frm As New frmEmployeeSelect(lstFilter, ClonedStaff, GroupDate, strDept)

        If frm.ShowDialog(Owner) = DialogResult.OK Then
            ' Unlike GeneratePrintableRoster, this passes a new empty list as the column filter
            ' and puts lstFilter in the cloud-employee-filter position. The managers flag is fixed
            ' at False, and the dialog's SelectedEmployees comes last. No week-two append is made
            ' here, even for fortnightly sites.
            rptData = modConvertToPrintableData.RosterDataByEmployee( _
                        WelroDex.Cloud.Session.modSession.Username, _
                        GroupDate, _
                        LoadedRoster, _
                        New List(Of String), _
                        IsRosterLoaded, _
                        True, _
                        CurrentSite.SiteName, _
                        _comodFiles.SiteSettings.InternetRosterUsername, _
                        _comodFiles.SiteSettings.InternetRosterPassword, _
                        _comodFiles.GlobalSettings.Roster.UseDailyNotes, _
                        _comodFiles.GlobalSettings.Roster.BreakPrint, _
                         _comodFiles.LocOpts.ShowSurnameLast, _
                         _rosterType = modEnums.enumRosterType.ROTATING_ROSTER, _
                         ReportYear, _rosterType = modEnums.enumRosterType.TEMPLATE, _
                         ReportTitle, _comodFiles.GlobalSettings.Roster.DoNotPrintUnassignedShiftsOnRoster _
                        , _comodFiles.GlobalSettings.Roster.SortPrintedRoster, _
                        _comodFiles.GlobalSettings.Roster.PrintRosterByDay, _
                        _comodFiles.GlobalSettings.Roster.DayByDayDetailed, _
                        _comodFiles.GlobalSettings.Roster.AlwaysPrintAllStaff, _
                        IsSiteLoaded, _
                        False, _
                        _comodFiles.GlobalSettings.Roster.PrintDailyCount, _
                        (_comodFiles.GlobalSettings.Roster.SepNotesByDept AndAlso _comodFiles.GarviDex.Departments.Count > 0), _
                        ClonedStaff, _
                        lstFilter, _
                        False, _
                        frm.SelectedEmployees _
                                                                )
        Else
            rptData = New clPrintData
        End If

    End Sub

#End Region

#Region " pvt Class HELPER METHODS                     "

    ''' <summary>
    ''' Builds a clSubmitted for the roster starting at dtmStart. It first sets up the columns from
    ''' the pay group that applies on that date. Then, for each day, it fills in public-holiday
    ''' parts and the day's details. Last, it allocates all paid shifts to pay minutes under the
    ''' chosen award. The roster given to the per-day updates and to the allocation is the clone,
    ''' not objRoster.
    ''' </summary>
    Private Function BuildSubmittedTimesheet( _
        ByVal fobjOwner As Form, _
        ByVal strReference As String, _
        ByVal dtmStart As Date, _
        ByVal objRoster As clRoster, _
        ByVal objStaff As clStaff _
    ) As clSubmitted

        ' Finds the pay group that applies at dtmStart. The CType cast throws if that entry is not
        ' a clPayGroup.
        Dim objGroup As clGroups.clPayGroup = CType(GetGroupAt(_comodFiles.Groups, dtmStart), clGroups.clPayGroup)
        Dim objSubmitted As New clSubmitted
        InitialiseSubmittedColumns(objSubmitted, objGroup)
        Dim objRosterClone As clRoster = _comodMain.Clone(Of clRoster)(objRoster)
        ' The loop bound is inclusive, so a fortnightly roster covers days 0 to 13 (14 days) and a
        ' weekly one covers days 0 to 6 (7 days). Each index also chooses the DayPHParts slot it
        ' writes.
        Dim intLastDay As Integer = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 13, 6))

        For intDay As Integer = 0 To intLastDay
            ' A template roster has no real calendar dates, so each day gets an empty
            ' holiday-parts list. Other roster types get the parts of dtmStart plus intDay
            ' computed from the public and local holiday tables.
            If _rosterType = modEnums.enumRosterType.TEMPLATE Then
                objSubmitted.DayPHParts(intDay) = New List(Of clPeriod)
            Else
                objSubmitted.DayPHParts(intDay) = _comodMain.GetDaysParts(dtmStart.AddDays(intDay), _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)
            End If
            ' Each day's update is given the start date and the day offset, not an actual date.
            ' The empty list passed in is the employee filter for this update.
            objSubmitted.UpdateDay(objStaff, New List(Of String), dtmStart, intDay, objRosterClone, Nothing, Nothing, True, _comodFiles.LocOpts.ShowSurnameLast, True, Nothing)
        Next

        ' The award returned by this call is the one used for allocation below. It is not
        ' necessarily the batch award passed in.
        Dim objAward As ObsaTo.Core.CustomisedAward = _comodMain.UseCustomisedAwardFromTimesheetOrServer(objSubmitted, _comodFiles.CustomisedAwardBatches.Items("").CustomisedAward)

        ' The base timesheet is requested as weekly when FortnightlyTimesheet is off, and the same
        ' negated flag is passed to the allocation. This setting is separate from
        ' FortnightlyRoster, which sets the day count above. The CType to EightFourTwoWeekBaseTS
        ' throws if GetBaseTimesheet returns another type.
        objSubmitted.AllocateAllPaidShiftsToPayMinutes(fobjOwner, strReference, objStaff, dtmStart, True, _
                        App.RosterHelpers.GetSubmittedForPrinting(fobjOwner, dtmStart, True), _
                        objRosterClone, _
                        CType(GetBaseTimesheet(fobjOwner, False, "", Not _comodFiles.GarviDex.FortnightlyTimesheet, dtmStart, Nothing, False, True), modSubmitted.EightFourTwoWeekBaseTS), _
                        True, Not _comodFiles.GarviDex.FortnightlyTimesheet, objAward, False)

        Return objSubmitted

    End Function

#End Region

End Module
End Namespace
