' Builds the printable weekly roster: BuildSectionRows turns one staff member's roster row into a
' single print row with a name cell, seven day cells and a total-hours cell. RosterPrintData
' caches clones of the submitted roster, start date, staff, pay group and two print-data sets in
' module fields. RosterPrintDepartments reads those fields to pick or rebuild the print data, so
' it relies on RosterPrintData having been called first.
Imports System.Diagnostics.Eventing.Reader
Imports C1.C1Pdf
Imports C1.C1Zip
Imports System.ServiceModel
Imports System.Drawing.Printing
Imports WelroDex.clOptimisation
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Module _comodMain

#Region "Print Rosters"

    ''' <summary>
    ''' Appends the row to CurrentSection only when a day or total cell holds real text. A day with
    ''' no splits gets a placeholder cell. Otherwise the cell shows the start of the first split and
    ''' the end of the last, with an optional role and break suffix.
    ''' </summary>
    Private Sub BuildSectionRows(ByRef CurrentSection As clPrintData.SectionDetail, ByVal RosterDayIndex As Integer, ByVal ShowNames As Boolean, ByVal Row As clHoursRoster.clRow, ByVal BreakType As modEnums.enmBreakPrinting, ByVal Staff As clStaff, ByVal PayGroup As clGroups.clPayGroup)

        Dim PrintData As New clPrintData
        ' Rows start 30 high and grow to 45 once any day needs the extra line.
        Dim NewRow As clPrintData.RowDetail = New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
        ' Holds minutes from GetPeriodMinutes; it is divided by 60 only when the total is printed.
        Dim HoursCount As Single = 0
        Dim Fore As Color
        Dim Back As Color
        Dim RoleFore As Color
        Dim RoleBack As Color

        'Print Column Data
        Dim sName As String = CStr(IIf(RosterDayIndex = -1, "", StaffName(Staff, True, ShowNames, Row.StaffCode, False, False, "", False)))
        NewRow.Cells.AddText(sName)
        If _comodFiles.GarviDex.colourCodeButtons Then
            ' Department colours are applied to the name cell only. Day cells get role colours
            ' further down.
            _comodFiles.Colours.GetDeptColours(CStr(ProcessStringPair(Cloud.Session.modSession.Username, Row.StaffCode)), Fore, Back)
            ApplyTextColours(NewRow.Cells(0).Body, Back, Fore)
        End If

        'Print Day Data
        For DayIndex As Integer = 0 To 6
            With Row.Days(DayIndex)
                If .RosterSplits Is Nothing OrElse .RosterSplits.Count = 0 Then
                    NewRow.Cells.AddText(CStr(LookupString(25248)))
                Else
                    Dim StartText As String = ""
                    Dim EndText As String = ""
                    ' Both displayed times are moved back by the site's
                    ' SubtractMinutesFromPrintedRoster setting before formatting.
                    StartText = CType(SubtractMinutes(.RosterSplits(0).Span.StartTime, _comodFiles.GarviDex.SubtractMinutesFromPrintedRoster), clTime).ToString(True, True)
                    EndText = CType(SubtractMinutes(.RosterSplits(.RosterSplits.Count - 1).Span.EndTime, _comodFiles.GarviDex.SubtractMinutesFromPrintedRoster), clTime).ToString(True, True)
                    ' Overrides run in sequence, so the last split's EndShiftType check below wins
                    ' over this EndTimeType check when both match.
                    If .RosterSplits(.RosterSplits.Count - 1).IsLastSplitForDay Then
                        Select Case .EndTimeType
                            Case modEnums.enmSplitEnds.UNTIL_CLOSE
                                EndText = StringResources2.StringTable.GetMessageText(36414)
                            Case modEnums.enmSplitEnds.UNTIL_REQUIRED
                                EndText = CStr(LookupString(247614))
                        End Select
                    End If
                    Select Case .RosterSplits(.RosterSplits.Count - 1).EndShiftType
                        Case modEnums.enmSplitEnds.UNTIL_CLOSE, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE
                            EndText = CStr(LookupString(36414))
                        Case modEnums.enmSplitEnds.UNTIL_REQUIRED, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                            EndText = StringResources2.StringTable.GetMessageText(247614)
                    End Select
                    ' The first split's EndShiftType decides whether the start time is replaced by
                    ' an open or first-patient label.
                    Select Case .RosterSplits(0).EndShiftType
                        Case modEnums.enmSplitEnds.FROM_OPEN, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_CLOSE, modEnums.enmSplitEnds.FROM_OPEN_UNTIL_REQUIRED
                            StartText = CStr(LookupString(26142))
                        Case modEnums.enmSplitEnds.FIRST_PATIENT, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_CLOSE, modEnums.enmSplitEnds.FIRST_PATIENT_UNTIL_REQUIRED
                            StartText = CStr(LookupString(247626))
                    End Select

                    Dim DayCell As New clPrintData.CellDetail
                    Dim DayText As String = ""
                    ' The role is appended and coloured only when every split shares one non-empty
                    ' role. Allowance roles use role colours and other roles use pay-group column
                    ' colours.
                    If .RosterSplits(0).RoleType <> "" AndAlso AreAllSplitsSameRole(.RosterSplits) Then
                        If FindAllowanceIndex(_comodFiles.SiteSettings.Allowances, .RosterSplits(0).RoleType) <> -1 Then
                            _comodFiles.Colours.GetRoleColours(.RosterSplits(0).RoleType, RoleFore, RoleBack)
                        Else
                            _comodFiles.Colours.GetPayGroupColColours(.RosterSplits(0).RoleType, RoleFore, RoleBack)
                        End If
                        ApplyTextColours(DayCell.Body, RoleBack, RoleFore)
                        Dim RoleText As String = .RosterSplits(0).RoleType
                        ' Roles of 12 or more characters are cut to their first 11, so a
                        ' 15-character role prints as 11.
                        If RoleText.Length >= 12 Then
                            RoleText = Left(RoleText, 11)
                        End If
                        DayText = StartText & StringResources2.StringTable.GetMessageText(25248) & EndText & CStr(LookupString(4824)) & RoleText
                    Else
                        DayText = StartText & CStr(LookupString(25248)) & EndText
                    End If

                    Dim BreakMinutes As Integer = GetDayRosterBreakMinutes(Row.Days(DayIndex))
                    If BreakType <> modEnums.enmBreakPrinting.DO_NOT_PRINT_BREAKS AndAlso BreakMinutes > 0 Then
                        Select Case BreakType
                            Case modEnums.enmBreakPrinting.PRINT_BREAK_LENGTH
                                ' For example, 45 minutes prints as minutes only, 120 prints as 2
                                ' whole hours, and 90 prints as 1 hour plus 30 minutes, since
                                ' Fix(90/60) = 1 and 90 Mod 60 = 30.
                                If BreakMinutes < 60 Then
                                    DayText = DayText & CStr(LookupString(4824)) & BreakMinutes.ToString() & CStr(LookupString(247646))
                                ElseIf BreakMinutes Mod 60 = 0 Then
                                    DayText = DayText & StringResources2.StringTable.GetMessageText(4824) & Fix(BreakMinutes / 60).ToString() & StringResources2.StringTable.GetMessageText(247660)
                                Else
                                    DayText = DayText & CStr(LookupString(4824)) & Fix(BreakMinutes / 60).ToString() & CStr(LookupString(247674)) & (BreakMinutes Mod 60).ToString() & CStr(LookupString(247646))
                                End If
                            Case modEnums.enmBreakPrinting.PRINT_BREAK_TIMES
                                ' When the first two splits touch and there are more than two, the
                                ' gap shown is between split 2's end and split 3's start.
                                ' Otherwise it is between split 1's end and split 2's start.
                                If .RosterSplits(0).Span.EndTime = .RosterSplits(1).Span.StartTime AndAlso .RosterSplits.Count > 2 Then
                                    DayText = DayText & StringResources2.StringTable.GetMessageText(247680) & .RosterSplits(1).Span.EndTime.ToString(True, True) & CStr(LookupString(25248)) & .RosterSplits(2).Span.StartTime.ToString(True, True)
                                Else
                                    DayText = DayText & CStr(LookupString(247680)) & .RosterSplits(0).Span.EndTime.ToString(True, True) & StringResources2.StringTable.GetMessageText(25248) & .RosterSplits(1).Span.StartTime.ToString(True, True)
                                End If
                        End Select
                    End If
                    DayCell.Body.Text = DayText

                    ' The Or keeps 45 once any earlier day set it, so a later plain day cannot
                    ' shrink the row back to 30.
                    If NewRow.Height = 45 Or (BreakMinutes > 0 AndAlso (.RosterSplits(0).RoleType <> "" OrElse .RosterSplits(0).Department <> "")) Then
                        NewRow.Height = 45
                    Else
                        NewRow.Height = 30
                    End If
                    NewRow.Cells.Add(DayCell)
                End If

                ' Runs for every day, including empty ones, and the upper bound of -1 skips the
                ' loop when RosterSplits is Nothing.
                For SplitIndex As Integer = 0 To If(.RosterSplits Is Nothing, -1, .RosterSplits.Count - 1)
                    Dim RoleIndex As Integer = FindPayGroupRoleIndex(PayGroup, .RosterSplits(SplitIndex).RoleType, Staff(RosterDayIndex).PayGroup)
                    ' Splits whose role is not found in the pay group count towards the total.
                    ' Only found roles flagged NoRosterPrint are excluded.
                    If RoleIndex = -1 OrElse Not PayGroup.Roles(RoleIndex).NoRosterPrint Then
                        HoursCount += GetPeriodMinutes(.RosterSplits(SplitIndex).Span)
                    End If
                Next
            End With
        Next

        'Print total hours
        If HoursCount <= 0 Then
            NewRow.Cells.AddText("")
        Else
            ' Converts the accumulated minutes to hours before formatting, so 450 minutes becomes
            ' 7.5.
            NewRow.Cells.AddText(CStr(FormatValue(HoursCount / 60, LookupString(17134))))
        End If

        Dim HasData As Boolean = False
        ' Starts at 1 to ignore the name cell. Empty text and text equal to message 17134 do not
        ' count as data.
        For CellIndex As Integer = 1 To NewRow.Cells.Count - 1
            If NewRow.Cells(CellIndex).Body.Text <> "" Then
                If NewRow.Cells(CellIndex).Body.Text <> StringResources2.StringTable.GetMessageText(17134) Then
                    If Not HasData Then
                        HasData = True
                    End If
                End If
            End If
        Next

        'Add rows to section
        If HasData Then
            ' Rows whose day and total cells are all empty or message 17134 are dropped from the
            ' section.
            CurrentSection.Rows.Add(NewRow)
        End If
    End Sub

    ''' <summary>
    ''' Stores clones so that later changes by the caller do not alter what RosterPrintDepartments
    ''' prints.
    ''' </summary>
    Public Sub RosterPrintData(SubUse As clSubmitted, StartDate As Date, sStaff As clStaff, PayUse As clGroups.clPayGroup, pd As clPrintData, pd2 As clPrintData)
        ' A Nothing SubUse leaves the previously cached submission in place rather than clearing
        ' it.
        If SubUse Is Nothing Then
        Else
            _lastSubmitted = Clone(SubUse)
        End If

        _lastRefreshTime = StartDate
        _cachedStaff = Clone(sStaff)
        _cachedPayGroup = Clone(PayUse)
        _currentPrintData = Clone(pd)
        _previousPrintData = Clone(pd2)
    End Sub

    Public Sub RosterPrintDepartments(ByVal Form As Form, ByRef NewPrintData As clPrintData, SelectedDepartments As Generic.List(Of String), ByVal isMgmt As Boolean, ByVal isOptData2 As Boolean, ByVal isOptData1 As Boolean, ByVal PrintAllShifts As Boolean, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward)
        ' Defaults to a copy of the current print data, which is the result when none of the flags
        ' below chooses another source.
        NewPrintData = Clone(_currentPrintData)
        ' The flags are checked in precedence order: isMgmt rebuilds from the cached roster for
        ' the selected departments, isOptData2 uses the hours breakdown, and isOptData1 False
        ' falls back to the previous print data.
        If isMgmt = True Then
            NewPrintData = PrintRosterData(Form, Cloud.Session.modSession.Username, _lastSubmitted, _lastRefreshTime, _cachedStaff, _cachedPayGroup, SelectedDepartments, PrintAllShifts, siteCustomisedAward)
        Else
            If isOptData2 = True Then
                NewPrintData = HoursBreakDown(_lastSubmitted, _lastRefreshTime)
            Else
                If isOptData1 = False Then
                    NewPrintData = Clone(_previousPrintData)
                End If
            End If
        End If
    End Sub

#End Region

End Module
End Namespace
